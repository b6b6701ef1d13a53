<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGSTR2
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

    Friend WithEvents gBMonthInput As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents rdB2BR As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents rdIMPGStatus As System.Windows.Forms.RadioButton
    Friend WithEvents rdCdnStatus As System.Windows.Forms.RadioButton
    Friend WithEvents rdIMPGView As System.Windows.Forms.RadioButton
    Friend WithEvents rdPurchaseStatus As System.Windows.Forms.RadioButton
    Friend WithEvents rdCdnView As System.Windows.Forms.RadioButton
    Friend WithEvents rdB2BUR As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents GBInvoiceDetails As System.Windows.Forms.GroupBox
    Friend WithEvents gbGetSaleInvoice As System.Windows.Forms.GroupBox
    Friend WithEvents rdStatusB2BR As System.Windows.Forms.RadioButton
    Friend WithEvents chkTagAll As System.Windows.Forms.CheckBox
    Friend WithEvents btnInvoiceUpload As System.Windows.Forms.Button
    Friend WithEvents grid_InvalidSaleInvSummary As System.Windows.Forms.DataGridView
    Friend WithEvents btnExitgbSaleInvoice As System.Windows.Forms.Button
    Friend WithEvents grid_SaleInvoice As System.Windows.Forms.DataGridView
    Friend WithEvents rdStatusB2BUR As System.Windows.Forms.RadioButton
    Friend WithEvents GridInvoice As System.Windows.Forms.DataGridView
    Friend WithEvents btnUpload As System.Windows.Forms.Button
    Friend WithEvents GridInvoiceDet As System.Windows.Forms.DataGridView
    Friend WithEvents lblTotTaxAmt As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblTotTaxable As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblTotInvAmt As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblTotalRec As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblTaxableAmt As System.Windows.Forms.Label
    Friend WithEvents lblIgstAmt As System.Windows.Forms.Label
    Friend WithEvents lblCgstAmt As System.Windows.Forms.Label
    Friend WithEvents lblSgstAmt As System.Windows.Forms.Label
    Friend WithEvents lblCessAmt As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents btnExcel As System.Windows.Forms.Button
    Friend WithEvents chkShowAllExp As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowAllCDN As System.Windows.Forms.CheckBox
    Friend WithEvents ChkShowAllSale As System.Windows.Forms.CheckBox
    Friend WithEvents btnFindNext As System.Windows.Forms.Button
    Friend WithEvents cmbHSN As System.Windows.Forms.ComboBox
    Friend WithEvents cmbYear As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMonth As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents btnCreateExcel As System.Windows.Forms.Button
    Friend WithEvents btnFormat3 As System.Windows.Forms.Button
    Friend WithEvents btnFormat2 As System.Windows.Forms.Button
    Friend WithEvents gbFind As System.Windows.Forms.GroupBox
    Friend WithEvents txtFind As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnFindOk As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtAddInvoice As System.Windows.Forms.TextBox
    Friend WithEvents btnAddInvoice As System.Windows.Forms.Button
    Friend WithEvents lblInvoiceNo As System.Windows.Forms.Label
    Friend WithEvents rdvdt As System.Windows.Forms.RadioButton
    Friend WithEvents rdpbilldt As System.Windows.Forms.RadioButton
    Friend WithEvents lblTotIgstTax As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents FraInvoice As GroupBox
    Friend WithEvents Label19 As Label
    Friend WithEvents TxtInvoice As TextBox
    Friend WithEvents Button2 As Button
    Friend WithEvents btnUpdateInv As Button
    Friend WithEvents FraUpdateRef As GroupBox
    Friend WithEvents BtnExitRef As Button
    Friend WithEvents btnUpdateRef As Button
    Friend WithEvents Label25 As Label
    Friend WithEvents TxtInvoiceRef As TextBox
    Friend WithEvents Label23 As Label
    Friend WithEvents DTFromRef As DateTimePicker
    Friend WithEvents Label26 As Label
    Friend WithEvents LblRef As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents Label24 As Label
End Class
