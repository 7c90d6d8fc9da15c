<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRegionsSchools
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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRegionsSchools))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkAll = New System.Windows.Forms.CheckBox()
        Me.Grid1 = New System.Windows.Forms.DataGridView()
        Me.colDisplayRegion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDisplaySchool = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSchoolProviderID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSelected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colRegionID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRegionCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRegionName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRegionSortOrder = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSchoolID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSchoolCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSchoolName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSchoolSortOrder = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAddress1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAddress2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCity = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRegion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPostalCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAreaCode1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPhoneNumber1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAreaCode2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPhoneNumber2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAreaCodeFax = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFaxNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAsLoadedschoolProviderID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPK = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TVRegionsSchoolsImgList = New System.Windows.Forms.ImageList(Me.components)
        Me.lblTopInfo = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.Grid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkAll)
        Me.GroupBox1.Controls.Add(Me.Grid1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 40)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(605, 302)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'chkAll
        '
        Me.chkAll.AutoSize = True
        Me.chkAll.Location = New System.Drawing.Point(546, 25)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Size = New System.Drawing.Size(15, 14)
        Me.chkAll.TabIndex = 5
        Me.chkAll.UseVisualStyleBackColor = True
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
        Me.Grid1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colDisplayRegion, Me.colDisplaySchool, Me.colSchoolProviderID, Me.colSelected, Me.colRegionID, Me.colRegionCode, Me.colRegionName, Me.colRegionSortOrder, Me.colSchoolID, Me.colSchoolCode, Me.colSchoolName, Me.colSchoolSortOrder, Me.colAddress1, Me.colAddress2, Me.colCity, Me.colRegion, Me.colPostalCode, Me.colAreaCode1, Me.colPhoneNumber1, Me.colAreaCode2, Me.colPhoneNumber2, Me.colAreaCodeFax, Me.colFaxNumber, Me.colAsLoadedschoolProviderID, Me.colPK})
        Me.Grid1.Location = New System.Drawing.Point(12, 19)
        Me.Grid1.MultiSelect = False
        Me.Grid1.Name = "Grid1"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Grid1.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.Grid1.RowHeadersVisible = False
        Me.Grid1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.Grid1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Grid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.Grid1.Size = New System.Drawing.Size(581, 268)
        Me.Grid1.TabIndex = 0
        '
        'colDisplayRegion
        '
        Me.colDisplayRegion.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colDisplayRegion.DataPropertyName = "DisplayRegion"
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        Me.colDisplayRegion.DefaultCellStyle = DataGridViewCellStyle3
        Me.colDisplayRegion.HeaderText = "Region"
        Me.colDisplayRegion.Name = "colDisplayRegion"
        Me.colDisplayRegion.ReadOnly = True
        '
        'colDisplaySchool
        '
        Me.colDisplaySchool.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colDisplaySchool.DataPropertyName = "DisplaySchool"
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        Me.colDisplaySchool.DefaultCellStyle = DataGridViewCellStyle4
        Me.colDisplaySchool.HeaderText = "School"
        Me.colDisplaySchool.Name = "colDisplaySchool"
        Me.colDisplaySchool.ReadOnly = True
        '
        'colSchoolProviderID
        '
        Me.colSchoolProviderID.DataPropertyName = "SchoolProviderID"
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle5.NullValue = Nothing
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.Color.PowderBlue
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.Black
        Me.colSchoolProviderID.DefaultCellStyle = DataGridViewCellStyle5
        Me.colSchoolProviderID.HeaderText = "Provider ID"
        Me.colSchoolProviderID.MaxInputLength = 9
        Me.colSchoolProviderID.Name = "colSchoolProviderID"
        Me.colSchoolProviderID.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'colSelected
        '
        Me.colSelected.DataPropertyName = "Selected"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle6.NullValue = False
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.Color.PowderBlue
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.Color.Black
        Me.colSelected.DefaultCellStyle = DataGridViewCellStyle6
        Me.colSelected.HeaderText = ""
        Me.colSelected.Name = "colSelected"
        Me.colSelected.Width = 70
        '
        'colRegionID
        '
        Me.colRegionID.DataPropertyName = "RegionID"
        Me.colRegionID.HeaderText = "RegionID"
        Me.colRegionID.Name = "colRegionID"
        Me.colRegionID.Visible = False
        '
        'colRegionCode
        '
        Me.colRegionCode.DataPropertyName = "RegionCode"
        Me.colRegionCode.HeaderText = "RegionCode"
        Me.colRegionCode.Name = "colRegionCode"
        Me.colRegionCode.ReadOnly = True
        Me.colRegionCode.Visible = False
        '
        'colRegionName
        '
        Me.colRegionName.DataPropertyName = "RegionName"
        Me.colRegionName.HeaderText = "RegionName"
        Me.colRegionName.Name = "colRegionName"
        Me.colRegionName.ReadOnly = True
        Me.colRegionName.Visible = False
        '
        'colRegionSortOrder
        '
        Me.colRegionSortOrder.DataPropertyName = "RegionSortOrder"
        Me.colRegionSortOrder.HeaderText = "RegionSortOrder"
        Me.colRegionSortOrder.Name = "colRegionSortOrder"
        Me.colRegionSortOrder.ReadOnly = True
        Me.colRegionSortOrder.Visible = False
        '
        'colSchoolID
        '
        Me.colSchoolID.DataPropertyName = "SchoolID"
        Me.colSchoolID.HeaderText = "SchoolID"
        Me.colSchoolID.Name = "colSchoolID"
        Me.colSchoolID.ReadOnly = True
        Me.colSchoolID.Visible = False
        '
        'colSchoolCode
        '
        Me.colSchoolCode.DataPropertyName = "SchoolCode"
        Me.colSchoolCode.HeaderText = "SchoolCode"
        Me.colSchoolCode.Name = "colSchoolCode"
        Me.colSchoolCode.ReadOnly = True
        Me.colSchoolCode.Visible = False
        '
        'colSchoolName
        '
        Me.colSchoolName.DataPropertyName = "SchoolName"
        Me.colSchoolName.HeaderText = "SchoolName"
        Me.colSchoolName.Name = "colSchoolName"
        Me.colSchoolName.ReadOnly = True
        Me.colSchoolName.Visible = False
        '
        'colSchoolSortOrder
        '
        Me.colSchoolSortOrder.DataPropertyName = "SchoolSortOrder"
        Me.colSchoolSortOrder.HeaderText = "SchoolSortOrder"
        Me.colSchoolSortOrder.Name = "colSchoolSortOrder"
        Me.colSchoolSortOrder.ReadOnly = True
        Me.colSchoolSortOrder.Visible = False
        '
        'colAddress1
        '
        Me.colAddress1.DataPropertyName = "Address1"
        Me.colAddress1.HeaderText = "Address1"
        Me.colAddress1.Name = "colAddress1"
        Me.colAddress1.ReadOnly = True
        Me.colAddress1.Visible = False
        '
        'colAddress2
        '
        Me.colAddress2.DataPropertyName = "Address2"
        Me.colAddress2.HeaderText = "Address2"
        Me.colAddress2.Name = "colAddress2"
        Me.colAddress2.ReadOnly = True
        Me.colAddress2.Visible = False
        '
        'colCity
        '
        Me.colCity.DataPropertyName = "City"
        Me.colCity.HeaderText = "City"
        Me.colCity.Name = "colCity"
        Me.colCity.ReadOnly = True
        Me.colCity.Visible = False
        '
        'colRegion
        '
        Me.colRegion.DataPropertyName = "Region"
        Me.colRegion.HeaderText = "Region"
        Me.colRegion.Name = "colRegion"
        Me.colRegion.ReadOnly = True
        Me.colRegion.Visible = False
        '
        'colPostalCode
        '
        Me.colPostalCode.DataPropertyName = "PostalCode"
        Me.colPostalCode.HeaderText = "PostalCode"
        Me.colPostalCode.Name = "colPostalCode"
        Me.colPostalCode.ReadOnly = True
        Me.colPostalCode.Visible = False
        '
        'colAreaCode1
        '
        Me.colAreaCode1.DataPropertyName = "AreaCode1"
        Me.colAreaCode1.HeaderText = "AreaCode1"
        Me.colAreaCode1.Name = "colAreaCode1"
        Me.colAreaCode1.ReadOnly = True
        Me.colAreaCode1.Visible = False
        '
        'colPhoneNumber1
        '
        Me.colPhoneNumber1.DataPropertyName = "PhoneNumber1"
        Me.colPhoneNumber1.HeaderText = "PhoneNumber1"
        Me.colPhoneNumber1.Name = "colPhoneNumber1"
        Me.colPhoneNumber1.ReadOnly = True
        Me.colPhoneNumber1.Visible = False
        '
        'colAreaCode2
        '
        Me.colAreaCode2.DataPropertyName = "AreaCode2"
        Me.colAreaCode2.HeaderText = "AreaCode2"
        Me.colAreaCode2.Name = "colAreaCode2"
        Me.colAreaCode2.ReadOnly = True
        Me.colAreaCode2.Visible = False
        '
        'colPhoneNumber2
        '
        Me.colPhoneNumber2.DataPropertyName = "PhoneNumber2"
        Me.colPhoneNumber2.HeaderText = "PhoneNumber2"
        Me.colPhoneNumber2.Name = "colPhoneNumber2"
        Me.colPhoneNumber2.ReadOnly = True
        Me.colPhoneNumber2.Visible = False
        '
        'colAreaCodeFax
        '
        Me.colAreaCodeFax.DataPropertyName = "AreaCodeFax"
        Me.colAreaCodeFax.HeaderText = "AreaCodeFax"
        Me.colAreaCodeFax.Name = "colAreaCodeFax"
        Me.colAreaCodeFax.ReadOnly = True
        Me.colAreaCodeFax.Visible = False
        '
        'colFaxNumber
        '
        Me.colFaxNumber.DataPropertyName = "FaxNumber"
        Me.colFaxNumber.HeaderText = "FaxNumber"
        Me.colFaxNumber.Name = "colFaxNumber"
        Me.colFaxNumber.ReadOnly = True
        Me.colFaxNumber.Visible = False
        '
        'colAsLoadedschoolProviderID
        '
        Me.colAsLoadedschoolProviderID.DataPropertyName = "AsLoadedschoolProviderID"
        Me.colAsLoadedschoolProviderID.HeaderText = "AsLoadedschoolProviderID"
        Me.colAsLoadedschoolProviderID.Name = "colAsLoadedschoolProviderID"
        Me.colAsLoadedschoolProviderID.Visible = False
        '
        'colPK
        '
        Me.colPK.DataPropertyName = "PK"
        Me.colPK.HeaderText = "PK"
        Me.colPK.Name = "colPK"
        Me.colPK.Visible = False
        '
        'TVRegionsSchoolsImgList
        '
        Me.TVRegionsSchoolsImgList.ImageStream = CType(resources.GetObject("TVRegionsSchoolsImgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TVRegionsSchoolsImgList.TransparentColor = System.Drawing.Color.Transparent
        Me.TVRegionsSchoolsImgList.Images.SetKeyName(0, "LightBlue_16.png")
        Me.TVRegionsSchoolsImgList.Images.SetKeyName(1, "School_16.png")
        '
        'lblTopInfo
        '
        Me.lblTopInfo.BackColor = System.Drawing.SystemColors.Info
        Me.lblTopInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTopInfo.Location = New System.Drawing.Point(12, 9)
        Me.lblTopInfo.Name = "lblTopInfo"
        Me.lblTopInfo.Size = New System.Drawing.Size(605, 24)
        Me.lblTopInfo.TabIndex = 29
        Me.lblTopInfo.Text = "text in code"
        Me.lblTopInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(14, 373)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(116, 13)
        Me.Label2.TabIndex = 34
        Me.Label2.Text = "Enter Group Password:"
        '
        'txtPassword
        '
        Me.txtPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.Location = New System.Drawing.Point(145, 370)
        Me.txtPassword.MaxLength = 50
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(190, 21)
        Me.txtPassword.TabIndex = 1
        '
        'btnExit
        '
        Me.btnExit.Image = My.Resources.Resources.ExitForm_24
        Me.btnExit.Location = New System.Drawing.Point(559, 348)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(58, 62)
        Me.btnExit.TabIndex = 3
        Me.btnExit.Text = "Exit"
        Me.btnExit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Image = My.Resources.Resources.CancelForm_24
        Me.btnCancel.Location = New System.Drawing.Point(495, 348)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(58, 62)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.PencilAndDocument_16
        Me.PictureBox1.Location = New System.Drawing.Point(17, 13)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 30
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 350)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(357, 13)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "Your password is set at the Group level and is global to all of your Schools."
        '
        'frmRegionsSchools
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(627, 420)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblTopInfo)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRegionsSchools"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Regions and Schools"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.Grid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblTopInfo As System.Windows.Forms.Label
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents TVRegionsSchoolsImgList As System.Windows.Forms.ImageList
    Friend WithEvents Grid1 As System.Windows.Forms.DataGridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents chkAll As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents colDisplayRegion As DataGridViewTextBoxColumn
    Friend WithEvents colDisplaySchool As DataGridViewTextBoxColumn
    Friend WithEvents colSchoolProviderID As DataGridViewTextBoxColumn
    Friend WithEvents colSelected As DataGridViewCheckBoxColumn
    Friend WithEvents colRegionID As DataGridViewTextBoxColumn
    Friend WithEvents colRegionCode As DataGridViewTextBoxColumn
    Friend WithEvents colRegionName As DataGridViewTextBoxColumn
    Friend WithEvents colRegionSortOrder As DataGridViewTextBoxColumn
    Friend WithEvents colSchoolID As DataGridViewTextBoxColumn
    Friend WithEvents colSchoolCode As DataGridViewTextBoxColumn
    Friend WithEvents colSchoolName As DataGridViewTextBoxColumn
    Friend WithEvents colSchoolSortOrder As DataGridViewTextBoxColumn
    Friend WithEvents colAddress1 As DataGridViewTextBoxColumn
    Friend WithEvents colAddress2 As DataGridViewTextBoxColumn
    Friend WithEvents colCity As DataGridViewTextBoxColumn
    Friend WithEvents colRegion As DataGridViewTextBoxColumn
    Friend WithEvents colPostalCode As DataGridViewTextBoxColumn
    Friend WithEvents colAreaCode1 As DataGridViewTextBoxColumn
    Friend WithEvents colPhoneNumber1 As DataGridViewTextBoxColumn
    Friend WithEvents colAreaCode2 As DataGridViewTextBoxColumn
    Friend WithEvents colPhoneNumber2 As DataGridViewTextBoxColumn
    Friend WithEvents colAreaCodeFax As DataGridViewTextBoxColumn
    Friend WithEvents colFaxNumber As DataGridViewTextBoxColumn
    Friend WithEvents colAsLoadedschoolProviderID As DataGridViewTextBoxColumn
    Friend WithEvents colPK As DataGridViewTextBoxColumn
End Class
