<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtMainOutput = New System.Windows.Forms.RichTextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtInfo = New System.Windows.Forms.TextBox()
        Me.lblCurrentlySelected = New System.Windows.Forms.Label()
        Me.btnSelectSchool = New System.Windows.Forms.Button()
        Me.btnProcess = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnURLs = New System.Windows.Forms.Button()
        Me.btnSchoolsAgencies = New System.Windows.Forms.Button()
        Me.btnAgencies = New System.Windows.Forms.Button()
        Me.btnChildIds = New System.Windows.Forms.Button()
        Me.btnProviderIds = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.BtnHiddenSaveXML = New System.Windows.Forms.Button()
        Me.BtnKinderConnectLink = New System.Windows.Forms.Button()
        Me.btnNotepad = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtMainOutput)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 15)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(657, 660)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Processing Log"
        '
        'txtMainOutput
        '
        Me.txtMainOutput.BackColor = System.Drawing.SystemColors.Info
        Me.txtMainOutput.Location = New System.Drawing.Point(15, 27)
        Me.txtMainOutput.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtMainOutput.Name = "txtMainOutput"
        Me.txtMainOutput.ReadOnly = True
        Me.txtMainOutput.Size = New System.Drawing.Size(627, 614)
        Me.txtMainOutput.TabIndex = 0
        Me.txtMainOutput.TabStop = False
        Me.txtMainOutput.Text = ""
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtInfo)
        Me.GroupBox2.Controls.Add(Me.lblCurrentlySelected)
        Me.GroupBox2.Controls.Add(Me.btnSelectSchool)
        Me.GroupBox2.Controls.Add(Me.btnProcess)
        Me.GroupBox2.Location = New System.Drawing.Point(683, 15)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(364, 336)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Transmit"
        '
        'txtInfo
        '
        Me.txtInfo.BackColor = System.Drawing.SystemColors.Info
        Me.txtInfo.Location = New System.Drawing.Point(15, 59)
        Me.txtInfo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtInfo.Multiline = True
        Me.txtInfo.Name = "txtInfo"
        Me.txtInfo.ReadOnly = True
        Me.txtInfo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtInfo.Size = New System.Drawing.Size(333, 148)
        Me.txtInfo.TabIndex = 1
        Me.txtInfo.TabStop = False
        Me.txtInfo.WordWrap = False
        '
        'lblCurrentlySelected
        '
        Me.lblCurrentlySelected.BackColor = System.Drawing.SystemColors.Info
        Me.lblCurrentlySelected.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCurrentlySelected.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentlySelected.Image = My.Resources.Resources.School_16
        Me.lblCurrentlySelected.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblCurrentlySelected.Location = New System.Drawing.Point(15, 27)
        Me.lblCurrentlySelected.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCurrentlySelected.Name = "lblCurrentlySelected"
        Me.lblCurrentlySelected.Size = New System.Drawing.Size(333, 28)
        Me.lblCurrentlySelected.TabIndex = 0
        Me.lblCurrentlySelected.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSelectSchool
        '
        Me.btnSelectSchool.Image = My.Resources.Resources.School_24
        Me.btnSelectSchool.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelectSchool.Location = New System.Drawing.Point(15, 215)
        Me.btnSelectSchool.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnSelectSchool.Name = "btnSelectSchool"
        Me.btnSelectSchool.Size = New System.Drawing.Size(335, 49)
        Me.btnSelectSchool.TabIndex = 2
        Me.btnSelectSchool.Text = "Select Schools"
        Me.btnSelectSchool.UseVisualStyleBackColor = True
        '
        'btnProcess
        '
        Me.btnProcess.Image = My.Resources.Resources.CalendarEdit_24
        Me.btnProcess.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnProcess.Location = New System.Drawing.Point(15, 272)
        Me.btnProcess.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnProcess.Name = "btnProcess"
        Me.btnProcess.Size = New System.Drawing.Size(335, 49)
        Me.btnProcess.TabIndex = 3
        Me.btnProcess.Text = "Process Attendance"
        Me.btnProcess.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btnURLs)
        Me.GroupBox3.Controls.Add(Me.btnSchoolsAgencies)
        Me.GroupBox3.Controls.Add(Me.btnAgencies)
        Me.GroupBox3.Controls.Add(Me.btnChildIds)
        Me.GroupBox3.Controls.Add(Me.btnProviderIds)
        Me.GroupBox3.Location = New System.Drawing.Point(683, 358)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(364, 316)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Configuration"
        '
        'btnURLs
        '
        Me.btnURLs.Image = My.Resources.Resources.WebLink_24
        Me.btnURLs.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnURLs.Location = New System.Drawing.Point(15, 80)
        Me.btnURLs.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnURLs.Name = "btnURLs"
        Me.btnURLs.Size = New System.Drawing.Size(335, 49)
        Me.btnURLs.TabIndex = 1
        Me.btnURLs.Text = "Set Kinder Connect URLs"
        Me.btnURLs.UseVisualStyleBackColor = True
        '
        'btnSchoolsAgencies
        '
        Me.btnSchoolsAgencies.Image = My.Resources.Resources.Workflow_Horiz_Arrows_Multi_24_n_p
        Me.btnSchoolsAgencies.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSchoolsAgencies.Location = New System.Drawing.Point(15, 193)
        Me.btnSchoolsAgencies.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnSchoolsAgencies.Name = "btnSchoolsAgencies"
        Me.btnSchoolsAgencies.Size = New System.Drawing.Size(335, 49)
        Me.btnSchoolsAgencies.TabIndex = 3
        Me.btnSchoolsAgencies.Text = "Set School-Agency Association"
        Me.btnSchoolsAgencies.UseVisualStyleBackColor = True
        '
        'btnAgencies
        '
        Me.btnAgencies.Image = My.Resources.Resources.Bank_24
        Me.btnAgencies.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAgencies.Location = New System.Drawing.Point(15, 137)
        Me.btnAgencies.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnAgencies.Name = "btnAgencies"
        Me.btnAgencies.Size = New System.Drawing.Size(335, 49)
        Me.btnAgencies.TabIndex = 2
        Me.btnAgencies.Text = "Set Agency User Defined Field"
        Me.btnAgencies.UseVisualStyleBackColor = True
        '
        'btnChildIds
        '
        Me.btnChildIds.Image = My.Resources.Resources.UserGroup_24
        Me.btnChildIds.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnChildIds.Location = New System.Drawing.Point(13, 250)
        Me.btnChildIds.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnChildIds.Name = "btnChildIds"
        Me.btnChildIds.Size = New System.Drawing.Size(335, 49)
        Me.btnChildIds.TabIndex = 4
        Me.btnChildIds.Text = "Confirm Child IDs"
        Me.btnChildIds.UseVisualStyleBackColor = True
        '
        'btnProviderIds
        '
        Me.btnProviderIds.Image = My.Resources.Resources.School_New_24
        Me.btnProviderIds.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnProviderIds.Location = New System.Drawing.Point(15, 23)
        Me.btnProviderIds.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnProviderIds.Name = "btnProviderIds"
        Me.btnProviderIds.Size = New System.Drawing.Size(335, 49)
        Me.btnProviderIds.TabIndex = 0
        Me.btnProviderIds.Text = "Set Provider IDs"
        Me.btnProviderIds.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(328, 698)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(239, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Connecting to Kinder Connect servers..."
        Me.Label2.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(329, 715)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(412, 28)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 6
        Me.ProgressBar1.Visible = False
        '
        'BtnHiddenSaveXML
        '
        Me.BtnHiddenSaveXML.Location = New System.Drawing.Point(137, 1025)
        Me.BtnHiddenSaveXML.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.BtnHiddenSaveXML.Name = "BtnHiddenSaveXML"
        Me.BtnHiddenSaveXML.Size = New System.Drawing.Size(100, 28)
        Me.BtnHiddenSaveXML.TabIndex = 38
        Me.BtnHiddenSaveXML.Text = "XM&LWrite"
        Me.BtnHiddenSaveXML.UseVisualStyleBackColor = True
        '
        'BtnKinderConnectLink
        '
        Me.BtnKinderConnectLink.Image = My.Resources.Resources.WebLink_24
        Me.BtnKinderConnectLink.Location = New System.Drawing.Point(101, 682)
        Me.BtnKinderConnectLink.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.BtnKinderConnectLink.Name = "BtnKinderConnectLink"
        Me.BtnKinderConnectLink.Size = New System.Drawing.Size(77, 76)
        Me.BtnKinderConnectLink.TabIndex = 4
        Me.BtnKinderConnectLink.Text = "Kinder Connect"
        Me.BtnKinderConnectLink.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BtnKinderConnectLink.UseVisualStyleBackColor = True
        '
        'btnNotepad
        '
        Me.btnNotepad.Image = My.Resources.Resources.TextDocument_24
        Me.btnNotepad.Location = New System.Drawing.Point(16, 682)
        Me.btnNotepad.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnNotepad.Name = "btnNotepad"
        Me.btnNotepad.Size = New System.Drawing.Size(77, 76)
        Me.btnNotepad.TabIndex = 3
        Me.btnNotepad.Text = "Notepad"
        Me.btnNotepad.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnNotepad.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Image = My.Resources.Resources.ExitForm_24
        Me.btnExit.Location = New System.Drawing.Point(971, 682)
        Me.btnExit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(77, 76)
        Me.btnExit.TabIndex = 7
        Me.btnExit.Text = "Exit"
        Me.btnExit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1064, 773)
        Me.Controls.Add(Me.BtnKinderConnectLink)
        Me.Controls.Add(Me.BtnHiddenSaveXML)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.btnNotepad)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "KinderConnect"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblCurrentlySelected As System.Windows.Forms.Label
    Friend WithEvents btnSelectSchool As System.Windows.Forms.Button
    Friend WithEvents btnProcess As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents txtInfo As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnAgencies As System.Windows.Forms.Button
    Friend WithEvents btnChildIds As System.Windows.Forms.Button
    Friend WithEvents btnProviderIds As System.Windows.Forms.Button
    Friend WithEvents txtMainOutput As System.Windows.Forms.RichTextBox
    Friend WithEvents btnSchoolsAgencies As System.Windows.Forms.Button
    Friend WithEvents btnNotepad As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents BtnHiddenSaveXML As Button
    Friend WithEvents BtnKinderConnectLink As Button
    Friend WithEvents btnURLs As Button
End Class
