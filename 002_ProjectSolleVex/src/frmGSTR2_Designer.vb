Partial Class frmGSTR2
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.gBMonthInput = New System.Windows.Forms.GroupBox()
        Me.rdvdt = New System.Windows.Forms.RadioButton()
        Me.rdpbilldt = New System.Windows.Forms.RadioButton()
        Me.txtAddInvoice = New System.Windows.Forms.TextBox()
        Me.cmbHSN = New System.Windows.Forms.ComboBox()
        Me.btnAddInvoice = New System.Windows.Forms.Button()
        Me.btnFindNext = New System.Windows.Forms.Button()
        Me.lblInvoiceNo = New System.Windows.Forms.Label()
        Me.cmbYear = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbMonth = New System.Windows.Forms.ComboBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.chkShowAllExp = New System.Windows.Forms.CheckBox()
        Me.rdB2BR = New System.Windows.Forms.RadioButton()
        Me.chkShowAllCDN = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ChkShowAllSale = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.rdIMPGStatus = New System.Windows.Forms.RadioButton()
        Me.rdCdnStatus = New System.Windows.Forms.RadioButton()
        Me.rdIMPGView = New System.Windows.Forms.RadioButton()
        Me.rdPurchaseStatus = New System.Windows.Forms.RadioButton()
        Me.rdCdnView = New System.Windows.Forms.RadioButton()
        Me.rdB2BUR = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.GBInvoiceDetails = New System.Windows.Forms.GroupBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.lblTotIgstTax = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.gbFind = New System.Windows.Forms.GroupBox()
        Me.txtFind = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnFindOk = New System.Windows.Forms.Button()
        Me.gbGetSaleInvoice = New System.Windows.Forms.GroupBox()
        Me.btnExcel = New System.Windows.Forms.Button()
        Me.rdStatusB2BR = New System.Windows.Forms.RadioButton()
        Me.chkTagAll = New System.Windows.Forms.CheckBox()
        Me.btnInvoiceUpload = New System.Windows.Forms.Button()
        Me.grid_InvalidSaleInvSummary = New System.Windows.Forms.DataGridView()
        Me.btnExitgbSaleInvoice = New System.Windows.Forms.Button()
        Me.grid_SaleInvoice = New System.Windows.Forms.DataGridView()
        Me.rdStatusB2BUR = New System.Windows.Forms.RadioButton()
        Me.GridInvoice = New System.Windows.Forms.DataGridView()
        Me.btnUpload = New System.Windows.Forms.Button()
        Me.GridInvoiceDet = New System.Windows.Forms.DataGridView()
        Me.lblTotTaxAmt = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblTotTaxable = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblTotInvAmt = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblTotalRec = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblIgstAmt = New System.Windows.Forms.Label()
        Me.lblCgstAmt = New System.Windows.Forms.Label()
        Me.lblSgstAmt = New System.Windows.Forms.Label()
        Me.lblCessAmt = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.btnCreateExcel = New System.Windows.Forms.Button()
        Me.btnFormat2 = New System.Windows.Forms.Button()
        Me.btnFormat3 = New System.Windows.Forms.Button()
        Me.lblTaxableAmt = New System.Windows.Forms.Label()
        Me.FraInvoice = New System.Windows.Forms.GroupBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.btnUpdateInv = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TxtInvoice = New System.Windows.Forms.TextBox()
        Me.gBMonthInput.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GBInvoiceDetails.SuspendLayout()
        Me.gbFind.SuspendLayout()
        Me.gbGetSaleInvoice.SuspendLayout()
        CType(Me.grid_InvalidSaleInvSummary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grid_SaleInvoice, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridInvoice, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridInvoiceDet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FraInvoice.SuspendLayout()
        Me.SuspendLayout()
        '
        'gBMonthInput
        '
        Me.gBMonthInput.BackColor = System.Drawing.Color.Tan
        Me.gBMonthInput.Controls.Add(Me.rdvdt)
        Me.gBMonthInput.Controls.Add(Me.rdpbilldt)
        Me.gBMonthInput.Controls.Add(Me.txtAddInvoice)
        Me.gBMonthInput.Controls.Add(Me.cmbHSN)
        Me.gBMonthInput.Controls.Add(Me.btnAddInvoice)
        Me.gBMonthInput.Controls.Add(Me.btnFindNext)
        Me.gBMonthInput.Controls.Add(Me.lblInvoiceNo)
        Me.gBMonthInput.Controls.Add(Me.cmbYear)
        Me.gBMonthInput.Controls.Add(Me.Label3)
        Me.gBMonthInput.Controls.Add(Me.cmbMonth)
        Me.gBMonthInput.Controls.Add(Me.btnOk)
        Me.gBMonthInput.Controls.Add(Me.Label17)
        Me.gBMonthInput.Controls.Add(Me.Label18)
        Me.gBMonthInput.Controls.Add(Me.btnExit)
        Me.gBMonthInput.Controls.Add(Me.GroupBox4)
        Me.gBMonthInput.Controls.Add(Me.Label2)
        Me.gBMonthInput.Controls.Add(Me.dtpTo)
        Me.gBMonthInput.Controls.Add(Me.Label1)
        Me.gBMonthInput.Controls.Add(Me.dtpFrom)
        Me.gBMonthInput.Location = New System.Drawing.Point(6, 33)
        Me.gBMonthInput.Name = "gBMonthInput"
        Me.gBMonthInput.Size = New System.Drawing.Size(1013, 74)
        Me.gBMonthInput.TabIndex = 0
        Me.gBMonthInput.TabStop = False
        '
        'rdvdt
        '
        Me.rdvdt.AutoSize = True
        Me.rdvdt.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdvdt.Location = New System.Drawing.Point(432, 17)
        Me.rdvdt.Name = "rdvdt"
        Me.rdvdt.Size = New System.Drawing.Size(41, 16)
        Me.rdvdt.TabIndex = 38
        Me.rdvdt.TabStop = True
        Me.rdvdt.Text = "Vdt"
        Me.rdvdt.UseVisualStyleBackColor = True
        '
        'rdpbilldt
        '
        Me.rdpbilldt.AutoSize = True
        Me.rdpbilldt.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdpbilldt.Location = New System.Drawing.Point(431, 42)
        Me.rdpbilldt.Name = "rdpbilldt"
        Me.rdpbilldt.Size = New System.Drawing.Size(57, 16)
        Me.rdpbilldt.TabIndex = 37
        Me.rdpbilldt.Text = "PbillDt"
        Me.rdpbilldt.UseVisualStyleBackColor = True
        '
        'txtAddInvoice
        '
        Me.txtAddInvoice.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtAddInvoice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAddInvoice.Location = New System.Drawing.Point(271, 40)
        Me.txtAddInvoice.MaxLength = 16
        Me.txtAddInvoice.Name = "txtAddInvoice"
        Me.txtAddInvoice.Size = New System.Drawing.Size(120, 20)
        Me.txtAddInvoice.TabIndex = 31
        Me.txtAddInvoice.TabStop = False
        '
        'cmbHSN
        '
        Me.cmbHSN.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbHSN.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbHSN.FormattingEnabled = True
        Me.cmbHSN.Items.AddRange(New Object() {"4", "2", "8"})
        Me.cmbHSN.Location = New System.Drawing.Point(55, 40)
        Me.cmbHSN.Name = "cmbHSN"
        Me.cmbHSN.Size = New System.Drawing.Size(32, 21)
        Me.cmbHSN.TabIndex = 34
        '
        'btnAddInvoice
        '
        Me.btnAddInvoice.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnAddInvoice.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAddInvoice.Font = New System.Drawing.Font("Palatino Linotype", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddInvoice.ForeColor = System.Drawing.Color.Black
        Me.btnAddInvoice.Location = New System.Drawing.Point(392, 38)
        Me.btnAddInvoice.Name = "btnAddInvoice"
        Me.btnAddInvoice.Size = New System.Drawing.Size(39, 25)
        Me.btnAddInvoice.TabIndex = 29
        Me.btnAddInvoice.Text = "Add"
        Me.btnAddInvoice.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAddInvoice.UseVisualStyleBackColor = False
        '
        'btnFindNext
        '
        Me.btnFindNext.BackColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(33, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.btnFindNext.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnFindNext.Font = New System.Drawing.Font("Palatino Linotype", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFindNext.ForeColor = System.Drawing.Color.White
        Me.btnFindNext.Location = New System.Drawing.Point(950, 31)
        Me.btnFindNext.Name = "btnFindNext"
        Me.btnFindNext.Size = New System.Drawing.Size(61, 42)
        Me.btnFindNext.TabIndex = 32
        Me.btnFindNext.Text = "Find &Next"
        Me.btnFindNext.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnFindNext.UseVisualStyleBackColor = False
        '
        'lblInvoiceNo
        '
        Me.lblInvoiceNo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvoiceNo.Font = New System.Drawing.Font("Perpetua Titling MT", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInvoiceNo.Location = New System.Drawing.Point(88, 41)
        Me.lblInvoiceNo.Name = "lblInvoiceNo"
        Me.lblInvoiceNo.Size = New System.Drawing.Size(183, 21)
        Me.lblInvoiceNo.TabIndex = 30
        Me.lblInvoiceNo.Text = "INVOICE NO. :"
        Me.lblInvoiceNo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbYear
        '
        Me.cmbYear.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbYear.FormattingEnabled = True
        Me.cmbYear.Location = New System.Drawing.Point(103, 14)
        Me.cmbYear.Name = "cmbYear"
        Me.cmbYear.Size = New System.Drawing.Size(52, 21)
        Me.cmbYear.TabIndex = 35
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(676, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(1, 56)
        Me.Label3.TabIndex = 30
        Me.Label3.Text = "Label3"
        '
        'cmbMonth
        '
        Me.cmbMonth.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbMonth.FormattingEnabled = True
        Me.cmbMonth.Location = New System.Drawing.Point(55, 14)
        Me.cmbMonth.Name = "cmbMonth"
        Me.cmbMonth.Size = New System.Drawing.Size(46, 21)
        Me.cmbMonth.TabIndex = 36
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(33, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOk.Font = New System.Drawing.Font("Palatino Linotype", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOk.ForeColor = System.Drawing.Color.White
        Me.btnOk.Location = New System.Drawing.Point(398, 13)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(35, 27)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "Ok"
        Me.btnOk.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Perpetua Titling MT", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(5, 18)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(48, 11)
        Me.Label17.TabIndex = 32
        Me.Label17.Text = "MONTH :"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Perpetua Titling MT", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(21, 44)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(31, 11)
        Me.Label18.TabIndex = 33
        Me.Label18.Text = "HSN :"
        '
        'btnExit
        '
        Me.btnExit.BackColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(33, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.Font = New System.Drawing.Font("Palatino Linotype", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.ForeColor = System.Drawing.Color.White
        Me.btnExit.Location = New System.Drawing.Point(949, 7)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(62, 42)
        Me.btnExit.TabIndex = 0
        Me.btnExit.Text = "Exit"
        Me.btnExit.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnExit.UseVisualStyleBackColor = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chkShowAllExp)
        Me.GroupBox4.Controls.Add(Me.rdB2BR)
        Me.GroupBox4.Controls.Add(Me.chkShowAllCDN)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.ChkShowAllSale)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.rdIMPGStatus)
        Me.GroupBox4.Controls.Add(Me.rdCdnStatus)
        Me.GroupBox4.Controls.Add(Me.rdIMPGView)
        Me.GroupBox4.Controls.Add(Me.rdPurchaseStatus)
        Me.GroupBox4.Controls.Add(Me.rdCdnView)
        Me.GroupBox4.Controls.Add(Me.rdB2BUR)
        Me.GroupBox4.Location = New System.Drawing.Point(491, 1)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(457, 71)
        Me.GroupBox4.TabIndex = 29
        Me.GroupBox4.TabStop = False
        '
        'chkShowAllExp
        '
        Me.chkShowAllExp.AutoSize = True
        Me.chkShowAllExp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowAllExp.Location = New System.Drawing.Point(322, 44)
        Me.chkShowAllExp.Name = "chkShowAllExp"
        Me.chkShowAllExp.Size = New System.Drawing.Size(75, 17)
        Me.chkShowAllExp.TabIndex = 36
        Me.chkShowAllExp.Text = "Show All"
        Me.chkShowAllExp.UseVisualStyleBackColor = True
        '
        'rdB2BR
        '
        Me.rdB2BR.AutoSize = True
        Me.rdB2BR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdB2BR.Location = New System.Drawing.Point(5, 20)
        Me.rdB2BR.Name = "rdB2BR"
        Me.rdB2BR.Size = New System.Drawing.Size(57, 17)
        Me.rdB2BR.TabIndex = 32
        Me.rdB2BR.Text = "B2BR"
        Me.rdB2BR.UseVisualStyleBackColor = True
        '
        'chkShowAllCDN
        '
        Me.chkShowAllCDN.AutoSize = True
        Me.chkShowAllCDN.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowAllCDN.Location = New System.Drawing.Point(192, 44)
        Me.chkShowAllCDN.Name = "chkShowAllCDN"
        Me.chkShowAllCDN.Size = New System.Drawing.Size(75, 17)
        Me.chkShowAllCDN.TabIndex = 37
        Me.chkShowAllCDN.Text = "Show All"
        Me.chkShowAllCDN.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(363, 3)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(38, 13)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "IMPG"
        '
        'ChkShowAllSale
        '
        Me.ChkShowAllSale.AutoSize = True
        Me.ChkShowAllSale.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkShowAllSale.Location = New System.Drawing.Point(5, 44)
        Me.ChkShowAllSale.Name = "ChkShowAllSale"
        Me.ChkShowAllSale.Size = New System.Drawing.Size(75, 17)
        Me.ChkShowAllSale.TabIndex = 38
        Me.ChkShowAllSale.Text = "Show All"
        Me.ChkShowAllSale.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(203, 3)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(107, 13)
        Me.Label6.TabIndex = 31
        Me.Label6.Text = "PURCHASE_CDN"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(21, 3)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(131, 13)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "PURCHASE_INVOICE"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(317, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(1, 55)
        Me.Label4.TabIndex = 30
        Me.Label4.Text = "Label3"
        '
        'rdIMPGStatus
        '
        Me.rdIMPGStatus.AutoSize = True
        Me.rdIMPGStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdIMPGStatus.Location = New System.Drawing.Point(385, 20)
        Me.rdIMPGStatus.Name = "rdIMPGStatus"
        Me.rdIMPGStatus.Size = New System.Drawing.Size(61, 17)
        Me.rdIMPGStatus.TabIndex = 0
        Me.rdIMPGStatus.Text = "Status"
        Me.rdIMPGStatus.UseVisualStyleBackColor = True
        '
        'rdCdnStatus
        '
        Me.rdCdnStatus.AutoSize = True
        Me.rdCdnStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdCdnStatus.Location = New System.Drawing.Point(257, 20)
        Me.rdCdnStatus.Name = "rdCdnStatus"
        Me.rdCdnStatus.Size = New System.Drawing.Size(61, 17)
        Me.rdCdnStatus.TabIndex = 0
        Me.rdCdnStatus.Text = "Status"
        Me.rdCdnStatus.UseVisualStyleBackColor = True
        '
        'rdIMPGView
        '
        Me.rdIMPGView.AutoSize = True
        Me.rdIMPGView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdIMPGView.Location = New System.Drawing.Point(322, 20)
        Me.rdIMPGView.Name = "rdIMPGView"
        Me.rdIMPGView.Size = New System.Drawing.Size(65, 17)
        Me.rdIMPGView.TabIndex = 0
        Me.rdIMPGView.Text = "Upload"
        Me.rdIMPGView.UseVisualStyleBackColor = True
        '
        'rdPurchaseStatus
        '
        Me.rdPurchaseStatus.AutoSize = True
        Me.rdPurchaseStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdPurchaseStatus.Location = New System.Drawing.Point(127, 20)
        Me.rdPurchaseStatus.Name = "rdPurchaseStatus"
        Me.rdPurchaseStatus.Size = New System.Drawing.Size(61, 17)
        Me.rdPurchaseStatus.TabIndex = 0
        Me.rdPurchaseStatus.Text = "Status"
        Me.rdPurchaseStatus.UseVisualStyleBackColor = True
        '
        'rdCdnView
        '
        Me.rdCdnView.AutoSize = True
        Me.rdCdnView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdCdnView.Location = New System.Drawing.Point(192, 20)
        Me.rdCdnView.Name = "rdCdnView"
        Me.rdCdnView.Size = New System.Drawing.Size(65, 17)
        Me.rdCdnView.TabIndex = 0
        Me.rdCdnView.Text = "Upload"
        Me.rdCdnView.UseVisualStyleBackColor = True
        '
        'rdB2BUR
        '
        Me.rdB2BUR.AutoSize = True
        Me.rdB2BUR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdB2BUR.Location = New System.Drawing.Point(62, 20)
        Me.rdB2BUR.Name = "rdB2BUR"
        Me.rdB2BUR.Size = New System.Drawing.Size(66, 17)
        Me.rdB2BUR.TabIndex = 0
        Me.rdB2BUR.Text = "B2BUR"
        Me.rdB2BUR.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Perpetua Titling MT", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(286, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(23, 11)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "To :"
        '
        'dtpTo
        '
        Me.dtpTo.CustomFormat = "dd-MMM-yy"
        Me.dtpTo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpTo.Location = New System.Drawing.Point(312, 15)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(86, 21)
        Me.dtpTo.TabIndex = 2
        Me.dtpTo.Value = New Date(2017, 8, 17, 0, 0, 0, 0)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Perpetua Titling MT", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(157, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 11)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "From :"
        '
        'dtpFrom
        '
        Me.dtpFrom.CustomFormat = "dd-MMM-yy"
        Me.dtpFrom.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpFrom.Location = New System.Drawing.Point(198, 15)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(83, 21)
        Me.dtpFrom.TabIndex = 1
        Me.dtpFrom.Value = New Date(2017, 8, 17, 0, 0, 0, 0)
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BackColor = System.Drawing.Color.Snow
        Me.ProgressBar1.ForeColor = System.Drawing.Color.Teal
        Me.ProgressBar1.Location = New System.Drawing.Point(7, 638)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(1011, 20)
        Me.ProgressBar1.Step = 15
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 28
        Me.ProgressBar1.Visible = False
        '
        'GBInvoiceDetails
        '
        Me.GBInvoiceDetails.BackColor = System.Drawing.Color.AntiqueWhite
        Me.GBInvoiceDetails.Controls.Add(Me.Label21)
        Me.GBInvoiceDetails.Controls.Add(Me.lblTotIgstTax)
        Me.GBInvoiceDetails.Controls.Add(Me.Label20)
        Me.GBInvoiceDetails.Controls.Add(Me.Label16)
        Me.GBInvoiceDetails.Controls.Add(Me.gbFind)
        Me.GBInvoiceDetails.Controls.Add(Me.gbGetSaleInvoice)
        Me.GBInvoiceDetails.Controls.Add(Me.GridInvoice)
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
        Me.GBInvoiceDetails.Controls.Add(Me.lblIgstAmt)
        Me.GBInvoiceDetails.Controls.Add(Me.lblCgstAmt)
        Me.GBInvoiceDetails.Controls.Add(Me.lblSgstAmt)
        Me.GBInvoiceDetails.Controls.Add(Me.lblCessAmt)
        Me.GBInvoiceDetails.Controls.Add(Me.Label10)
        Me.GBInvoiceDetails.Controls.Add(Me.Label13)
        Me.GBInvoiceDetails.Controls.Add(Me.Label14)
        Me.GBInvoiceDetails.Controls.Add(Me.btnCreateExcel)
        Me.GBInvoiceDetails.Controls.Add(Me.btnFormat2)
        Me.GBInvoiceDetails.Controls.Add(Me.btnFormat3)
        Me.GBInvoiceDetails.Controls.Add(Me.lblTaxableAmt)
        Me.GBInvoiceDetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GBInvoiceDetails.ForeColor = System.Drawing.Color.Black
        Me.GBInvoiceDetails.Location = New System.Drawing.Point(6, 110)
        Me.GBInvoiceDetails.Name = "GBInvoiceDetails"
        Me.GBInvoiceDetails.Size = New System.Drawing.Size(1013, 562)
        Me.GBInvoiceDetails.TabIndex = 3
        Me.GBInvoiceDetails.TabStop = False
        Me.GBInvoiceDetails.Text = "SALE INVOICE"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.Black
        Me.Label21.Location = New System.Drawing.Point(838, 352)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(1, 22)
        Me.Label21.TabIndex = 46
        Me.Label21.Text = "Label10"
        '
        'lblTotIgstTax
        '
        Me.lblTotIgstTax.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotIgstTax.ForeColor = System.Drawing.Color.Blue
        Me.lblTotIgstTax.Location = New System.Drawing.Point(903, 355)
        Me.lblTotIgstTax.Name = "lblTotIgstTax"
        Me.lblTotIgstTax.Size = New System.Drawing.Size(102, 17)
        Me.lblTotIgstTax.TabIndex = 44
        Me.lblTotIgstTax.Text = "0.00"
        Me.lblTotIgstTax.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.Blue
        Me.Label20.Location = New System.Drawing.Point(845, 355)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(51, 16)
        Me.Label20.TabIndex = 45
        Me.Label20.Text = "IGST :"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Perpetua Titling MT", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(933, -4)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(72, 16)
        Me.Label16.TabIndex = 3
        Me.Label16.Text = "Find [F1] "
        '
        'gbFind
        '
        Me.gbFind.Controls.Add(Me.txtFind)
        Me.gbFind.Controls.Add(Me.Label15)
        Me.gbFind.Controls.Add(Me.btnCancel)
        Me.gbFind.Controls.Add(Me.btnFindOk)
        Me.gbFind.Location = New System.Drawing.Point(165, 145)
        Me.gbFind.Name = "gbFind"
        Me.gbFind.Size = New System.Drawing.Size(683, 74)
        Me.gbFind.TabIndex = 40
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
        Me.gbGetSaleInvoice.BackColor = System.Drawing.Color.Wheat
        Me.gbGetSaleInvoice.Controls.Add(Me.btnExcel)
        Me.gbGetSaleInvoice.Controls.Add(Me.rdStatusB2BR)
        Me.gbGetSaleInvoice.Controls.Add(Me.chkTagAll)
        Me.gbGetSaleInvoice.Controls.Add(Me.btnInvoiceUpload)
        Me.gbGetSaleInvoice.Controls.Add(Me.grid_InvalidSaleInvSummary)
        Me.gbGetSaleInvoice.Controls.Add(Me.btnExitgbSaleInvoice)
        Me.gbGetSaleInvoice.Controls.Add(Me.grid_SaleInvoice)
        Me.gbGetSaleInvoice.Controls.Add(Me.rdStatusB2BUR)
        Me.gbGetSaleInvoice.Location = New System.Drawing.Point(6, 19)
        Me.gbGetSaleInvoice.Name = "gbGetSaleInvoice"
        Me.gbGetSaleInvoice.Size = New System.Drawing.Size(189, 210)
        Me.gbGetSaleInvoice.TabIndex = 28
        Me.gbGetSaleInvoice.TabStop = False
        Me.gbGetSaleInvoice.Visible = False
        '
        'btnExcel
        '
        Me.btnExcel.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(28, Byte), Integer))
        Me.btnExcel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExcel.Font = New System.Drawing.Font("Palatino Linotype", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExcel.ForeColor = System.Drawing.Color.White
        Me.btnExcel.Location = New System.Drawing.Point(138, 479)
        Me.btnExcel.Name = "btnExcel"
        Me.btnExcel.Size = New System.Drawing.Size(74, 32)
        Me.btnExcel.TabIndex = 33
        Me.btnExcel.Text = "Excel"
        Me.btnExcel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnExcel.UseVisualStyleBackColor = False
        '
        'rdStatusB2BR
        '
        Me.rdStatusB2BR.AutoSize = True
        Me.rdStatusB2BR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdStatusB2BR.Location = New System.Drawing.Point(15, 19)
        Me.rdStatusB2BR.Name = "rdStatusB2BR"
        Me.rdStatusB2BR.Size = New System.Drawing.Size(57, 17)
        Me.rdStatusB2BR.TabIndex = 32
        Me.rdStatusB2BR.Text = "B2BR"
        Me.rdStatusB2BR.UseVisualStyleBackColor = True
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
        'btnInvoiceUpload
        '
        Me.btnInvoiceUpload.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(28, Byte), Integer))
        Me.btnInvoiceUpload.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnInvoiceUpload.Font = New System.Drawing.Font("Palatino Linotype", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInvoiceUpload.ForeColor = System.Drawing.Color.White
        Me.btnInvoiceUpload.Location = New System.Drawing.Point(64, 479)
        Me.btnInvoiceUpload.Name = "btnInvoiceUpload"
        Me.btnInvoiceUpload.Size = New System.Drawing.Size(74, 32)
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
        Me.grid_InvalidSaleInvSummary.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(33, Byte), Integer), CType(CType(1, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grid_InvalidSaleInvSummary.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.grid_InvalidSaleInvSummary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.AntiqueWhite
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grid_InvalidSaleInvSummary.DefaultCellStyle = DataGridViewCellStyle2
        Me.grid_InvalidSaleInvSummary.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.grid_InvalidSaleInvSummary.EnableHeadersVisualStyles = False
        Me.grid_InvalidSaleInvSummary.Location = New System.Drawing.Point(11, 362)
        Me.grid_InvalidSaleInvSummary.Name = "grid_InvalidSaleInvSummary"
        Me.grid_InvalidSaleInvSummary.RowHeadersVisible = False
        Me.grid_InvalidSaleInvSummary.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.grid_InvalidSaleInvSummary.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grid_InvalidSaleInvSummary.Size = New System.Drawing.Size(985, 116)
        Me.grid_InvalidSaleInvSummary.TabIndex = 7
        '
        'btnExitgbSaleInvoice
        '
        Me.btnExitgbSaleInvoice.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(28, Byte), Integer))
        Me.btnExitgbSaleInvoice.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExitgbSaleInvoice.Font = New System.Drawing.Font("Palatino Linotype", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExitgbSaleInvoice.ForeColor = System.Drawing.Color.White
        Me.btnExitgbSaleInvoice.Location = New System.Drawing.Point(9, 479)
        Me.btnExitgbSaleInvoice.Name = "btnExitgbSaleInvoice"
        Me.btnExitgbSaleInvoice.Size = New System.Drawing.Size(56, 32)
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
        Me.grid_SaleInvoice.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(33, Byte), Integer), CType(CType(1, Byte), Integer))
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grid_SaleInvoice.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.grid_SaleInvoice.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.AntiqueWhite
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grid_SaleInvoice.DefaultCellStyle = DataGridViewCellStyle4
        Me.grid_SaleInvoice.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.grid_SaleInvoice.EnableHeadersVisualStyles = False
        Me.grid_SaleInvoice.Location = New System.Drawing.Point(10, 49)
        Me.grid_SaleInvoice.Name = "grid_SaleInvoice"
        Me.grid_SaleInvoice.RowHeadersVisible = False
        Me.grid_SaleInvoice.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.grid_SaleInvoice.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grid_SaleInvoice.Size = New System.Drawing.Size(986, 311)
        Me.grid_SaleInvoice.TabIndex = 4
        '
        'rdStatusB2BUR
        '
        Me.rdStatusB2BUR.AutoSize = True
        Me.rdStatusB2BUR.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdStatusB2BUR.Location = New System.Drawing.Point(72, 17)
        Me.rdStatusB2BUR.Name = "rdStatusB2BUR"
        Me.rdStatusB2BUR.Size = New System.Drawing.Size(71, 19)
        Me.rdStatusB2BUR.TabIndex = 0
        Me.rdStatusB2BUR.Text = "B2BUR"
        Me.rdStatusB2BUR.UseVisualStyleBackColor = True
        '
        'GridInvoice
        '
        Me.GridInvoice.AllowUserToAddRows = False
        Me.GridInvoice.AllowUserToDeleteRows = False
        Me.GridInvoice.AllowUserToResizeColumns = False
        Me.GridInvoice.AllowUserToResizeRows = False
        Me.GridInvoice.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(28, Byte), Integer))
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GridInvoice.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.GridInvoice.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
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
        Me.GridInvoice.Size = New System.Drawing.Size(999, 336)
        Me.GridInvoice.TabIndex = 0
        '
        'btnUpload
        '
        Me.btnUpload.BackColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(33, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.btnUpload.Font = New System.Drawing.Font("Palatino Linotype", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUpload.ForeColor = System.Drawing.Color.White
        Me.btnUpload.Location = New System.Drawing.Point(4, 491)
        Me.btnUpload.Name = "btnUpload"
        Me.btnUpload.Size = New System.Drawing.Size(78, 32)
        Me.btnUpload.TabIndex = 0
        Me.btnUpload.Text = "UPLOAD"
        Me.btnUpload.UseVisualStyleBackColor = False
        '
        'GridInvoiceDet
        '
        Me.GridInvoiceDet.AllowUserToAddRows = False
        Me.GridInvoiceDet.AllowUserToDeleteRows = False
        Me.GridInvoiceDet.AllowUserToResizeColumns = False
        Me.GridInvoiceDet.AllowUserToResizeRows = False
        Me.GridInvoiceDet.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(28, Byte), Integer))
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GridInvoiceDet.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.GridInvoiceDet.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GridInvoiceDet.DefaultCellStyle = DataGridViewCellStyle3
        Me.GridInvoiceDet.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.GridInvoiceDet.EnableHeadersVisualStyles = False
        Me.GridInvoiceDet.Location = New System.Drawing.Point(6, 375)
        Me.GridInvoiceDet.Name = "GridInvoiceDet"
        Me.GridInvoiceDet.RowHeadersVisible = False
        Me.GridInvoiceDet.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.GridInvoiceDet.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.GridInvoiceDet.Size = New System.Drawing.Size(999, 116)
        Me.GridInvoiceDet.TabIndex = 0
        '
        'lblTotTaxAmt
        '
        Me.lblTotTaxAmt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotTaxAmt.ForeColor = System.Drawing.Color.Blue
        Me.lblTotTaxAmt.Location = New System.Drawing.Point(717, 355)
        Me.lblTotTaxAmt.Name = "lblTotTaxAmt"
        Me.lblTotTaxAmt.Size = New System.Drawing.Size(116, 17)
        Me.lblTotTaxAmt.TabIndex = 29
        Me.lblTotTaxAmt.Text = "0.00"
        Me.lblTotTaxAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Blue
        Me.Label12.Location = New System.Drawing.Point(658, 355)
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
        Me.lblTotTaxable.Location = New System.Drawing.Point(541, 355)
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
        Me.Label9.Location = New System.Drawing.Point(483, 355)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(61, 16)
        Me.Label9.TabIndex = 29
        Me.Label9.Text = "CGST  :"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTotInvAmt
        '
        Me.lblTotInvAmt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotInvAmt.ForeColor = System.Drawing.Color.Blue
        Me.lblTotInvAmt.Location = New System.Drawing.Point(372, 354)
        Me.lblTotInvAmt.Name = "lblTotInvAmt"
        Me.lblTotInvAmt.Size = New System.Drawing.Size(102, 17)
        Me.lblTotInvAmt.TabIndex = 29
        Me.lblTotInvAmt.Text = "0.00"
        Me.lblTotInvAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Blue
        Me.Label11.Location = New System.Drawing.Point(300, 354)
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
        Me.lblTotalRec.Location = New System.Drawing.Point(212, 353)
        Me.lblTotalRec.Name = "lblTotalRec"
        Me.lblTotalRec.Size = New System.Drawing.Size(79, 17)
        Me.lblTotalRec.TabIndex = 29
        Me.lblTotalRec.Text = "Total"
        Me.lblTotalRec.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Blue
        Me.Label8.Location = New System.Drawing.Point(6, 353)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(202, 16)
        Me.Label8.TabIndex = 29
        Me.Label8.Text = "Total No. of Records (B2B) :"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblIgstAmt
        '
        Me.lblIgstAmt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIgstAmt.ForeColor = System.Drawing.Color.Blue
        Me.lblIgstAmt.Location = New System.Drawing.Point(390, 496)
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
        Me.lblCgstAmt.Location = New System.Drawing.Point(554, 496)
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
        Me.lblSgstAmt.Location = New System.Drawing.Point(721, 496)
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
        Me.lblCessAmt.Location = New System.Drawing.Point(931, 496)
        Me.lblCessAmt.Name = "lblCessAmt"
        Me.lblCessAmt.Size = New System.Drawing.Size(39, 17)
        Me.lblCessAmt.TabIndex = 29
        Me.lblCessAmt.Text = "CESS"
        Me.lblCessAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Black
        Me.Label10.Location = New System.Drawing.Point(294, 352)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(1, 22)
        Me.Label10.TabIndex = 30
        Me.Label10.Text = "Label10"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Black
        Me.Label13.Location = New System.Drawing.Point(477, 352)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(1, 22)
        Me.Label13.TabIndex = 30
        Me.Label13.Text = "Label10"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Black
        Me.Label14.Location = New System.Drawing.Point(652, 352)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(1, 22)
        Me.Label14.TabIndex = 31
        Me.Label14.Text = "Label10"
        '
        'btnCreateExcel
        '
        Me.btnCreateExcel.BackColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(33, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.btnCreateExcel.Font = New System.Drawing.Font("Palatino Linotype", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCreateExcel.ForeColor = System.Drawing.Color.White
        Me.btnCreateExcel.Location = New System.Drawing.Point(82, 491)
        Me.btnCreateExcel.Name = "btnCreateExcel"
        Me.btnCreateExcel.Size = New System.Drawing.Size(35, 32)
        Me.btnCreateExcel.TabIndex = 39
        Me.btnCreateExcel.Text = "F-1"
        Me.btnCreateExcel.UseVisualStyleBackColor = False
        '
        'btnFormat2
        '
        Me.btnFormat2.BackColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(33, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.btnFormat2.Font = New System.Drawing.Font("Palatino Linotype", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFormat2.ForeColor = System.Drawing.Color.White
        Me.btnFormat2.Location = New System.Drawing.Point(117, 491)
        Me.btnFormat2.Name = "btnFormat2"
        Me.btnFormat2.Size = New System.Drawing.Size(35, 32)
        Me.btnFormat2.TabIndex = 38
        Me.btnFormat2.Text = "F-2"
        Me.btnFormat2.UseVisualStyleBackColor = False
        '
        'btnFormat3
        '
        Me.btnFormat3.BackColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(33, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.btnFormat3.Font = New System.Drawing.Font("Palatino Linotype", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFormat3.ForeColor = System.Drawing.Color.White
        Me.btnFormat3.Location = New System.Drawing.Point(152, 491)
        Me.btnFormat3.Name = "btnFormat3"
        Me.btnFormat3.Size = New System.Drawing.Size(35, 32)
        Me.btnFormat3.TabIndex = 37
        Me.btnFormat3.Text = "F-3"
        Me.btnFormat3.UseVisualStyleBackColor = False
        '
        'lblTaxableAmt
        '
        Me.lblTaxableAmt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTaxableAmt.ForeColor = System.Drawing.Color.Blue
        Me.lblTaxableAmt.Location = New System.Drawing.Point(232, 496)
        Me.lblTaxableAmt.Name = "lblTaxableAmt"
        Me.lblTaxableAmt.Size = New System.Drawing.Size(52, 17)
        Me.lblTaxableAmt.TabIndex = 29
        Me.lblTaxableAmt.Text = "Taxable"
        Me.lblTaxableAmt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FraInvoice
        '
        Me.FraInvoice.BackColor = System.Drawing.Color.AntiqueWhite
        Me.FraInvoice.Controls.Add(Me.Button2)
        Me.FraInvoice.Controls.Add(Me.btnUpdateInv)
        Me.FraInvoice.Controls.Add(Me.Label19)
        Me.FraInvoice.Controls.Add(Me.TxtInvoice)
        Me.FraInvoice.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraInvoice.Location = New System.Drawing.Point(306, 208)
        Me.FraInvoice.Name = "FraInvoice"
        Me.FraInvoice.Size = New System.Drawing.Size(403, 44)
        Me.FraInvoice.TabIndex = 30
        Me.FraInvoice.TabStop = False
        Me.FraInvoice.Visible = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Font = New System.Drawing.Font("Palatino Linotype", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.ForeColor = System.Drawing.Color.White
        Me.Button2.Location = New System.Drawing.Point(345, 11)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(52, 27)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "Exit"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button2.UseVisualStyleBackColor = False
        '
        'btnUpdateInv
        '
        Me.btnUpdateInv.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnUpdateInv.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnUpdateInv.Font = New System.Drawing.Font("Palatino Linotype", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUpdateInv.ForeColor = System.Drawing.Color.White
        Me.btnUpdateInv.Location = New System.Drawing.Point(283, 11)
        Me.btnUpdateInv.Name = "btnUpdateInv"
        Me.btnUpdateInv.Size = New System.Drawing.Size(63, 27)
        Me.btnUpdateInv.TabIndex = 2
        Me.btnUpdateInv.Text = "Update"
        Me.btnUpdateInv.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnUpdateInv.UseVisualStyleBackColor = False
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Perpetua Titling MT", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(7, 17)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(107, 16)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "Invoice No. : "
        '
        'TxtInvoice
        '
        Me.TxtInvoice.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtInvoice.Location = New System.Drawing.Point(116, 14)
        Me.TxtInvoice.MaxLength = 16
        Me.TxtInvoice.Name = "TxtInvoice"
        Me.TxtInvoice.Size = New System.Drawing.Size(165, 22)
        Me.TxtInvoice.TabIndex = 0
        '
        'frmGSTR2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(1070, 734)
        Me.Controls.Add(Me.FraInvoice)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.GBInvoiceDetails)
        Me.Controls.Add(Me.gBMonthInput)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmGSTR2"
        Me.Text = "GSTR-2"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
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
        CType(Me.grid_InvalidSaleInvSummary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grid_SaleInvoice, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridInvoice, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridInvoiceDet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FraInvoice.ResumeLayout(False)
        Me.FraInvoice.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
