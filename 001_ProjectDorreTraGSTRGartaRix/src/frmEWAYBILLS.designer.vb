Partial Class frmEWAYBILLS
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.btnUpload = New System.Windows.Forms.Button()
        Me.btnFormat2 = New System.Windows.Forms.Button()
        Me.btnFormat3 = New System.Windows.Forms.Button()
        Me.btnCreateExcel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GBInvoiceDetails = New System.Windows.Forms.GroupBox()
        Me.lblTotalRec = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.gbEwaySettings = New System.Windows.Forms.GroupBox()
        Me.txtTransCode = New System.Windows.Forms.TextBox()
        Me.btnSettingsExit = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.dtpTransDate = New System.Windows.Forms.DateTimePicker()
        Me.txtVehicleNo = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.txtTransDocNo = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txtTransId = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txtTransName = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txtDistance = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.cmbTransMode = New System.Windows.Forms.ComboBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.cmbState = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtPlace = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txtAddress2 = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtAddress1 = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txtGSTIN = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtPin = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtPartyName = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.cmbDocType = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cmbSubType = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmbSupplyType = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblIgstAmt = New System.Windows.Forms.Label()
        Me.lblCgstAmt = New System.Windows.Forms.Label()
        Me.lblSgstAmt = New System.Windows.Forms.Label()
        Me.lblCessAmt = New System.Windows.Forms.Label()
        Me.gbFind = New System.Windows.Forms.GroupBox()
        Me.txtFind = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnFindOk = New System.Windows.Forms.Button()
        Me.GridInvoiceDet = New System.Windows.Forms.DataGridView()
        Me.GridInv = New System.Windows.Forms.DataGridView()
        Me.lblTaxableAmt = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.gBMonthInput = New System.Windows.Forms.GroupBox()
        Me.chkAmtInvWise = New System.Windows.Forms.CheckBox()
        Me.txtAreaName = New System.Windows.Forms.TextBox()
        Me.txtAreaCode = New System.Windows.Forms.TextBox()
        Me.txtSmanName = New System.Windows.Forms.TextBox()
        Me.txtSmanCode = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtRootName = New System.Windows.Forms.TextBox()
        Me.txtCustName = New System.Windows.Forms.TextBox()
        Me.txtRootCode = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtCustCode = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtBillAmt = New System.Windows.Forms.TextBox()
        Me.txtLocalCent = New System.Windows.Forms.TextBox()
        Me.txtRegUnreg = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkTagAll = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdOnline = New System.Windows.Forms.RadioButton()
        Me.rdOffline = New System.Windows.Forms.RadioButton()
        Me.txtFolderPath = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.cmbHSN = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnFindNext = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.rdInward = New System.Windows.Forms.RadioButton()
        Me.rdOutward = New System.Windows.Forms.RadioButton()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.jsonFolderDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GBInvoiceDetails.SuspendLayout()
        Me.gbEwaySettings.SuspendLayout()
        Me.gbFind.SuspendLayout()
        CType(Me.GridInvoiceDet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridInv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gBMonthInput.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnUpload
        '
        Me.btnUpload.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnUpload.Font = New System.Drawing.Font("Palatino Linotype", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUpload.ForeColor = System.Drawing.Color.White
        Me.btnUpload.Location = New System.Drawing.Point(5, 462)
        Me.btnUpload.Name = "btnUpload"
        Me.btnUpload.Size = New System.Drawing.Size(84, 26)
        Me.btnUpload.TabIndex = 18
        Me.btnUpload.Text = "UPLOAD"
        Me.btnUpload.UseVisualStyleBackColor = False
        '
        'btnFormat2
        '
        Me.btnFormat2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnFormat2.Font = New System.Drawing.Font("Palatino Linotype", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFormat2.ForeColor = System.Drawing.Color.White
        Me.btnFormat2.Location = New System.Drawing.Point(125, 462)
        Me.btnFormat2.Name = "btnFormat2"
        Me.btnFormat2.Size = New System.Drawing.Size(41, 26)
        Me.btnFormat2.TabIndex = 20
        Me.btnFormat2.Text = "F-2"
        Me.btnFormat2.UseVisualStyleBackColor = False
        '
        'btnFormat3
        '
        Me.btnFormat3.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnFormat3.Font = New System.Drawing.Font("Palatino Linotype", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFormat3.ForeColor = System.Drawing.Color.White
        Me.btnFormat3.Location = New System.Drawing.Point(164, 462)
        Me.btnFormat3.Name = "btnFormat3"
        Me.btnFormat3.Size = New System.Drawing.Size(41, 26)
        Me.btnFormat3.TabIndex = 21
        Me.btnFormat3.Text = "F-3"
        Me.btnFormat3.UseVisualStyleBackColor = False
        '
        'btnCreateExcel
        '
        Me.btnCreateExcel.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCreateExcel.Font = New System.Drawing.Font("Palatino Linotype", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCreateExcel.ForeColor = System.Drawing.Color.White
        Me.btnCreateExcel.Location = New System.Drawing.Point(86, 462)
        Me.btnCreateExcel.Name = "btnCreateExcel"
        Me.btnCreateExcel.Size = New System.Drawing.Size(41, 26)
        Me.btnCreateExcel.TabIndex = 19
        Me.btnCreateExcel.Text = "F-1"
        Me.btnCreateExcel.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Perpetua Titling MT", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(932, -1)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Find [F1] "
        '
        'GBInvoiceDetails
        '
        Me.GBInvoiceDetails.BackColor = System.Drawing.Color.RosyBrown
        Me.GBInvoiceDetails.Controls.Add(Me.lblTotalRec)
        Me.GBInvoiceDetails.Controls.Add(Me.Label13)
        Me.GBInvoiceDetails.Controls.Add(Me.gbEwaySettings)
        Me.GBInvoiceDetails.Controls.Add(Me.lblIgstAmt)
        Me.GBInvoiceDetails.Controls.Add(Me.lblCgstAmt)
        Me.GBInvoiceDetails.Controls.Add(Me.lblSgstAmt)
        Me.GBInvoiceDetails.Controls.Add(Me.lblCessAmt)
        Me.GBInvoiceDetails.Controls.Add(Me.gbFind)
        Me.GBInvoiceDetails.Controls.Add(Me.GridInvoiceDet)
        Me.GBInvoiceDetails.Controls.Add(Me.GridInv)
        Me.GBInvoiceDetails.Controls.Add(Me.Label1)
        Me.GBInvoiceDetails.Controls.Add(Me.btnCreateExcel)
        Me.GBInvoiceDetails.Controls.Add(Me.btnFormat3)
        Me.GBInvoiceDetails.Controls.Add(Me.btnFormat2)
        Me.GBInvoiceDetails.Controls.Add(Me.btnUpload)
        Me.GBInvoiceDetails.Controls.Add(Me.lblTaxableAmt)
        Me.GBInvoiceDetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GBInvoiceDetails.ForeColor = System.Drawing.Color.Black
        Me.GBInvoiceDetails.Location = New System.Drawing.Point(10, 154)
        Me.GBInvoiceDetails.Name = "GBInvoiceDetails"
        Me.GBInvoiceDetails.Size = New System.Drawing.Size(1013, 491)
        Me.GBInvoiceDetails.TabIndex = 28
        Me.GBInvoiceDetails.TabStop = False
        Me.GBInvoiceDetails.Text = "EWAY BILLS"
        '
        'lblTotalRec
        '
        Me.lblTotalRec.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalRec.ForeColor = System.Drawing.Color.Blue
        Me.lblTotalRec.Location = New System.Drawing.Point(148, 335)
        Me.lblTotalRec.Name = "lblTotalRec"
        Me.lblTotalRec.Size = New System.Drawing.Size(94, 16)
        Me.lblTotalRec.TabIndex = 43
        Me.lblTotalRec.Text = "Total"
        Me.lblTotalRec.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Blue
        Me.Label13.Location = New System.Drawing.Point(6, 336)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(134, 13)
        Me.Label13.TabIndex = 44
        Me.Label13.Text = "Total No. of Records :"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'gbEwaySettings
        '
        Me.gbEwaySettings.BackColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.gbEwaySettings.Controls.Add(Me.txtTransCode)
        Me.gbEwaySettings.Controls.Add(Me.btnSettingsExit)
        Me.gbEwaySettings.Controls.Add(Me.btnSave)
        Me.gbEwaySettings.Controls.Add(Me.Label34)
        Me.gbEwaySettings.Controls.Add(Me.dtpTransDate)
        Me.gbEwaySettings.Controls.Add(Me.txtVehicleNo)
        Me.gbEwaySettings.Controls.Add(Me.Label33)
        Me.gbEwaySettings.Controls.Add(Me.txtTransDocNo)
        Me.gbEwaySettings.Controls.Add(Me.Label32)
        Me.gbEwaySettings.Controls.Add(Me.Label31)
        Me.gbEwaySettings.Controls.Add(Me.txtTransId)
        Me.gbEwaySettings.Controls.Add(Me.Label30)
        Me.gbEwaySettings.Controls.Add(Me.txtTransName)
        Me.gbEwaySettings.Controls.Add(Me.Label29)
        Me.gbEwaySettings.Controls.Add(Me.txtDistance)
        Me.gbEwaySettings.Controls.Add(Me.Label28)
        Me.gbEwaySettings.Controls.Add(Me.cmbTransMode)
        Me.gbEwaySettings.Controls.Add(Me.Label27)
        Me.gbEwaySettings.Controls.Add(Me.cmbState)
        Me.gbEwaySettings.Controls.Add(Me.Label26)
        Me.gbEwaySettings.Controls.Add(Me.txtPlace)
        Me.gbEwaySettings.Controls.Add(Me.Label25)
        Me.gbEwaySettings.Controls.Add(Me.txtAddress2)
        Me.gbEwaySettings.Controls.Add(Me.Label24)
        Me.gbEwaySettings.Controls.Add(Me.txtAddress1)
        Me.gbEwaySettings.Controls.Add(Me.Label23)
        Me.gbEwaySettings.Controls.Add(Me.txtGSTIN)
        Me.gbEwaySettings.Controls.Add(Me.Label22)
        Me.gbEwaySettings.Controls.Add(Me.txtPin)
        Me.gbEwaySettings.Controls.Add(Me.Label21)
        Me.gbEwaySettings.Controls.Add(Me.txtPartyName)
        Me.gbEwaySettings.Controls.Add(Me.Label20)
        Me.gbEwaySettings.Controls.Add(Me.Label19)
        Me.gbEwaySettings.Controls.Add(Me.cmbDocType)
        Me.gbEwaySettings.Controls.Add(Me.Label12)
        Me.gbEwaySettings.Controls.Add(Me.cmbSubType)
        Me.gbEwaySettings.Controls.Add(Me.Label10)
        Me.gbEwaySettings.Controls.Add(Me.cmbSupplyType)
        Me.gbEwaySettings.Controls.Add(Me.Label11)
        Me.gbEwaySettings.Location = New System.Drawing.Point(72, 24)
        Me.gbEwaySettings.Name = "gbEwaySettings"
        Me.gbEwaySettings.Size = New System.Drawing.Size(869, 293)
        Me.gbEwaySettings.TabIndex = 42
        Me.gbEwaySettings.TabStop = False
        Me.gbEwaySettings.Visible = False
        '
        'txtTransCode
        '
        Me.txtTransCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtTransCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTransCode.Location = New System.Drawing.Point(98, 200)
        Me.txtTransCode.MaxLength = 20
        Me.txtTransCode.Name = "txtTransCode"
        Me.txtTransCode.Size = New System.Drawing.Size(84, 22)
        Me.txtTransCode.TabIndex = 25
        Me.txtTransCode.Text = "00"
        '
        'btnSettingsExit
        '
        Me.btnSettingsExit.BackColor = System.Drawing.Color.DarkRed
        Me.btnSettingsExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSettingsExit.ForeColor = System.Drawing.Color.White
        Me.btnSettingsExit.Location = New System.Drawing.Point(802, 260)
        Me.btnSettingsExit.Name = "btnSettingsExit"
        Me.btnSettingsExit.Size = New System.Drawing.Size(58, 29)
        Me.btnSettingsExit.TabIndex = 31
        Me.btnSettingsExit.Text = "Exit"
        Me.btnSettingsExit.UseVisualStyleBackColor = False
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(738, 260)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(58, 29)
        Me.btnSave.TabIndex = 30
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.Color.MistyRose
        Me.Label34.Location = New System.Drawing.Point(2, 256)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(867, 2)
        Me.Label34.TabIndex = 52
        '
        'dtpTransDate
        '
        Me.dtpTransDate.CustomFormat = "dd-MMM-yyyy"
        Me.dtpTransDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpTransDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpTransDate.Location = New System.Drawing.Point(343, 228)
        Me.dtpTransDate.Name = "dtpTransDate"
        Me.dtpTransDate.Size = New System.Drawing.Size(115, 22)
        Me.dtpTransDate.TabIndex = 28
        Me.dtpTransDate.Value = New Date(2017, 8, 17, 0, 0, 0, 0)
        '
        'txtVehicleNo
        '
        Me.txtVehicleNo.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtVehicleNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVehicleNo.Location = New System.Drawing.Point(544, 228)
        Me.txtVehicleNo.MaxLength = 10
        Me.txtVehicleNo.Name = "txtVehicleNo"
        Me.txtVehicleNo.Size = New System.Drawing.Size(133, 22)
        Me.txtVehicleNo.TabIndex = 29
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.ForeColor = System.Drawing.SystemColors.Info
        Me.Label33.Location = New System.Drawing.Point(464, 232)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(81, 13)
        Me.Label33.TabIndex = 49
        Me.Label33.Text = "Vehicle No. :"
        '
        'txtTransDocNo
        '
        Me.txtTransDocNo.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtTransDocNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTransDocNo.Location = New System.Drawing.Point(98, 228)
        Me.txtTransDocNo.MaxLength = 15
        Me.txtTransDocNo.Name = "txtTransDocNo"
        Me.txtTransDocNo.Size = New System.Drawing.Size(149, 22)
        Me.txtTransDocNo.TabIndex = 27
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.ForeColor = System.Drawing.SystemColors.Info
        Me.Label32.Location = New System.Drawing.Point(6, 232)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(94, 13)
        Me.Label32.TabIndex = 47
        Me.Label32.Text = "Trans DocNo. :"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.ForeColor = System.Drawing.SystemColors.Info
        Me.Label31.Location = New System.Drawing.Point(266, 232)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(78, 13)
        Me.Label31.TabIndex = 45
        Me.Label31.Text = "Trans Date :"
        '
        'txtTransId
        '
        Me.txtTransId.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtTransId.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTransId.Location = New System.Drawing.Point(652, 200)
        Me.txtTransId.MaxLength = 30
        Me.txtTransId.Name = "txtTransId"
        Me.txtTransId.Size = New System.Drawing.Size(208, 22)
        Me.txtTransId.TabIndex = 26
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.ForeColor = System.Drawing.SystemColors.Info
        Me.Label30.Location = New System.Drawing.Point(589, 204)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(64, 13)
        Me.Label30.TabIndex = 43
        Me.Label30.Text = "Trans ID :"
        '
        'txtTransName
        '
        Me.txtTransName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtTransName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTransName.Location = New System.Drawing.Point(184, 200)
        Me.txtTransName.MaxLength = 100
        Me.txtTransName.Name = "txtTransName"
        Me.txtTransName.ReadOnly = True
        Me.txtTransName.Size = New System.Drawing.Size(404, 22)
        Me.txtTransName.TabIndex = 32
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.ForeColor = System.Drawing.SystemColors.Info
        Me.Label29.Location = New System.Drawing.Point(17, 204)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(83, 13)
        Me.Label29.TabIndex = 41
        Me.Label29.Text = "Trans Name :"
        '
        'txtDistance
        '
        Me.txtDistance.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtDistance.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDistance.Location = New System.Drawing.Point(343, 170)
        Me.txtDistance.MaxLength = 8
        Me.txtDistance.Name = "txtDistance"
        Me.txtDistance.Size = New System.Drawing.Size(89, 22)
        Me.txtDistance.TabIndex = 24
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.ForeColor = System.Drawing.SystemColors.Info
        Me.Label28.Location = New System.Drawing.Point(250, 174)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(94, 13)
        Me.Label28.TabIndex = 39
        Me.Label28.Text = "Distance (Km) :"
        '
        'cmbTransMode
        '
        Me.cmbTransMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTransMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTransMode.FormattingEnabled = True
        Me.cmbTransMode.Location = New System.Drawing.Point(98, 170)
        Me.cmbTransMode.Name = "cmbTransMode"
        Me.cmbTransMode.Size = New System.Drawing.Size(149, 24)
        Me.cmbTransMode.TabIndex = 23
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ForeColor = System.Drawing.SystemColors.Info
        Me.Label27.Location = New System.Drawing.Point(18, 172)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(82, 13)
        Me.Label27.TabIndex = 37
        Me.Label27.Text = "Trans Mode :"
        '
        'cmbState
        '
        Me.cmbState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbState.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbState.IntegralHeight = False
        Me.cmbState.Location = New System.Drawing.Point(652, 142)
        Me.cmbState.Name = "cmbState"
        Me.cmbState.Size = New System.Drawing.Size(208, 24)
        Me.cmbState.TabIndex = 22
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.SystemColors.Info
        Me.Label26.Location = New System.Drawing.Point(608, 144)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(45, 13)
        Me.Label26.TabIndex = 35
        Me.Label26.Text = "State :"
        '
        'txtPlace
        '
        Me.txtPlace.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtPlace.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPlace.Location = New System.Drawing.Point(652, 114)
        Me.txtPlace.MaxLength = 50
        Me.txtPlace.Name = "txtPlace"
        Me.txtPlace.Size = New System.Drawing.Size(208, 22)
        Me.txtPlace.TabIndex = 20
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.SystemColors.Info
        Me.Label25.Location = New System.Drawing.Point(606, 117)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(47, 13)
        Me.Label25.TabIndex = 33
        Me.Label25.Text = "Place :"
        '
        'txtAddress2
        '
        Me.txtAddress2.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtAddress2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAddress2.Location = New System.Drawing.Point(98, 142)
        Me.txtAddress2.MaxLength = 50
        Me.txtAddress2.Name = "txtAddress2"
        Me.txtAddress2.Size = New System.Drawing.Size(504, 22)
        Me.txtAddress2.TabIndex = 21
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.SystemColors.Info
        Me.Label24.Location = New System.Drawing.Point(33, 145)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(67, 13)
        Me.Label24.TabIndex = 31
        Me.Label24.Text = "Address2 :"
        '
        'txtAddress1
        '
        Me.txtAddress1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtAddress1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAddress1.Location = New System.Drawing.Point(98, 114)
        Me.txtAddress1.MaxLength = 50
        Me.txtAddress1.Name = "txtAddress1"
        Me.txtAddress1.Size = New System.Drawing.Size(504, 22)
        Me.txtAddress1.TabIndex = 19
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.SystemColors.Info
        Me.Label23.Location = New System.Drawing.Point(33, 117)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(67, 13)
        Me.Label23.TabIndex = 29
        Me.Label23.Text = "Address1 :"
        '
        'txtGSTIN
        '
        Me.txtGSTIN.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGSTIN.Location = New System.Drawing.Point(714, 86)
        Me.txtGSTIN.MaxLength = 15
        Me.txtGSTIN.Name = "txtGSTIN"
        Me.txtGSTIN.Size = New System.Drawing.Size(146, 22)
        Me.txtGSTIN.TabIndex = 18
        Me.txtGSTIN.Text = "07AAAAA0000A1Z5"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.SystemColors.Info
        Me.Label22.Location = New System.Drawing.Point(663, 89)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(53, 13)
        Me.Label22.TabIndex = 27
        Me.Label22.Text = "GSTIN :"
        '
        'txtPin
        '
        Me.txtPin.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtPin.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPin.Location = New System.Drawing.Point(601, 86)
        Me.txtPin.MaxLength = 6
        Me.txtPin.Name = "txtPin"
        Me.txtPin.Size = New System.Drawing.Size(61, 22)
        Me.txtPin.TabIndex = 17
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.SystemColors.Info
        Me.Label21.Location = New System.Drawing.Point(540, 89)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(62, 13)
        Me.Label21.TabIndex = 25
        Me.Label21.Text = "PinCode :"
        '
        'txtPartyName
        '
        Me.txtPartyName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtPartyName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPartyName.Location = New System.Drawing.Point(98, 86)
        Me.txtPartyName.MaxLength = 50
        Me.txtPartyName.Name = "txtPartyName"
        Me.txtPartyName.Size = New System.Drawing.Size(439, 22)
        Me.txtPartyName.TabIndex = 16
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.SystemColors.Info
        Me.Label20.Location = New System.Drawing.Point(20, 89)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(80, 13)
        Me.Label20.TabIndex = 23
        Me.Label20.Text = "Party Name :"
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.MistyRose
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(11, 53)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(849, 27)
        Me.Label19.TabIndex = 22
        Me.Label19.Text = "eWayBill From"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbDocType
        '
        Me.cmbDocType.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cmbDocType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDocType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDocType.FormattingEnabled = True
        Me.cmbDocType.Location = New System.Drawing.Point(528, 24)
        Me.cmbDocType.Name = "cmbDocType"
        Me.cmbDocType.Size = New System.Drawing.Size(208, 24)
        Me.cmbDocType.TabIndex = 15
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.Info
        Me.Label12.Location = New System.Drawing.Point(459, 28)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(70, 13)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "Doc Type :"
        '
        'cmbSubType
        '
        Me.cmbSubType.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cmbSubType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSubType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSubType.FormattingEnabled = True
        Me.cmbSubType.Location = New System.Drawing.Point(246, 24)
        Me.cmbSubType.Name = "cmbSubType"
        Me.cmbSubType.Size = New System.Drawing.Size(208, 24)
        Me.cmbSubType.TabIndex = 14
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.Info
        Me.Label10.Location = New System.Drawing.Point(179, 28)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(69, 13)
        Me.Label10.TabIndex = 14
        Me.Label10.Text = "Sub Type :"
        '
        'cmbSupplyType
        '
        Me.cmbSupplyType.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbSupplyType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSupplyType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSupplyType.FormattingEnabled = True
        Me.cmbSupplyType.Items.AddRange(New Object() {"Inward", "Outward"})
        Me.cmbSupplyType.Location = New System.Drawing.Point(98, 23)
        Me.cmbSupplyType.Name = "cmbSupplyType"
        Me.cmbSupplyType.Size = New System.Drawing.Size(79, 24)
        Me.cmbSupplyType.TabIndex = 13
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.Info
        Me.Label11.Location = New System.Drawing.Point(15, 27)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(85, 13)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "Supply Type :"
        '
        'lblIgstAmt
        '
        Me.lblIgstAmt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIgstAmt.ForeColor = System.Drawing.Color.Blue
        Me.lblIgstAmt.Location = New System.Drawing.Point(375, 466)
        Me.lblIgstAmt.Name = "lblIgstAmt"
        Me.lblIgstAmt.Size = New System.Drawing.Size(36, 17)
        Me.lblIgstAmt.TabIndex = 37
        Me.lblIgstAmt.Text = "IGST"
        Me.lblIgstAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCgstAmt
        '
        Me.lblCgstAmt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCgstAmt.ForeColor = System.Drawing.Color.Blue
        Me.lblCgstAmt.Location = New System.Drawing.Point(539, 466)
        Me.lblCgstAmt.Name = "lblCgstAmt"
        Me.lblCgstAmt.Size = New System.Drawing.Size(40, 17)
        Me.lblCgstAmt.TabIndex = 38
        Me.lblCgstAmt.Text = "CGST"
        Me.lblCgstAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSgstAmt
        '
        Me.lblSgstAmt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSgstAmt.ForeColor = System.Drawing.Color.Blue
        Me.lblSgstAmt.Location = New System.Drawing.Point(706, 466)
        Me.lblSgstAmt.Name = "lblSgstAmt"
        Me.lblSgstAmt.Size = New System.Drawing.Size(40, 17)
        Me.lblSgstAmt.TabIndex = 39
        Me.lblSgstAmt.Text = "SGST"
        Me.lblSgstAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCessAmt
        '
        Me.lblCessAmt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCessAmt.ForeColor = System.Drawing.Color.Blue
        Me.lblCessAmt.Location = New System.Drawing.Point(916, 466)
        Me.lblCessAmt.Name = "lblCessAmt"
        Me.lblCessAmt.Size = New System.Drawing.Size(39, 17)
        Me.lblCessAmt.TabIndex = 40
        Me.lblCessAmt.Text = "CESS"
        Me.lblCessAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'gbFind
        '
        Me.gbFind.Controls.Add(Me.txtFind)
        Me.gbFind.Controls.Add(Me.Label15)
        Me.gbFind.Controls.Add(Me.btnCancel)
        Me.gbFind.Controls.Add(Me.btnFindOk)
        Me.gbFind.Location = New System.Drawing.Point(162, 190)
        Me.gbFind.Name = "gbFind"
        Me.gbFind.Size = New System.Drawing.Size(683, 74)
        Me.gbFind.TabIndex = 35
        Me.gbFind.TabStop = False
        Me.gbFind.Visible = False
        '
        'txtFind
        '
        Me.txtFind.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFind.Location = New System.Drawing.Point(92, 28)
        Me.txtFind.MaxLength = 30
        Me.txtFind.Name = "txtFind"
        Me.txtFind.Size = New System.Drawing.Size(428, 26)
        Me.txtFind.TabIndex = 2
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Perpetua Titling MT", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(18, 32)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(70, 16)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = "Search :"
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Palatino Linotype", 14.25!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.ForeColor = System.Drawing.Color.White
        Me.btnCancel.Location = New System.Drawing.Point(576, 24)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(92, 35)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnFindOk
        '
        Me.btnFindOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnFindOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnFindOk.Font = New System.Drawing.Font("Palatino Linotype", 14.25!, System.Drawing.FontStyle.Bold)
        Me.btnFindOk.ForeColor = System.Drawing.Color.White
        Me.btnFindOk.Location = New System.Drawing.Point(526, 24)
        Me.btnFindOk.Name = "btnFindOk"
        Me.btnFindOk.Size = New System.Drawing.Size(51, 35)
        Me.btnFindOk.TabIndex = 0
        Me.btnFindOk.Text = "Ok"
        Me.btnFindOk.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnFindOk.UseVisualStyleBackColor = False
        '
        'GridInvoiceDet
        '
        Me.GridInvoiceDet.AllowUserToAddRows = False
        Me.GridInvoiceDet.AllowUserToDeleteRows = False
        Me.GridInvoiceDet.AllowUserToResizeColumns = False
        Me.GridInvoiceDet.AllowUserToResizeRows = False
        Me.GridInvoiceDet.BackgroundColor = System.Drawing.Color.MistyRose
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GridInvoiceDet.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle14
        Me.GridInvoiceDet.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.Color.MistyRose
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GridInvoiceDet.DefaultCellStyle = DataGridViewCellStyle15
        Me.GridInvoiceDet.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.GridInvoiceDet.EnableHeadersVisualStyles = False
        Me.GridInvoiceDet.Location = New System.Drawing.Point(7, 351)
        Me.GridInvoiceDet.Name = "GridInvoiceDet"
        Me.GridInvoiceDet.RowHeadersVisible = False
        Me.GridInvoiceDet.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.GridInvoiceDet.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.GridInvoiceDet.Size = New System.Drawing.Size(1000, 112)
        Me.GridInvoiceDet.TabIndex = 34
        '
        'GridInv
        '
        Me.GridInv.AllowUserToAddRows = False
        Me.GridInv.AllowUserToDeleteRows = False
        Me.GridInv.AllowUserToResizeColumns = False
        Me.GridInv.AllowUserToResizeRows = False
        Me.GridInv.BackgroundColor = System.Drawing.Color.MistyRose
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GridInv.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle16
        Me.GridInv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.Color.MistyRose
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GridInv.DefaultCellStyle = DataGridViewCellStyle17
        Me.GridInv.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.GridInv.EnableHeadersVisualStyles = False
        Me.GridInv.Location = New System.Drawing.Point(7, 15)
        Me.GridInv.Name = "GridInv"
        Me.GridInv.RowHeadersVisible = False
        Me.GridInv.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.GridInv.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.GridInv.Size = New System.Drawing.Size(1000, 318)
        Me.GridInv.TabIndex = 33
        '
        'lblTaxableAmt
        '
        Me.lblTaxableAmt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTaxableAmt.ForeColor = System.Drawing.Color.Blue
        Me.lblTaxableAmt.Location = New System.Drawing.Point(240, 466)
        Me.lblTaxableAmt.Name = "lblTaxableAmt"
        Me.lblTaxableAmt.Size = New System.Drawing.Size(52, 17)
        Me.lblTaxableAmt.TabIndex = 36
        Me.lblTaxableAmt.Text = "Taxable"
        Me.lblTaxableAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BackColor = System.Drawing.Color.Snow
        Me.ProgressBar1.ForeColor = System.Drawing.Color.Teal
        Me.ProgressBar1.Location = New System.Drawing.Point(10, 646)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(1011, 20)
        Me.ProgressBar1.Step = 15
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 29
        Me.ProgressBar1.Visible = False
        '
        'gBMonthInput
        '
        Me.gBMonthInput.BackColor = System.Drawing.Color.RosyBrown
        Me.gBMonthInput.Controls.Add(Me.chkAmtInvWise)
        Me.gBMonthInput.Controls.Add(Me.txtAreaName)
        Me.gBMonthInput.Controls.Add(Me.txtAreaCode)
        Me.gBMonthInput.Controls.Add(Me.txtSmanName)
        Me.gBMonthInput.Controls.Add(Me.txtSmanCode)
        Me.gBMonthInput.Controls.Add(Me.Label7)
        Me.gBMonthInput.Controls.Add(Me.txtRootName)
        Me.gBMonthInput.Controls.Add(Me.txtCustName)
        Me.gBMonthInput.Controls.Add(Me.txtRootCode)
        Me.gBMonthInput.Controls.Add(Me.Label6)
        Me.gBMonthInput.Controls.Add(Me.Label8)
        Me.gBMonthInput.Controls.Add(Me.txtCustCode)
        Me.gBMonthInput.Controls.Add(Me.Label5)
        Me.gBMonthInput.Controls.Add(Me.Label4)
        Me.gBMonthInput.Controls.Add(Me.txtBillAmt)
        Me.gBMonthInput.Controls.Add(Me.txtLocalCent)
        Me.gBMonthInput.Controls.Add(Me.txtRegUnreg)
        Me.gBMonthInput.Controls.Add(Me.Label9)
        Me.gBMonthInput.Controls.Add(Me.Label3)
        Me.gBMonthInput.Controls.Add(Me.chkTagAll)
        Me.gBMonthInput.Controls.Add(Me.GroupBox1)
        Me.gBMonthInput.Controls.Add(Me.cmbHSN)
        Me.gBMonthInput.Controls.Add(Me.Label17)
        Me.gBMonthInput.Controls.Add(Me.btnOk)
        Me.gBMonthInput.Controls.Add(Me.btnFindNext)
        Me.gBMonthInput.Controls.Add(Me.btnExit)
        Me.gBMonthInput.Controls.Add(Me.GroupBox4)
        Me.gBMonthInput.Controls.Add(Me.Label16)
        Me.gBMonthInput.Controls.Add(Me.Label2)
        Me.gBMonthInput.Controls.Add(Me.dtpTo)
        Me.gBMonthInput.Controls.Add(Me.Label18)
        Me.gBMonthInput.Controls.Add(Me.dtpFrom)
        Me.gBMonthInput.Location = New System.Drawing.Point(6, 26)
        Me.gBMonthInput.Name = "gBMonthInput"
        Me.gBMonthInput.Size = New System.Drawing.Size(1013, 126)
        Me.gBMonthInput.TabIndex = 30
        Me.gBMonthInput.TabStop = False
        '
        'chkAmtInvWise
        '
        Me.chkAmtInvWise.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAmtInvWise.Location = New System.Drawing.Point(670, 100)
        Me.chkAmtInvWise.Name = "chkAmtInvWise"
        Me.chkAmtInvWise.Size = New System.Drawing.Size(120, 19)
        Me.chkAmtInvWise.TabIndex = 47
        Me.chkAmtInvWise.Text = "Amt. Invoice Wise"
        Me.chkAmtInvWise.UseVisualStyleBackColor = True
        '
        'txtAreaName
        '
        Me.txtAreaName.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAreaName.Location = New System.Drawing.Point(134, 71)
        Me.txtAreaName.Name = "txtAreaName"
        Me.txtAreaName.ReadOnly = True
        Me.txtAreaName.Size = New System.Drawing.Size(368, 22)
        Me.txtAreaName.TabIndex = 7
        Me.txtAreaName.TabStop = False
        '
        'txtAreaCode
        '
        Me.txtAreaCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtAreaCode.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAreaCode.Location = New System.Drawing.Point(49, 71)
        Me.txtAreaCode.Name = "txtAreaCode"
        Me.txtAreaCode.Size = New System.Drawing.Size(84, 22)
        Me.txtAreaCode.TabIndex = 6
        Me.txtAreaCode.Text = "00"
        '
        'txtSmanName
        '
        Me.txtSmanName.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSmanName.Location = New System.Drawing.Point(651, 45)
        Me.txtSmanName.Name = "txtSmanName"
        Me.txtSmanName.ReadOnly = True
        Me.txtSmanName.Size = New System.Drawing.Size(354, 22)
        Me.txtSmanName.TabIndex = 5
        Me.txtSmanName.TabStop = False
        '
        'txtSmanCode
        '
        Me.txtSmanCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtSmanCode.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSmanCode.Location = New System.Drawing.Point(566, 45)
        Me.txtSmanCode.Name = "txtSmanCode"
        Me.txtSmanCode.Size = New System.Drawing.Size(84, 22)
        Me.txtSmanCode.TabIndex = 4
        Me.txtSmanCode.Text = "00"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(7, 75)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 15)
        Me.Label7.TabIndex = 46
        Me.Label7.Text = "Area :"
        '
        'txtRootName
        '
        Me.txtRootName.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRootName.Location = New System.Drawing.Point(651, 71)
        Me.txtRootName.Name = "txtRootName"
        Me.txtRootName.ReadOnly = True
        Me.txtRootName.Size = New System.Drawing.Size(354, 22)
        Me.txtRootName.TabIndex = 9
        Me.txtRootName.TabStop = False
        '
        'txtCustName
        '
        Me.txtCustName.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCustName.Location = New System.Drawing.Point(134, 45)
        Me.txtCustName.Name = "txtCustName"
        Me.txtCustName.ReadOnly = True
        Me.txtCustName.Size = New System.Drawing.Size(368, 22)
        Me.txtCustName.TabIndex = 3
        Me.txtCustName.TabStop = False
        '
        'txtRootCode
        '
        Me.txtRootCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtRootCode.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRootCode.Location = New System.Drawing.Point(566, 71)
        Me.txtRootCode.Name = "txtRootCode"
        Me.txtRootCode.Size = New System.Drawing.Size(84, 22)
        Me.txtRootCode.TabIndex = 8
        Me.txtRootCode.Text = "00"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(515, 49)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(45, 15)
        Me.Label6.TabIndex = 46
        Me.Label6.Text = "Sman :"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(514, 75)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(46, 15)
        Me.Label8.TabIndex = 46
        Me.Label8.Text = "Route :"
        '
        'txtCustCode
        '
        Me.txtCustCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtCustCode.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCustCode.Location = New System.Drawing.Point(49, 45)
        Me.txtCustCode.Name = "txtCustCode"
        Me.txtCustCode.Size = New System.Drawing.Size(84, 22)
        Me.txtCustCode.TabIndex = 2
        Me.txtCustCode.Text = "00"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(4, 49)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(44, 15)
        Me.Label5.TabIndex = 46
        Me.Label5.Text = "Party :"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(513, 101)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(73, 15)
        Me.Label4.TabIndex = 45
        Me.Label4.Text = "Bill Amt. >="
        '
        'txtBillAmt
        '
        Me.txtBillAmt.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBillAmt.Location = New System.Drawing.Point(589, 97)
        Me.txtBillAmt.MaxLength = 10
        Me.txtBillAmt.Name = "txtBillAmt"
        Me.txtBillAmt.Size = New System.Drawing.Size(78, 23)
        Me.txtBillAmt.TabIndex = 13
        Me.txtBillAmt.Text = "50000.00"
        '
        'txtLocalCent
        '
        Me.txtLocalCent.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtLocalCent.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLocalCent.Location = New System.Drawing.Point(166, 97)
        Me.txtLocalCent.MaxLength = 1
        Me.txtLocalCent.Name = "txtLocalCent"
        Me.txtLocalCent.Size = New System.Drawing.Size(25, 23)
        Me.txtLocalCent.TabIndex = 10
        Me.txtLocalCent.Text = "B"
        Me.txtLocalCent.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtRegUnreg
        '
        Me.txtRegUnreg.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtRegUnreg.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRegUnreg.Location = New System.Drawing.Point(403, 97)
        Me.txtRegUnreg.MaxLength = 1
        Me.txtRegUnreg.Name = "txtRegUnreg"
        Me.txtRegUnreg.Size = New System.Drawing.Size(25, 23)
        Me.txtRegUnreg.TabIndex = 11
        Me.txtRegUnreg.Text = "A"
        Me.txtRegUnreg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(5, 101)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(156, 15)
        Me.Label9.TabIndex = 43
        Me.Label9.Text = "L(ocal) / C(entral) / B(oth) :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(196, 101)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(206, 15)
        Me.Label3.TabIndex = 43
        Me.Label3.Text = "R(egistered) / U(nregistered) / A(ll) :"
        '
        'chkTagAll
        '
        Me.chkTagAll.AutoSize = True
        Me.chkTagAll.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTagAll.Location = New System.Drawing.Point(946, 99)
        Me.chkTagAll.Name = "chkTagAll"
        Me.chkTagAll.Size = New System.Drawing.Size(65, 19)
        Me.chkTagAll.TabIndex = 17
        Me.chkTagAll.Text = "Tag All"
        Me.chkTagAll.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdOnline)
        Me.GroupBox1.Controls.Add(Me.rdOffline)
        Me.GroupBox1.Controls.Add(Me.txtFolderPath)
        Me.GroupBox1.Controls.Add(Me.btnBrowse)
        Me.GroupBox1.Location = New System.Drawing.Point(503, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(502, 40)
        Me.GroupBox1.TabIndex = 33
        Me.GroupBox1.TabStop = False
        '
        'rdOnline
        '
        Me.rdOnline.AutoSize = True
        Me.rdOnline.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdOnline.Location = New System.Drawing.Point(7, 14)
        Me.rdOnline.Name = "rdOnline"
        Me.rdOnline.Size = New System.Drawing.Size(76, 19)
        Me.rdOnline.TabIndex = 6
        Me.rdOnline.Text = "ONLINE"
        Me.rdOnline.UseVisualStyleBackColor = True
        '
        'rdOffline
        '
        Me.rdOffline.AutoSize = True
        Me.rdOffline.Checked = True
        Me.rdOffline.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdOffline.Location = New System.Drawing.Point(85, 14)
        Me.rdOffline.Name = "rdOffline"
        Me.rdOffline.Size = New System.Drawing.Size(82, 19)
        Me.rdOffline.TabIndex = 5
        Me.rdOffline.TabStop = True
        Me.rdOffline.Text = "OFFLINE"
        Me.rdOffline.UseVisualStyleBackColor = True
        '
        'txtFolderPath
        '
        Me.txtFolderPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFolderPath.Location = New System.Drawing.Point(171, 11)
        Me.txtFolderPath.MaxLength = 32576
        Me.txtFolderPath.Name = "txtFolderPath"
        Me.txtFolderPath.ReadOnly = True
        Me.txtFolderPath.Size = New System.Drawing.Size(292, 24)
        Me.txtFolderPath.TabIndex = 89
        Me.txtFolderPath.TabStop = False
        '
        'btnBrowse
        '
        Me.btnBrowse.BackColor = System.Drawing.Color.Transparent
        Me.btnBrowse.BackgroundImage = My.Resources.Resources.NewFolder
        Me.btnBrowse.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnBrowse.Font = New System.Drawing.Font("Palatino Linotype", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBrowse.ForeColor = System.Drawing.Color.White
        Me.btnBrowse.Location = New System.Drawing.Point(464, 9)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(36, 29)
        Me.btnBrowse.TabIndex = 33
        Me.btnBrowse.UseVisualStyleBackColor = False
        '
        'cmbHSN
        '
        Me.cmbHSN.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbHSN.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbHSN.FormattingEnabled = True
        Me.cmbHSN.Items.AddRange(New Object() {"4", "2", "8"})
        Me.cmbHSN.Location = New System.Drawing.Point(478, 97)
        Me.cmbHSN.Name = "cmbHSN"
        Me.cmbHSN.Size = New System.Drawing.Size(31, 24)
        Me.cmbHSN.TabIndex = 12
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Perpetua Titling MT", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(3, 17)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(0, 13)
        Me.Label17.TabIndex = 1
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOk.Font = New System.Drawing.Font("Palatino Linotype", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOk.ForeColor = System.Drawing.Color.White
        Me.btnOk.Location = New System.Drawing.Point(789, 94)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(41, 27)
        Me.btnOk.TabIndex = 14
        Me.btnOk.Text = "Ok"
        Me.btnOk.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'btnFindNext
        '
        Me.btnFindNext.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnFindNext.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnFindNext.Font = New System.Drawing.Font("Palatino Linotype", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFindNext.ForeColor = System.Drawing.Color.White
        Me.btnFindNext.Location = New System.Drawing.Point(875, 94)
        Me.btnFindNext.Name = "btnFindNext"
        Me.btnFindNext.Size = New System.Drawing.Size(70, 27)
        Me.btnFindNext.TabIndex = 16
        Me.btnFindNext.Text = "Find &Next"
        Me.btnFindNext.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnFindNext.UseVisualStyleBackColor = False
        '
        'btnExit
        '
        Me.btnExit.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.Font = New System.Drawing.Font("Palatino Linotype", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.ForeColor = System.Drawing.Color.White
        Me.btnExit.Location = New System.Drawing.Point(828, 94)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(49, 27)
        Me.btnExit.TabIndex = 15
        Me.btnExit.Text = "Exit"
        Me.btnExit.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnExit.UseVisualStyleBackColor = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rdInward)
        Me.GroupBox4.Controls.Add(Me.rdOutward)
        Me.GroupBox4.Location = New System.Drawing.Point(323, 0)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(179, 40)
        Me.GroupBox4.TabIndex = 29
        Me.GroupBox4.TabStop = False
        '
        'rdInward
        '
        Me.rdInward.AutoSize = True
        Me.rdInward.Enabled = False
        Me.rdInward.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdInward.Location = New System.Drawing.Point(98, 15)
        Me.rdInward.Name = "rdInward"
        Me.rdInward.Size = New System.Drawing.Size(79, 19)
        Me.rdInward.TabIndex = 4
        Me.rdInward.Text = "INWARD"
        Me.rdInward.UseVisualStyleBackColor = True
        '
        'rdOutward
        '
        Me.rdOutward.AutoSize = True
        Me.rdOutward.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdOutward.Location = New System.Drawing.Point(6, 15)
        Me.rdOutward.Name = "rdOutward"
        Me.rdOutward.Size = New System.Drawing.Size(93, 19)
        Me.rdOutward.TabIndex = 3
        Me.rdOutward.Text = "OUTWARD"
        Me.rdOutward.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(5, 18)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(43, 15)
        Me.Label16.TabIndex = 1
        Me.Label16.Text = "From :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(171, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(27, 15)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "To :"
        '
        'dtpTo
        '
        Me.dtpTo.CustomFormat = "dd-MMM-yyyy"
        Me.dtpTo.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpTo.Location = New System.Drawing.Point(200, 14)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(121, 22)
        Me.dtpTo.TabIndex = 1
        Me.dtpTo.Value = New Date(2017, 8, 17, 0, 0, 0, 0)
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Perpetua Titling MT", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(434, 101)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(40, 13)
        Me.Label18.TabIndex = 1
        Me.Label18.Text = "HSN :"
        '
        'dtpFrom
        '
        Me.dtpFrom.CalendarFont = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpFrom.CustomFormat = "dd-MMM-yyyy"
        Me.dtpFrom.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpFrom.Location = New System.Drawing.Point(49, 14)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(121, 22)
        Me.dtpFrom.TabIndex = 0
        Me.dtpFrom.Value = New Date(2017, 8, 17, 0, 0, 0, 0)
        '
        'frmEWAYBILLS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AntiqueWhite
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(1024, 674)
        Me.ControlBox = False
        Me.Controls.Add(Me.gBMonthInput)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.GBInvoiceDetails)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmEWAYBILLS"
        Me.Text = "EWAY BILLS"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.GBInvoiceDetails.ResumeLayout(False)
        Me.GBInvoiceDetails.PerformLayout()
        Me.gbEwaySettings.ResumeLayout(False)
        Me.gbEwaySettings.PerformLayout()
        Me.gbFind.ResumeLayout(False)
        Me.gbFind.PerformLayout()
        CType(Me.GridInvoiceDet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridInv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gBMonthInput.ResumeLayout(False)
        Me.gBMonthInput.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
