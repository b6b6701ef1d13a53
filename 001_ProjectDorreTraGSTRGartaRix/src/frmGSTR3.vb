' Declares the fields of one part of the partial form class frmGSTR, along with its constructor
' and its Dispose override. The fields hold its controls, its working state and its endpoint URLs.
' Controls are declared WithEvents, so handlers elsewhere in the class can bind to them with
' Handles clauses once InitializeComponent assigns them. The URL fields form three groups named
' for sale invoices, Cdn records and exports, and each group has amended, delete and get members.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmbMonth As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents cmbYear As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' The three amendment checkboxes are separate controls, so any combination of them can be
    ''' ticked at once.
    ''' </summary>
    Friend WithEvents ChkShowSaleAmend As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowExpAmend As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowCDNAmend As System.Windows.Forms.CheckBox
    Friend WithEvents grid_SaleInvoice2 As System.Windows.Forms.DataGridView
    Friend WithEvents gbGetSaleInvoice As System.Windows.Forms.GroupBox
    Friend WithEvents chkTagAll As System.Windows.Forms.CheckBox
    Friend WithEvents btnInvoiceDel As System.Windows.Forms.Button
    Friend WithEvents btnInvoiceUpload As System.Windows.Forms.Button
    Friend WithEvents grid_InvalidSaleInvSummary As System.Windows.Forms.DataGridView
    Friend WithEvents btnExitgbSaleInvoice As System.Windows.Forms.Button
    Friend WithEvents gbSaleInvoiceHeader As System.Windows.Forms.GroupBox
    Friend WithEvents RdInvalid As System.Windows.Forms.RadioButton
    Friend WithEvents RdValid As System.Windows.Forms.RadioButton
    Friend WithEvents lblTotIgstAmt As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents ChkEsAdd As System.Windows.Forms.CheckBox
    Friend WithEvents lblSgstTot As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents lblCgstTot As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents lblInvTot As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents lbligsttot As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents ChkAddExpiry As System.Windows.Forms.CheckBox
    Friend WithEvents FraUpdateRef As System.Windows.Forms.GroupBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents DTFromRef As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents TxtInvoiceRef As System.Windows.Forms.TextBox
    Friend WithEvents BtnExitRef As System.Windows.Forms.Button
    Friend WithEvents btnUpdateRef As System.Windows.Forms.Button
    Friend WithEvents LblRef As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label

    ''' <summary>
    ''' The inline New gives every form instance its own empty DataTable, so mdt is never Nothing
    ''' before first use.
    ''' </summary>
    Private mdt As New DataTable
    Private mStrsql As String
    Private iFocus As Integer
    ''' <summary>
    ''' A class-level Dim is Private by default, so mGSTvno has the same access as its neighbouring
    ''' fields.
    ''' </summary>
    Dim mGSTvno As String
    Private mAddInvoice As Boolean
    Private mFindNext As Boolean
    Private mAllGSTvno As String

    ''' <summary>
    ''' These String fields start as Nothing, so code that builds a request from them needs them
    ''' assigned first.
    ''' </summary>
    Private mUrl_SaleInvoiceAmended As String
    Private mUrl_SaleDelete As String
    Private mUrl_GetSaleInvoice As String

    Private mUrl_SaleCdnAmended As String
    Private mUrl_CdnDelete As String
    Private mUrl_GetSaleCdn As String

    Private mUrl_SaleExportAmended As String
    Private mUrl_GetSaleExport As String
    Private mUrl_ExportDelete As String

    ''' <summary>
    ''' InitializeComponent must run here before anything touches a control, because until it does
    ''' every WithEvents field is Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block runs the base Dispose even when disposing the component list throws.
        Try
            ' The check passes only when disposing is True and the container exists, so managed
            ' components are released on an explicit Dispose and not during finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
