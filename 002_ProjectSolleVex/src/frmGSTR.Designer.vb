Partial Class frmGSTR
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.GridInvoiceDet = New System.Windows.Forms.DataGridView()
        Me.gBMonthInput = New System.Windows.Forms.GroupBox()
        Me.cmbHSN = New System.Windows.Forms.ComboBox()
        Me.cmbYear = New System.Windows.Forms.ComboBox()
        Me.cmbMonth = New System.Windows.Forms.ComboBox()
        Me.txtAddInvoice = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnAddInvoice = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.lblInvoiceNo = New System.Windows.Forms.Label()
        Me.btnFindNext = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ChkAddExpiry = New System.Windows.Forms.CheckBox()
        Me.ChkEsAdd = New System.Windows.Forms.CheckBox()
        Me.chkShowExpAmend = New System.Windows.Forms.CheckBox()
        Me.chkShowCDNAmend = New System.Windows.Forms.CheckBox()
        Me.ChkShowSaleAmend = New System.Windows.Forms.CheckBox()
        Me.cmdShowAllExp = New System.Windows.Forms.CheckBox()
        Me.cmdShowAllCDN = New System.Windows.Forms.CheckBox()
        Me.ChkShowAllSale = New System.Windows.Forms.CheckBox()
        Me.rdExportAmend = New System.Windows.Forms.RadioButton()
        Me.rdB2B = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.rdExportStatus = New System.Windows.Forms.RadioButton()
        Me.rdCdnStatus = New System.Windows.Forms.RadioButton()
        Me.rdExportView = New System.Windows.Forms.RadioButton()
        Me.rdSaleStatus = New System.Windows.Forms.RadioButton()
        Me.rdCdnView = New System.Windows.Forms.RadioButton()
        Me.rdB2C = New System.Windows.Forms.RadioButton()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.GBInvoiceDetails = New System.Windows.Forms.GroupBox()
        Me.gbFind = New System.Windows.Forms.GroupBox()
        Me.txtFind = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnFindOk = New System.Windows.Forms.Button()
        Me.gbGetSaleInvoice = New System.Windows.Forms.GroupBox()
        Me.gbSaleInvoiceHeader = New System.Windows.Forms.GroupBox()
        Me.RdInvalid = New System.Windows.Forms.RadioButton()
        Me.RdValid = New System.Windows.Forms.RadioButton()
        Me.chkTagAll = New System.Windows.Forms.CheckBox()
        Me.btnExcel = New System.Windows.Forms.Button()
        Me.btnInvoiceUpload = New System.Windows.Forms.Button()
        Me.grid_InvalidSaleInvSummary = New System.Windows.Forms.DataGridView()
        Me.btnExitgbSaleInvoice = New System.Windows.Forms.Button()
        Me.grid_SaleInvoice = New System.Windows.Forms.DataGridView()
        Me.btnCreateExcel = New System.Windows.Forms.Button()
        Me.GridInvoice = New System.Windows.Forms.DataGridView()
        Me.btnFormat3 = New System.Windows.Forms.Button()
        Me.btnFormat2 = New System.Windows.Forms.Button()
        Me.btnUpload = New System.Windows.Forms.Button()
        Me.lblTotTaxAmt = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblTotTaxable = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblTotInvAmt = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblTotalRec = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblTaxableAmt = New System.Windows.Forms.Label()
        Me.lblIgstAmt = New System.Windows.Forms.Label()
        Me.lblCgstAmt = New System.Windows.Forms.Label()
        Me.lblSgstAmt = New System.Windows.Forms.Label()
        Me.lblCessAmt = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lblTotIgstAmt = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.lblSgstTot = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.lblCgstTot = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.lblInvTot = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.lbligsttot = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        CType(Me.GridInvoiceDet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gBMonthInput.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GBInvoiceDetails.SuspendLayout()
        Me.gbFind.SuspendLayout()
        Me.gbGetSaleInvoice.SuspendLayout()
        Me.gbSaleInvoiceHeader.SuspendLayout()
        CType(Me.grid_InvalidSaleInvSummary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grid_SaleInvoice, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridInvoice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.Font = New System.Drawing.Font("Palatino Linotype", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.ForeColor = System.Drawing.Color.White
        Me.btnExit.Location = New System.Drawing.Point(954, 7)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(57, 27)
        Me.btnExit.TabIndex = 0
        Me.btnExit.Text = "Exit"
        Me.btnExit.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnExit.UseVisualStyleBackColor = False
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
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(121, 17)
        Me.ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
        '
        'dtpFrom
        '
        Me.dtpFrom.CustomFormat = "dd-MMM-yy"
        Me.dtpFrom.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpFrom.Location = New System.Drawing.Point(221, 14)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(100, 23)
        Me.dtpFrom.TabIndex = 1
        Me.dtpFrom.Value = New Date(2017, 8, 17, 0, 0, 0, 0)
        '
        'GridInvoiceDet
        '
        Me.GridInvoiceDet.AllowUserToAddRows = False
        Me.GridInvoiceDet.AllowUserToDeleteRows = False
        Me.GridInvoiceDet.AllowUserToResizeColumns = False
        Me.GridInvoiceDet.AllowUserToResizeRows = False
        Me.GridInvoiceDet.BackgroundColor = System.Drawing.Color.MistyRose
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GridInvoiceDet.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.GridInvoiceDet.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.MistyRose
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GridInvoiceDet.DefaultCellStyle = DataGridViewCellStyle2
        Me.GridInvoiceDet.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.GridInvoiceDet.EnableHeadersVisualStyles = False
        Me.GridInvoiceDet.Location = New System.Drawing.Point(6, 375)
        Me.GridInvoiceDet.Name = "GridInvoiceDet"
        Me.GridInvoiceDet.RowHeadersVisible = False
        Me.GridInvoiceDet.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.GridInvoiceDet.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.GridInvoiceDet.Size = New System.Drawing.Size(999, 117)
        Me.GridInvoiceDet.TabIndex = 0
        '
        'gBMonthInput
        '
        Me.gBMonthInput.BackColor = System.Drawing.Color.RosyBrown
        Me.gBMonthInput.Controls.Add(Me.cmbHSN)
        Me.gBMonthInput.Controls.Add(Me.cmbYear)
        Me.gBMonthInput.Controls.Add(Me.cmbMonth)
        Me.gBMonthInput.Controls.Add(Me.txtAddInvoice)
        Me.gBMonthInput.Controls.Add(Me.Label3)
        Me.gBMonthInput.Controls.Add(Me.btnAddInvoice)
        Me.gBMonthInput.Controls.Add(Me.Label17)
        Me.gBMonthInput.Controls.Add(Me.btnOk)
        Me.gBMonthInput.Controls.Add(Me.lblInvoiceNo)
        Me.gBMonthInput.Controls.Add(Me.btnFindNext)
        Me.gBMonthInput.Controls.Add(Me.btnExit)
        Me.gBMonthInput.Controls.Add(Me.GroupBox4)
        Me.gBMonthInput.Controls.Add(Me.Label16)
        Me.gBMonthInput.Controls.Add(Me.Label2)
        Me.gBMonthInput.Controls.Add(Me.dtpTo)
        Me.gBMonthInput.Controls.Add(Me.Label18)
        Me.gBMonthInput.Controls.Add(Me.dtpFrom)
        Me.gBMonthInput.Location = New System.Drawing.Point(6, 21)
        Me.gBMonthInput.Name = "gBMonthInput"
        Me.gBMonthInput.Size = New System.Drawing.Size(1013, 79)
        Me.gBMonthInput.TabIndex = 0
        Me.gBMonthInput.TabStop = False
        '
        'cmbHSN
        '
        Me.cmbHSN.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbHSN.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbHSN.FormattingEnabled = True
        Me.cmbHSN.Items.AddRange(New Object() {"4", "2", "8"})
        Me.cmbHSN.Location = New System.Drawing.Point(64, 42)
        Me.cmbHSN.Name = "cmbHSN"
        Me.cmbHSN.Size = New System.Drawing.Size(31, 24)
        Me.cmbHSN.TabIndex = 31
        '
        'cmbYear
        '
        Me.cmbYear.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbYear.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbYear.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbYear.FormattingEnabled = True
        Me.cmbYear.Location = New System.Drawing.Point(113, 14)
        Me.cmbYear.Name = "cmbYear"
        Me.cmbYear.Size = New System.Drawing.Size(57, 24)
        Me.cmbYear.TabIndex = 31
        '
        'cmbMonth
        '
        Me.cmbMonth.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbMonth.FormattingEnabled = True
        Me.cmbMonth.Location = New System.Drawing.Point(64, 14)
        Me.cmbMonth.Name = "cmbMonth"
        Me.cmbMonth.Size = New System.Drawing.Size(48, 24)
        Me.cmbMonth.TabIndex = 31
        '
        'txtAddInvoice
        '
        Me.txtAddInvoice.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtAddInvoice.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAddInvoice.Location = New System.Drawing.Point(320, 43)
        Me.txtAddInvoice.MaxLength = 16
        Me.txtAddInvoice.Name = "txtAddInvoice"
        Me.txtAddInvoice.Size = New System.Drawing.Size(135, 22)
        Me.txtAddInvoice.TabIndex = 2
        Me.txtAddInvoice.TabStop = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(662, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(1, 65)
        Me.Label3.TabIndex = 30
        Me.Label3.Text = "Label3"
        '
        'btnAddInvoice
        '
        Me.btnAddInvoice.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnAddInvoice.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAddInvoice.Font = New System.Drawing.Font("Palatino Linotype", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddInvoice.ForeColor = System.Drawing.Color.Black
        Me.btnAddInvoice.Location = New System.Drawing.Point(455, 40)
        Me.btnAddInvoice.Name = "btnAddInvoice"
        Me.btnAddInvoice.Size = New System.Drawing.Size(44, 30)
        Me.btnAddInvoice.TabIndex = 0
        Me.btnAddInvoice.Text = "Add"
        Me.btnAddInvoice.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAddInvoice.UseVisualStyleBackColor = False
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Perpetua Titling MT", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(3, 17)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(62, 13)
        Me.Label17.TabIndex = 1
        Me.Label17.Text = "MONTH :"
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOk.Font = New System.Drawing.Font("Palatino Linotype", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOk.ForeColor = System.Drawing.Color.White
        Me.btnOk.Location = New System.Drawing.Point(455, 10)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(44, 30)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "Ok"
        Me.btnOk.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'lblInvoiceNo
        '
        Me.lblInvoiceNo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvoiceNo.Font = New System.Drawing.Font("Perpetua Titling MT", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInvoiceNo.Location = New System.Drawing.Point(98, 43)
        Me.lblInvoiceNo.Name = "lblInvoiceNo"
        Me.lblInvoiceNo.Size = New System.Drawing.Size(219, 23)
        Me.lblInvoiceNo.TabIndex = 1
        Me.lblInvoiceNo.Text = "INVOICE NO. :"
        Me.lblInvoiceNo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnFindNext
        '
        Me.btnFindNext.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnFindNext.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnFindNext.Font = New System.Drawing.Font("Palatino Linotype", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFindNext.ForeColor = System.Drawing.Color.White
        Me.btnFindNext.Location = New System.Drawing.Point(954, 30)
        Me.btnFindNext.Name = "btnFindNext"
        Me.btnFindNext.Size = New System.Drawing.Size(57, 42)
        Me.btnFindNext.TabIndex = 0
        Me.btnFindNext.Text = "Find &Next"
        Me.btnFindNext.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnFindNext.UseVisualStyleBackColor = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.ChkAddExpiry)
        Me.GroupBox4.Controls.Add(Me.ChkEsAdd)
        Me.GroupBox4.Controls.Add(Me.chkShowExpAmend)
        Me.GroupBox4.Controls.Add(Me.chkShowCDNAmend)
        Me.GroupBox4.Controls.Add(Me.ChkShowSaleAmend)
        Me.GroupBox4.Controls.Add(Me.cmdShowAllExp)
        Me.GroupBox4.Controls.Add(Me.cmdShowAllCDN)
        Me.GroupBox4.Controls.Add(Me.ChkShowAllSale)
        Me.GroupBox4.Controls.Add(Me.rdExportAmend)
        Me.GroupBox4.Controls.Add(Me.rdB2B)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.rdExportStatus)
        Me.GroupBox4.Controls.Add(Me.rdCdnStatus)
        Me.GroupBox4.Controls.Add(Me.rdExportView)
        Me.GroupBox4.Controls.Add(Me.rdSaleStatus)
        Me.GroupBox4.Controls.Add(Me.rdCdnView)
        Me.GroupBox4.Controls.Add(Me.rdB2C)
        Me.GroupBox4.Location = New System.Drawing.Point(502, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(453, 74)
        Me.GroupBox4.TabIndex = 29
        Me.GroupBox4.TabStop = False
        '
        'ChkAddExpiry
        '
        Me.ChkAddExpiry.AutoSize = True
        Me.ChkAddExpiry.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkAddExpiry.Location = New System.Drawing.Point(162, 53)
        Me.ChkAddExpiry.Name = "ChkAddExpiry"
        Me.ChkAddExpiry.Size = New System.Drawing.Size(143, 18)
        Me.ChkAddExpiry.TabIndex = 41
        Me.ChkAddExpiry.Text = "Add Customer Expiry"
        Me.ChkAddExpiry.UseVisualStyleBackColor = True
        '
        'ChkEsAdd
        '
        Me.ChkEsAdd.AutoSize = True
        Me.ChkEsAdd.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkEsAdd.Location = New System.Drawing.Point(4, 54)
        Me.ChkEsAdd.Name = "ChkEsAdd"
        Me.ChkEsAdd.Size = New System.Drawing.Size(133, 18)
        Me.ChkEsAdd.TabIndex = 40
        Me.ChkEsAdd.Text = "Add Supplier Expiry"
        Me.ChkEsAdd.UseVisualStyleBackColor = True
        '
        'chkShowExpAmend
        '
        Me.chkShowExpAmend.AutoSize = True
        Me.chkShowExpAmend.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowExpAmend.Location = New System.Drawing.Point(399, 45)
        Me.chkShowExpAmend.Name = "chkShowExpAmend"
        Me.chkShowExpAmend.Size = New System.Drawing.Size(37, 20)
        Me.chkShowExpAmend.TabIndex = 39
        Me.chkShowExpAmend.Text = "A"
        Me.chkShowExpAmend.UseVisualStyleBackColor = True
        '
        'chkShowCDNAmend
        '
        Me.chkShowCDNAmend.AutoSize = True
        Me.chkShowCDNAmend.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowCDNAmend.Location = New System.Drawing.Point(246, 35)
        Me.chkShowCDNAmend.Name = "chkShowCDNAmend"
        Me.chkShowCDNAmend.Size = New System.Drawing.Size(37, 20)
        Me.chkShowCDNAmend.TabIndex = 38
        Me.chkShowCDNAmend.Text = "A"
        Me.chkShowCDNAmend.UseVisualStyleBackColor = True
        '
        'ChkShowSaleAmend
        '
        Me.ChkShowSaleAmend.AutoSize = True
        Me.ChkShowSaleAmend.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkShowSaleAmend.Location = New System.Drawing.Point(91, 37)
        Me.ChkShowSaleAmend.Name = "ChkShowSaleAmend"
        Me.ChkShowSaleAmend.Size = New System.Drawing.Size(37, 20)
        Me.ChkShowSaleAmend.TabIndex = 37
        Me.ChkShowSaleAmend.Text = "A"
        Me.ChkShowSaleAmend.UseVisualStyleBackColor = True
        '
        'cmdShowAllExp
        '
        Me.cmdShowAllExp.AutoSize = True
        Me.cmdShowAllExp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.cmdShowAllExp.Location = New System.Drawing.Point(312, 45)
        Me.cmdShowAllExp.Name = "cmdShowAllExp"
        Me.cmdShowAllExp.Size = New System.Drawing.Size(81, 19)
        Me.cmdShowAllExp.TabIndex = 35
        Me.cmdShowAllExp.Text = "Show All"
        Me.cmdShowAllExp.UseVisualStyleBackColor = True
        '
        'cmdShowAllCDN
        '
        Me.cmdShowAllCDN.AutoSize = True
        Me.cmdShowAllCDN.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.cmdShowAllCDN.Location = New System.Drawing.Point(167, 35)
        Me.cmdShowAllCDN.Name = "cmdShowAllCDN"
        Me.cmdShowAllCDN.Size = New System.Drawing.Size(81, 19)
        Me.cmdShowAllCDN.TabIndex = 35
        Me.cmdShowAllCDN.Text = "Show All"
        Me.cmdShowAllCDN.UseVisualStyleBackColor = True
        '
        'ChkShowAllSale
        '
        Me.ChkShowAllSale.AutoSize = True
        Me.ChkShowAllSale.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.ChkShowAllSale.Location = New System.Drawing.Point(4, 37)
        Me.ChkShowAllSale.Name = "ChkShowAllSale"
        Me.ChkShowAllSale.Size = New System.Drawing.Size(81, 19)
        Me.ChkShowAllSale.TabIndex = 35
        Me.ChkShowAllSale.Text = "Show All"
        Me.ChkShowAllSale.UseVisualStyleBackColor = True
        '
        'rdExportAmend
        '
        Me.rdExportAmend.AutoSize = True
        Me.rdExportAmend.BackColor = System.Drawing.Color.Transparent
        Me.rdExportAmend.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdExportAmend.Location = New System.Drawing.Point(555, 22)
        Me.rdExportAmend.Name = "rdExportAmend"
        Me.rdExportAmend.Size = New System.Drawing.Size(33, 19)
        Me.rdExportAmend.TabIndex = 33
        Me.rdExportAmend.TabStop = True
        Me.rdExportAmend.Text = "A"
        Me.rdExportAmend.UseVisualStyleBackColor = False
        Me.rdExportAmend.Visible = False
        '
        'rdB2B
        '
        Me.rdB2B.AutoSize = True
        Me.rdB2B.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdB2B.Location = New System.Drawing.Point(4, 18)
        Me.rdB2B.Name = "rdB2B"
        Me.rdB2B.Size = New System.Drawing.Size(48, 17)
        Me.rdB2B.TabIndex = 32
        Me.rdB2B.TabStop = True
        Me.rdB2B.Text = "B2B"
        Me.rdB2B.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(330, 3)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(95, 13)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "SALE_EXPORT"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(177, 3)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(71, 13)
        Me.Label6.TabIndex = 31
        Me.Label6.Text = "SALE_CDN"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(4, 3)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(95, 13)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "SALE_INVOICE"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(305, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(1, 63)
        Me.Label4.TabIndex = 30
        Me.Label4.Text = "Label3"
        '
        'rdExportStatus
        '
        Me.rdExportStatus.AutoSize = True
        Me.rdExportStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdExportStatus.Location = New System.Drawing.Point(383, 21)
        Me.rdExportStatus.Name = "rdExportStatus"
        Me.rdExportStatus.Size = New System.Drawing.Size(65, 19)
        Me.rdExportStatus.TabIndex = 0
        Me.rdExportStatus.TabStop = True
        Me.rdExportStatus.Text = "Status"
        Me.rdExportStatus.UseVisualStyleBackColor = True
        '
        'rdCdnStatus
        '
        Me.rdCdnStatus.AutoSize = True
        Me.rdCdnStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdCdnStatus.Location = New System.Drawing.Point(243, 17)
        Me.rdCdnStatus.Name = "rdCdnStatus"
        Me.rdCdnStatus.Size = New System.Drawing.Size(65, 19)
        Me.rdCdnStatus.TabIndex = 0
        Me.rdCdnStatus.TabStop = True
        Me.rdCdnStatus.Text = "Status"
        Me.rdCdnStatus.UseVisualStyleBackColor = True
        '
        'rdExportView
        '
        Me.rdExportView.AutoSize = True
        Me.rdExportView.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdExportView.Location = New System.Drawing.Point(311, 21)
        Me.rdExportView.Name = "rdExportView"
        Me.rdExportView.Size = New System.Drawing.Size(71, 19)
        Me.rdExportView.TabIndex = 0
        Me.rdExportView.TabStop = True
        Me.rdExportView.Text = "Upload"
        Me.rdExportView.UseVisualStyleBackColor = True
        '
        'rdSaleStatus
        '
        Me.rdSaleStatus.AutoSize = True
        Me.rdSaleStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdSaleStatus.Location = New System.Drawing.Point(100, 17)
        Me.rdSaleStatus.Name = "rdSaleStatus"
        Me.rdSaleStatus.Size = New System.Drawing.Size(65, 19)
        Me.rdSaleStatus.TabIndex = 0
        Me.rdSaleStatus.Text = "Status"
        Me.rdSaleStatus.UseVisualStyleBackColor = True
        '
        'rdCdnView
        '
        Me.rdCdnView.AutoSize = True
        Me.rdCdnView.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdCdnView.Location = New System.Drawing.Point(167, 17)
        Me.rdCdnView.Name = "rdCdnView"
        Me.rdCdnView.Size = New System.Drawing.Size(71, 19)
        Me.rdCdnView.TabIndex = 0
        Me.rdCdnView.TabStop = True
        Me.rdCdnView.Text = "Upload"
        Me.rdCdnView.UseVisualStyleBackColor = True
        '
        'rdB2C
        '
        Me.rdB2C.AutoSize = True
        Me.rdB2C.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdB2C.Location = New System.Drawing.Point(51, 17)
        Me.rdB2C.Name = "rdB2C"
        Me.rdB2C.Size = New System.Drawing.Size(51, 19)
        Me.rdB2C.TabIndex = 0
        Me.rdB2C.Text = "B2C"
        Me.rdB2C.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Perpetua Titling MT", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(171, 18)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(49, 13)
        Me.Label16.TabIndex = 1
        Me.Label16.Text = "FROM :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Perpetua Titling MT", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(324, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "To :"
        '
        'dtpTo
        '
        Me.dtpTo.CustomFormat = "dd-MMM-yy"
        Me.dtpTo.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpTo.Location = New System.Drawing.Point(356, 14)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(100, 23)
        Me.dtpTo.TabIndex = 2
        Me.dtpTo.Value = New Date(2017, 8, 17, 0, 0, 0, 0)
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Perpetua Titling MT", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(25, 46)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(40, 13)
        Me.Label18.TabIndex = 1
        Me.Label18.Text = "HSN :"
        '
        'GBInvoiceDetails
        '
        Me.GBInvoiceDetails.BackColor = System.Drawing.Color.RosyBrown
        Me.GBInvoiceDetails.Controls.Add(Me.Label1)
        Me.GBInvoiceDetails.Controls.Add(Me.gbFind)
        Me.GBInvoiceDetails.Controls.Add(Me.gbGetSaleInvoice)
        Me.GBInvoiceDetails.Controls.Add(Me.btnCreateExcel)
        Me.GBInvoiceDetails.Controls.Add(Me.GridInvoice)
        Me.GBInvoiceDetails.Controls.Add(Me.btnFormat3)
        Me.GBInvoiceDetails.Controls.Add(Me.btnFormat2)
        Me.GBInvoiceDetails.Controls.Add(Me.btnUpload)
        Me.GBInvoiceDetails.Controls.Add(Me.GridInvoiceDet)
        Me.GBInvoiceDetails.Controls.Add(Me.lblTotTaxAmt)
        Me.GBInvoiceDetails.Controls.Add(Me.Label12)
        Me.GBInvoiceDetails.Controls.Add(Me.lblTotTaxable)
        Me.GBInvoiceDetails.Controls.Add(Me.Label9)
        Me.GBInvoiceDetails.Controls.Add(Me.lblTotInvAmt)
        Me.GBInvoiceDetails.Controls.Add(Me.Label11)
        Me.GBInvoiceDetails.Controls.Add(Me.lblTotalRec)
        Me.GBInvoiceDetails.Controls.Add(Me.Label8)
        Me.GBInvoiceDetails.Controls.Add(Me.lblTaxableAmt)
        Me.GBInvoiceDetails.Controls.Add(Me.lblIgstAmt)
        Me.GBInvoiceDetails.Controls.Add(Me.lblCgstAmt)
        Me.GBInvoiceDetails.Controls.Add(Me.lblSgstAmt)
        Me.GBInvoiceDetails.Controls.Add(Me.lblCessAmt)
        Me.GBInvoiceDetails.Controls.Add(Me.Label10)
        Me.GBInvoiceDetails.Controls.Add(Me.Label13)
        Me.GBInvoiceDetails.Controls.Add(Me.Label14)
        Me.GBInvoiceDetails.Controls.Add(Me.lblTotIgstAmt)
        Me.GBInvoiceDetails.Controls.Add(Me.Label20)
        Me.GBInvoiceDetails.Controls.Add(Me.lblSgstTot)
        Me.GBInvoiceDetails.Controls.Add(Me.Label22)
        Me.GBInvoiceDetails.Controls.Add(Me.lblCgstTot)
        Me.GBInvoiceDetails.Controls.Add(Me.Label24)
        Me.GBInvoiceDetails.Controls.Add(Me.lblInvTot)
        Me.GBInvoiceDetails.Controls.Add(Me.Label26)
        Me.GBInvoiceDetails.Controls.Add(Me.lbligsttot)
        Me.GBInvoiceDetails.Controls.Add(Me.Label30)
        Me.GBInvoiceDetails.Controls.Add(Me.Label19)
        Me.GBInvoiceDetails.Controls.Add(Me.Label21)
        Me.GBInvoiceDetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GBInvoiceDetails.ForeColor = System.Drawing.Color.Black
        Me.GBInvoiceDetails.Location = New System.Drawing.Point(6, 101)
        Me.GBInvoiceDetails.Name = "GBInvoiceDetails"
        Me.GBInvoiceDetails.Size = New System.Drawing.Size(1013, 526)
        Me.GBInvoiceDetails.TabIndex = 3
        Me.GBInvoiceDetails.TabStop = False
        Me.GBInvoiceDetails.Text = "SALE INVOICE"
        '
        'gbFind
        '
        Me.gbFind.Controls.Add(Me.txtFind)
        Me.gbFind.Controls.Add(Me.Label15)
        Me.gbFind.Controls.Add(Me.btnCancel)
        Me.gbFind.Controls.Add(Me.btnFindOk)
        Me.gbFind.Location = New System.Drawing.Point(164, 210)
        Me.gbFind.Name = "gbFind"
        Me.gbFind.Size = New System.Drawing.Size(683, 74)
        Me.gbFind.TabIndex = 32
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
        'gbGetSaleInvoice
        '
        Me.gbGetSaleInvoice.BackColor = System.Drawing.Color.BurlyWood
        Me.gbGetSaleInvoice.Controls.Add(Me.gbSaleInvoiceHeader)
        Me.gbGetSaleInvoice.Controls.Add(Me.chkTagAll)
        Me.gbGetSaleInvoice.Controls.Add(Me.btnExcel)
        Me.gbGetSaleInvoice.Controls.Add(Me.btnInvoiceUpload)
        Me.gbGetSaleInvoice.Controls.Add(Me.grid_InvalidSaleInvSummary)
        Me.gbGetSaleInvoice.Controls.Add(Me.btnExitgbSaleInvoice)
        Me.gbGetSaleInvoice.Controls.Add(Me.grid_SaleInvoice)
        Me.gbGetSaleInvoice.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbGetSaleInvoice.Location = New System.Drawing.Point(6, 16)
        Me.gbGetSaleInvoice.Name = "gbGetSaleInvoice"
        Me.gbGetSaleInvoice.Size = New System.Drawing.Size(185, 42)
        Me.gbGetSaleInvoice.TabIndex = 28
        Me.gbGetSaleInvoice.TabStop = False
        Me.gbGetSaleInvoice.Visible = False
        '
        'gbSaleInvoiceHeader
        '
        Me.gbSaleInvoiceHeader.BackColor = System.Drawing.Color.BurlyWood
        Me.gbSaleInvoiceHeader.Controls.Add(Me.RdInvalid)
        Me.gbSaleInvoiceHeader.Controls.Add(Me.RdValid)
        Me.gbSaleInvoiceHeader.Location = New System.Drawing.Point(12, 1)
        Me.gbSaleInvoiceHeader.Name = "gbSaleInvoiceHeader"
        Me.gbSaleInvoiceHeader.Size = New System.Drawing.Size(158, 38)
        Me.gbSaleInvoiceHeader.TabIndex = 33
        Me.gbSaleInvoiceHeader.TabStop = False
        '
        'RdInvalid
        '
        Me.RdInvalid.AutoSize = True
        Me.RdInvalid.Checked = True
        Me.RdInvalid.Font = New System.Drawing.Font("Palatino Linotype", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RdInvalid.Location = New System.Drawing.Point(6, 10)
        Me.RdInvalid.Name = "RdInvalid"
        Me.RdInvalid.Size = New System.Drawing.Size(81, 26)
        Me.RdInvalid.TabIndex = 0
        Me.RdInvalid.TabStop = True
        Me.RdInvalid.Text = "Invalid"
        Me.RdInvalid.UseVisualStyleBackColor = True
        '
        'RdValid
        '
        Me.RdValid.AutoSize = True
        Me.RdValid.Font = New System.Drawing.Font("Palatino Linotype", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RdValid.Location = New System.Drawing.Point(87, 11)
        Me.RdValid.Name = "RdValid"
        Me.RdValid.Size = New System.Drawing.Size(67, 26)
        Me.RdValid.TabIndex = 0
        Me.RdValid.Text = "Valid"
        Me.RdValid.UseVisualStyleBackColor = True
        '
        'chkTagAll
        '
        Me.chkTagAll.AutoSize = True
        Me.chkTagAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTagAll.Location = New System.Drawing.Point(914, 19)
        Me.chkTagAll.Name = "chkTagAll"
        Me.chkTagAll.Size = New System.Drawing.Size(77, 20)
        Me.chkTagAll.TabIndex = 8
        Me.chkTagAll.Text = "Tag All"
        Me.chkTagAll.UseVisualStyleBackColor = True
        '
        'btnExcel
        '
        Me.btnExcel.BackColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(33, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.btnExcel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExcel.Font = New System.Drawing.Font("Palatino Linotype", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExcel.ForeColor = System.Drawing.Color.White
        Me.btnExcel.Location = New System.Drawing.Point(138, 481)
        Me.btnExcel.Name = "btnExcel"
        Me.btnExcel.Size = New System.Drawing.Size(74, 30)
        Me.btnExcel.TabIndex = 2
        Me.btnExcel.Text = "Excel"
        Me.btnExcel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnExcel.UseVisualStyleBackColor = False
        '
        'btnInvoiceUpload
        '
        Me.btnInvoiceUpload.BackColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(33, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.btnInvoiceUpload.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnInvoiceUpload.Font = New System.Drawing.Font("Palatino Linotype", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInvoiceUpload.ForeColor = System.Drawing.Color.White
        Me.btnInvoiceUpload.Location = New System.Drawing.Point(65, 481)
        Me.btnInvoiceUpload.Name = "btnInvoiceUpload"
        Me.btnInvoiceUpload.Size = New System.Drawing.Size(74, 30)
        Me.btnInvoiceUpload.TabIndex = 2
        Me.btnInvoiceUpload.Text = "Upload"
        Me.btnInvoiceUpload.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnInvoiceUpload.UseVisualStyleBackColor = False
        '
        'grid_InvalidSaleInvSummary
        '
        Me.grid_InvalidSaleInvSummary.AllowUserToAddRows = False
        Me.grid_InvalidSaleInvSummary.AllowUserToDeleteRows = False
        Me.grid_InvalidSaleInvSummary.AllowUserToResizeColumns = False
        Me.grid_InvalidSaleInvSummary.AllowUserToResizeRows = False
        Me.grid_InvalidSaleInvSummary.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(33, Byte), Integer), CType(CType(1, Byte), Integer))
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grid_InvalidSaleInvSummary.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.grid_InvalidSaleInvSummary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.AntiqueWhite
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grid_InvalidSaleInvSummary.DefaultCellStyle = DataGridViewCellStyle4
        Me.grid_InvalidSaleInvSummary.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.grid_InvalidSaleInvSummary.EnableHeadersVisualStyles = False
        Me.grid_InvalidSaleInvSummary.Location = New System.Drawing.Point(11, 359)
        Me.grid_InvalidSaleInvSummary.Name = "grid_InvalidSaleInvSummary"
        Me.grid_InvalidSaleInvSummary.RowHeadersVisible = False
        Me.grid_InvalidSaleInvSummary.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.grid_InvalidSaleInvSummary.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grid_InvalidSaleInvSummary.Size = New System.Drawing.Size(985, 121)
        Me.grid_InvalidSaleInvSummary.TabIndex = 7
        '
        'btnExitgbSaleInvoice
        '
        Me.btnExitgbSaleInvoice.BackColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(33, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.btnExitgbSaleInvoice.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExitgbSaleInvoice.Font = New System.Drawing.Font("Palatino Linotype", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExitgbSaleInvoice.ForeColor = System.Drawing.Color.White
        Me.btnExitgbSaleInvoice.Location = New System.Drawing.Point(10, 481)
        Me.btnExitgbSaleInvoice.Name = "btnExitgbSaleInvoice"
        Me.btnExitgbSaleInvoice.Size = New System.Drawing.Size(56, 30)
        Me.btnExitgbSaleInvoice.TabIndex = 2
        Me.btnExitgbSaleInvoice.Text = "Exit"
        Me.btnExitgbSaleInvoice.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnExitgbSaleInvoice.UseVisualStyleBackColor = False
        '
        'grid_SaleInvoice
        '
        Me.grid_SaleInvoice.AllowUserToAddRows = False
        Me.grid_SaleInvoice.AllowUserToDeleteRows = False
        Me.grid_SaleInvoice.AllowUserToResizeColumns = False
        Me.grid_SaleInvoice.AllowUserToResizeRows = False
        Me.grid_SaleInvoice.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(33, Byte), Integer), CType(CType(1, Byte), Integer))
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grid_SaleInvoice.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.grid_SaleInvoice.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.Color.AntiqueWhite
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grid_SaleInvoice.DefaultCellStyle = DataGridViewCellStyle6
        Me.grid_SaleInvoice.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.grid_SaleInvoice.EnableHeadersVisualStyles = False
        Me.grid_SaleInvoice.Location = New System.Drawing.Point(10, 46)
        Me.grid_SaleInvoice.Name = "grid_SaleInvoice"
        Me.grid_SaleInvoice.RowHeadersVisible = False
        Me.grid_SaleInvoice.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.grid_SaleInvoice.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grid_SaleInvoice.Size = New System.Drawing.Size(986, 311)
        Me.grid_SaleInvoice.TabIndex = 4
        '
        'btnCreateExcel
        '
        Me.btnCreateExcel.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCreateExcel.Font = New System.Drawing.Font("Palatino Linotype", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCreateExcel.ForeColor = System.Drawing.Color.White
        Me.btnCreateExcel.Location = New System.Drawing.Point(85, 492)
        Me.btnCreateExcel.Name = "btnCreateExcel"
        Me.btnCreateExcel.Size = New System.Drawing.Size(41, 32)
        Me.btnCreateExcel.TabIndex = 2
        Me.btnCreateExcel.Text = "F-1"
        Me.btnCreateExcel.UseVisualStyleBackColor = False
        '
        'GridInvoice
        '
        Me.GridInvoice.AllowUserToAddRows = False
        Me.GridInvoice.AllowUserToDeleteRows = False
        Me.GridInvoice.AllowUserToResizeColumns = False
        Me.GridInvoice.AllowUserToResizeRows = False
        Me.GridInvoice.BackgroundColor = System.Drawing.Color.MistyRose
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GridInvoice.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.GridInvoice.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.Color.MistyRose
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GridInvoice.DefaultCellStyle = DataGridViewCellStyle8
        Me.GridInvoice.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.GridInvoice.EnableHeadersVisualStyles = False
        Me.GridInvoice.Location = New System.Drawing.Point(6, 15)
        Me.GridInvoice.Name = "GridInvoice"
        Me.GridInvoice.RowHeadersVisible = False
        Me.GridInvoice.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.GridInvoice.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.GridInvoice.Size = New System.Drawing.Size(999, 314)
        Me.GridInvoice.TabIndex = 0
        '
        'btnFormat3
        '
        Me.btnFormat3.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnFormat3.Font = New System.Drawing.Font("Palatino Linotype", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFormat3.ForeColor = System.Drawing.Color.White
        Me.btnFormat3.Location = New System.Drawing.Point(163, 492)
        Me.btnFormat3.Name = "btnFormat3"
        Me.btnFormat3.Size = New System.Drawing.Size(41, 32)
        Me.btnFormat3.TabIndex = 0
        Me.btnFormat3.Text = "F-3"
        Me.btnFormat3.UseVisualStyleBackColor = False
        '
        'btnFormat2
        '
        Me.btnFormat2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnFormat2.Font = New System.Drawing.Font("Palatino Linotype", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFormat2.ForeColor = System.Drawing.Color.White
        Me.btnFormat2.Location = New System.Drawing.Point(124, 492)
        Me.btnFormat2.Name = "btnFormat2"
        Me.btnFormat2.Size = New System.Drawing.Size(41, 32)
        Me.btnFormat2.TabIndex = 0
        Me.btnFormat2.Text = "F-2"
        Me.btnFormat2.UseVisualStyleBackColor = False
        '
        'btnUpload
        '
        Me.btnUpload.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnUpload.Font = New System.Drawing.Font("Palatino Linotype", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUpload.ForeColor = System.Drawing.Color.White
        Me.btnUpload.Location = New System.Drawing.Point(4, 492)
        Me.btnUpload.Name = "btnUpload"
        Me.btnUpload.Size = New System.Drawing.Size(84, 32)
        Me.btnUpload.TabIndex = 0
        Me.btnUpload.Text = "UPLOAD"
        Me.btnUpload.UseVisualStyleBackColor = False
        '
        'lblTotTaxAmt
        '
        Me.lblTotTaxAmt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotTaxAmt.ForeColor = System.Drawing.Color.Blue
        Me.lblTotTaxAmt.Location = New System.Drawing.Point(725, 354)
        Me.lblTotTaxAmt.Name = "lblTotTaxAmt"
        Me.lblTotTaxAmt.Size = New System.Drawing.Size(103, 17)
        Me.lblTotTaxAmt.TabIndex = 29
        Me.lblTotTaxAmt.Text = "0.00"
        Me.lblTotTaxAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Blue
        Me.Label12.Location = New System.Drawing.Point(663, 354)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(61, 16)
        Me.Label12.TabIndex = 29
        Me.Label12.Text = "SGST  :"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTotTaxable
        '
        Me.lblTotTaxable.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotTaxable.ForeColor = System.Drawing.Color.Blue
        Me.lblTotTaxable.Location = New System.Drawing.Point(539, 355)
        Me.lblTotTaxable.Name = "lblTotTaxable"
        Me.lblTotTaxable.Size = New System.Drawing.Size(108, 17)
        Me.lblTotTaxable.TabIndex = 29
        Me.lblTotTaxable.Text = "0.00"
        Me.lblTotTaxable.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Blue
        Me.Label9.Location = New System.Drawing.Point(477, 355)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(57, 16)
        Me.Label9.TabIndex = 29
        Me.Label9.Text = "CGST :"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTotInvAmt
        '
        Me.lblTotInvAmt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotInvAmt.ForeColor = System.Drawing.Color.Blue
        Me.lblTotInvAmt.Location = New System.Drawing.Point(350, 355)
        Me.lblTotInvAmt.Name = "lblTotInvAmt"
        Me.lblTotInvAmt.Size = New System.Drawing.Size(115, 17)
        Me.lblTotInvAmt.TabIndex = 29
        Me.lblTotInvAmt.Text = "0.00"
        Me.lblTotInvAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Blue
        Me.Label11.Location = New System.Drawing.Point(271, 356)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(74, 16)
        Me.Label11.TabIndex = 29
        Me.Label11.Text = "Inv. Amt. :"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTotalRec
        '
        Me.lblTotalRec.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalRec.ForeColor = System.Drawing.Color.Blue
        Me.lblTotalRec.Location = New System.Drawing.Point(176, 355)
        Me.lblTotalRec.Name = "lblTotalRec"
        Me.lblTotalRec.Size = New System.Drawing.Size(90, 17)
        Me.lblTotalRec.TabIndex = 29
        Me.lblTotalRec.Text = "Total"
        Me.lblTotalRec.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Blue
        Me.Label8.Location = New System.Drawing.Point(7, 356)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(169, 13)
        Me.Label8.TabIndex = 29
        Me.Label8.Text = "Total No. of Records (B2B) :"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTaxableAmt
        '
        Me.lblTaxableAmt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTaxableAmt.ForeColor = System.Drawing.Color.Blue
        Me.lblTaxableAmt.Location = New System.Drawing.Point(231, 496)
        Me.lblTaxableAmt.Name = "lblTaxableAmt"
        Me.lblTaxableAmt.Size = New System.Drawing.Size(52, 17)
        Me.lblTaxableAmt.TabIndex = 29
        Me.lblTaxableAmt.Text = "Taxable"
        Me.lblTaxableAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblIgstAmt
        '
        Me.lblIgstAmt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIgstAmt.ForeColor = System.Drawing.Color.Blue
        Me.lblIgstAmt.Location = New System.Drawing.Point(389, 496)
        Me.lblIgstAmt.Name = "lblIgstAmt"
        Me.lblIgstAmt.Size = New System.Drawing.Size(36, 17)
        Me.lblIgstAmt.TabIndex = 29
        Me.lblIgstAmt.Text = "IGST"
        Me.lblIgstAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCgstAmt
        '
        Me.lblCgstAmt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCgstAmt.ForeColor = System.Drawing.Color.Blue
        Me.lblCgstAmt.Location = New System.Drawing.Point(553, 496)
        Me.lblCgstAmt.Name = "lblCgstAmt"
        Me.lblCgstAmt.Size = New System.Drawing.Size(40, 17)
        Me.lblCgstAmt.TabIndex = 29
        Me.lblCgstAmt.Text = "CGST"
        Me.lblCgstAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSgstAmt
        '
        Me.lblSgstAmt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSgstAmt.ForeColor = System.Drawing.Color.Blue
        Me.lblSgstAmt.Location = New System.Drawing.Point(720, 496)
        Me.lblSgstAmt.Name = "lblSgstAmt"
        Me.lblSgstAmt.Size = New System.Drawing.Size(40, 17)
        Me.lblSgstAmt.TabIndex = 29
        Me.lblSgstAmt.Text = "SGST"
        Me.lblSgstAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCessAmt
        '
        Me.lblCessAmt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCessAmt.ForeColor = System.Drawing.Color.Blue
        Me.lblCessAmt.Location = New System.Drawing.Point(930, 496)
        Me.lblCessAmt.Name = "lblCessAmt"
        Me.lblCessAmt.Size = New System.Drawing.Size(39, 17)
        Me.lblCessAmt.TabIndex = 29
        Me.lblCessAmt.Text = "CESS"
        Me.lblCessAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Black
        Me.Label10.Location = New System.Drawing.Point(269, 330)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(1, 44)
        Me.Label10.TabIndex = 30
        Me.Label10.Text = "Label10"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Black
        Me.Label13.Location = New System.Drawing.Point(473, 329)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(1, 46)
        Me.Label13.TabIndex = 30
        Me.Label13.Text = "Label10"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Black
        Me.Label14.Location = New System.Drawing.Point(656, 329)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(1, 44)
        Me.Label14.TabIndex = 31
        Me.Label14.Text = "Label10"
        '
        'lblTotIgstAmt
        '
        Me.lblTotIgstAmt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotIgstAmt.ForeColor = System.Drawing.Color.Blue
        Me.lblTotIgstAmt.Location = New System.Drawing.Point(891, 357)
        Me.lblTotIgstAmt.Name = "lblTotIgstAmt"
        Me.lblTotIgstAmt.Size = New System.Drawing.Size(115, 17)
        Me.lblTotIgstAmt.TabIndex = 48
        Me.lblTotIgstAmt.Text = "0.00"
        Me.lblTotIgstAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.Blue
        Me.Label20.Location = New System.Drawing.Point(840, 357)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(51, 16)
        Me.Label20.TabIndex = 49
        Me.Label20.Text = "IGST :"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSgstTot
        '
        Me.lblSgstTot.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSgstTot.ForeColor = System.Drawing.Color.Blue
        Me.lblSgstTot.Location = New System.Drawing.Point(719, 332)
        Me.lblSgstTot.Name = "lblSgstTot"
        Me.lblSgstTot.Size = New System.Drawing.Size(110, 17)
        Me.lblSgstTot.TabIndex = 51
        Me.lblSgstTot.Text = "0.00"
        Me.lblSgstTot.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.Color.Blue
        Me.Label22.Location = New System.Drawing.Point(661, 332)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(57, 16)
        Me.Label22.TabIndex = 52
        Me.Label22.Text = "SGST :"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCgstTot
        '
        Me.lblCgstTot.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCgstTot.ForeColor = System.Drawing.Color.Blue
        Me.lblCgstTot.Location = New System.Drawing.Point(539, 332)
        Me.lblCgstTot.Name = "lblCgstTot"
        Me.lblCgstTot.Size = New System.Drawing.Size(108, 17)
        Me.lblCgstTot.TabIndex = 53
        Me.lblCgstTot.Text = "0.00"
        Me.lblCgstTot.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.Color.Blue
        Me.Label24.Location = New System.Drawing.Point(477, 333)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(57, 16)
        Me.Label24.TabIndex = 54
        Me.Label24.Text = "CGST :"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblInvTot
        '
        Me.lblInvTot.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInvTot.ForeColor = System.Drawing.Color.Blue
        Me.lblInvTot.Location = New System.Drawing.Point(344, 333)
        Me.lblInvTot.Name = "lblInvTot"
        Me.lblInvTot.Size = New System.Drawing.Size(122, 17)
        Me.lblInvTot.TabIndex = 55
        Me.lblInvTot.Text = "0.00"
        Me.lblInvTot.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.Color.Blue
        Me.Label26.Location = New System.Drawing.Point(271, 333)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(74, 16)
        Me.Label26.TabIndex = 56
        Me.Label26.Text = "Inv. Amt. :"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbligsttot
        '
        Me.lbligsttot.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbligsttot.ForeColor = System.Drawing.Color.Blue
        Me.lbligsttot.Location = New System.Drawing.Point(890, 333)
        Me.lbligsttot.Name = "lbligsttot"
        Me.lbligsttot.Size = New System.Drawing.Size(115, 17)
        Me.lbligsttot.TabIndex = 57
        Me.lbligsttot.Text = "0.00"
        Me.lbligsttot.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.ForeColor = System.Drawing.Color.Blue
        Me.Label30.Location = New System.Drawing.Point(840, 332)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(51, 16)
        Me.Label30.TabIndex = 58
        Me.Label30.Text = "IGST :"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Blue
        Me.Label19.Location = New System.Drawing.Point(148, 335)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(116, 13)
        Me.Label19.TabIndex = 59
        Me.Label19.Text = "As per ASP Portal :"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.Black
        Me.Label21.Location = New System.Drawing.Point(834, 333)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(1, 42)
        Me.Label21.TabIndex = 50
        Me.Label21.Text = "Label10"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BackColor = System.Drawing.Color.Snow
        Me.ProgressBar1.ForeColor = System.Drawing.Color.Teal
        Me.ProgressBar1.Location = New System.Drawing.Point(7, 629)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(1011, 20)
        Me.ProgressBar1.Step = 15
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 26
        Me.ProgressBar1.Visible = False
        '
        'frmGSTR
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AntiqueWhite
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(1024, 660)
        Me.ControlBox = False
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.GBInvoiceDetails)
        Me.Controls.Add(Me.gBMonthInput)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmGSTR"
        Me.Text = "GSTR-1"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.GridInvoiceDet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gBMonthInput.ResumeLayout(False)
        Me.gBMonthInput.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GBInvoiceDetails.ResumeLayout(False)
        Me.GBInvoiceDetails.PerformLayout()
        Me.gbFind.ResumeLayout(False)
        Me.gbFind.PerformLayout()
        Me.gbGetSaleInvoice.ResumeLayout(False)
        Me.gbGetSaleInvoice.PerformLayout()
        Me.gbSaleInvoiceHeader.ResumeLayout(False)
        Me.gbSaleInvoiceHeader.PerformLayout()
        CType(Me.grid_InvalidSaleInvSummary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grid_SaleInvoice, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridInvoice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
