<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChild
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblUDF = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbSchool = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbAgency = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Grid1 = New System.Windows.Forms.DataGridView()
        Me.colPcPersonId = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colPcFirst = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPcMiddle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colpcLast = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFullName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPcDob = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPK_PcKcChildIdUDF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAsLoadedPcKcChildId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPcKcChildId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPK_ForConfirmedRecord = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAsLoadedIsConfirmed = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIsConfirmed = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnConfirm = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.Grid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.lblUDF)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cmbSchool)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cmbAgency)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 36)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(557, 118)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "(1)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(281, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(166, 13)
        Me.Label3.TabIndex = 44
        Me.Label3.Text = "Assigned Child User Defined Field"
        '
        'lblUDF
        '
        Me.lblUDF.BackColor = System.Drawing.SystemColors.Info
        Me.lblUDF.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUDF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUDF.Location = New System.Drawing.Point(282, 37)
        Me.lblUDF.Name = "lblUDF"
        Me.lblUDF.Size = New System.Drawing.Size(262, 21)
        Me.lblUDF.TabIndex = 43
        Me.lblUDF.Text = "UDF = "
        Me.lblUDF.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(90, 13)
        Me.Label2.TabIndex = 42
        Me.Label2.Text = "School \ Provider"
        '
        'cmbSchool
        '
        Me.cmbSchool.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSchool.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSchool.FormattingEnabled = True
        Me.cmbSchool.Location = New System.Drawing.Point(12, 82)
        Me.cmbSchool.Name = "cmbSchool"
        Me.cmbSchool.Size = New System.Drawing.Size(325, 21)
        Me.cmbSchool.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(14, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(119, 13)
        Me.Label1.TabIndex = 40
        Me.Label1.Text = "Kinder Connect Agency"
        '
        'cmbAgency
        '
        Me.cmbAgency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAgency.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAgency.FormattingEnabled = True
        Me.cmbAgency.Location = New System.Drawing.Point(14, 37)
        Me.cmbAgency.Name = "cmbAgency"
        Me.cmbAgency.Size = New System.Drawing.Size(262, 21)
        Me.cmbAgency.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Grid1)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(12, 160)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(557, 302)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "(2)"
        '
        'Grid1
        '
        Me.Grid1.AllowUserToAddRows = False
        Me.Grid1.AllowUserToDeleteRows = False
        Me.Grid1.AllowUserToResizeColumns = False
        Me.Grid1.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Grid1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.Grid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Grid1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colPcPersonId, Me.colPcFirst, Me.colPcMiddle, Me.colpcLast, Me.colFullName, Me.colPcDob, Me.colPK_PcKcChildIdUDF, Me.colAsLoadedPcKcChildId, Me.colPcKcChildId, Me.colPK_ForConfirmedRecord, Me.colAsLoadedIsConfirmed, Me.colIsConfirmed})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Grid1.DefaultCellStyle = DataGridViewCellStyle2
        Me.Grid1.Location = New System.Drawing.Point(12, 21)
        Me.Grid1.MultiSelect = False
        Me.Grid1.Name = "Grid1"
        Me.Grid1.RowHeadersVisible = False
        Me.Grid1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.Grid1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Grid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.Grid1.Size = New System.Drawing.Size(534, 268)
        Me.Grid1.TabIndex = 0
        '
        'colPcPersonId
        '
        Me.colPcPersonId.DataPropertyName = "PcPersonId"
        Me.colPcPersonId.HeaderText = "PcPersonId"
        Me.colPcPersonId.Name = "colPcPersonId"
        Me.colPcPersonId.ReadOnly = True
        Me.colPcPersonId.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colPcPersonId.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colPcPersonId.Visible = False
        '
        'colPcFirst
        '
        Me.colPcFirst.DataPropertyName = "PcFirst"
        Me.colPcFirst.HeaderText = "PcFirst"
        Me.colPcFirst.Name = "colPcFirst"
        Me.colPcFirst.ReadOnly = True
        Me.colPcFirst.Visible = False
        '
        'colPcMiddle
        '
        Me.colPcMiddle.DataPropertyName = "PcMiddle"
        Me.colPcMiddle.HeaderText = "PcMiddle"
        Me.colPcMiddle.Name = "colPcMiddle"
        Me.colPcMiddle.ReadOnly = True
        Me.colPcMiddle.Visible = False
        '
        'colpcLast
        '
        Me.colpcLast.DataPropertyName = "PcLast"
        Me.colpcLast.HeaderText = "pcLast"
        Me.colpcLast.Name = "colpcLast"
        Me.colpcLast.ReadOnly = True
        Me.colpcLast.Visible = False
        '
        'colFullName
        '
        Me.colFullName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colFullName.DataPropertyName = "FullName"
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        Me.colFullName.DefaultCellStyle = DataGridViewCellStyle3
        Me.colFullName.HeaderText = "Name"
        Me.colFullName.Name = "colFullName"
        Me.colFullName.ReadOnly = True
        '
        'colPcDob
        '
        Me.colPcDob.DataPropertyName = "PcDob"
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        Me.colPcDob.DefaultCellStyle = DataGridViewCellStyle4
        Me.colPcDob.HeaderText = "DOB"
        Me.colPcDob.Name = "colPcDob"
        Me.colPcDob.ReadOnly = True
        '
        'colPK_PcKcChildIdUDF
        '
        Me.colPK_PcKcChildIdUDF.DataPropertyName = "PK_PcKcChildIdUDF"
        Me.colPK_PcKcChildIdUDF.HeaderText = "PK_PcKcChildIdUDF"
        Me.colPK_PcKcChildIdUDF.Name = "colPK_PcKcChildIdUDF"
        Me.colPK_PcKcChildIdUDF.Visible = False
        '
        'colAsLoadedPcKcChildId
        '
        Me.colAsLoadedPcKcChildId.DataPropertyName = "AsLoadedPcKcChildId"
        Me.colAsLoadedPcKcChildId.HeaderText = "AsLoadedPcKcChildId"
        Me.colAsLoadedPcKcChildId.Name = "colAsLoadedPcKcChildId"
        Me.colAsLoadedPcKcChildId.ReadOnly = True
        Me.colAsLoadedPcKcChildId.Visible = False
        '
        'colPcKcChildId
        '
        Me.colPcKcChildId.DataPropertyName = "PcKcChildId"
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle5.NullValue = Nothing
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.Color.PowderBlue
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.Black
        Me.colPcKcChildId.DefaultCellStyle = DataGridViewCellStyle5
        Me.colPcKcChildId.HeaderText = "Kinder Connect ID"
        Me.colPcKcChildId.Name = "colPcKcChildId"
        Me.colPcKcChildId.Width = 130
        '
        'colPK_ForConfirmedRecord
        '
        Me.colPK_ForConfirmedRecord.DataPropertyName = "PK_ForConfirmedRecord"
        Me.colPK_ForConfirmedRecord.HeaderText = "PK_ForConfirmedRecord"
        Me.colPK_ForConfirmedRecord.Name = "colPK_ForConfirmedRecord"
        Me.colPK_ForConfirmedRecord.Visible = False
        '
        'colAsLoadedIsConfirmed
        '
        Me.colAsLoadedIsConfirmed.DataPropertyName = "AsLoadedIsConfirmed"
        Me.colAsLoadedIsConfirmed.HeaderText = "AsLoadedIsConfirmed"
        Me.colAsLoadedIsConfirmed.Name = "colAsLoadedIsConfirmed"
        Me.colAsLoadedIsConfirmed.Visible = False
        '
        'colIsConfirmed
        '
        Me.colIsConfirmed.DataPropertyName = "IsConfirmed"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle6.NullValue = False
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.Color.Black
        Me.colIsConfirmed.DefaultCellStyle = DataGridViewCellStyle6
        Me.colIsConfirmed.HeaderText = "Confirmed"
        Me.colIsConfirmed.Name = "colIsConfirmed"
        Me.colIsConfirmed.ReadOnly = True
        Me.colIsConfirmed.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colIsConfirmed.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colIsConfirmed.Width = 80
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Info
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label12.Location = New System.Drawing.Point(12, 9)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(557, 24)
        Me.Label12.TabIndex = 33
        Me.Label12.Text = "Confirm the Kinder Connect Child ID with the one that you entered in the Child's " & _
    "User Defined Field "
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.PencilAndDocument_16
        Me.PictureBox1.Location = New System.Drawing.Point(17, 13)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 34
        Me.PictureBox1.TabStop = False
        '
        'btnConfirm
        '
        Me.btnConfirm.Image = My.Resources.Resources.User_4_24
        Me.btnConfirm.Location = New System.Drawing.Point(12, 468)
        Me.btnConfirm.Name = "btnConfirm"
        Me.btnConfirm.Size = New System.Drawing.Size(58, 62)
        Me.btnConfirm.TabIndex = 2
        Me.btnConfirm.Text = "Confirm ID"
        Me.btnConfirm.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnConfirm.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Image = My.Resources.Resources.ExitForm_24
        Me.btnExit.Location = New System.Drawing.Point(511, 468)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(58, 62)
        Me.btnExit.TabIndex = 4
        Me.btnExit.Text = "Exit"
        Me.btnExit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Image = My.Resources.Resources.CancelForm_24
        Me.btnCancel.Location = New System.Drawing.Point(447, 468)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(58, 62)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(101, 484)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(190, 13)
        Me.Label4.TabIndex = 36
        Me.Label4.Text = "Connecting to Kinder Connect server..."
        Me.Label4.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(102, 498)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(309, 23)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 35
        Me.ProgressBar1.Visible = False
        '
        'frmChild
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(581, 542)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.btnConfirm)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChild"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Confirm Child IDs"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.Grid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbSchool As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbAgency As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Grid1 As System.Windows.Forms.DataGridView
    Friend WithEvents btnConfirm As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblUDF As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents colPcPersonId As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colPcFirst As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPcMiddle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colpcLast As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFullName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPcDob As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPK_PcKcChildIdUDF As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAsLoadedPcKcChildId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPcKcChildId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPK_ForConfirmedRecord As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAsLoadedIsConfirmed As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIsConfirmed As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar

End Class
