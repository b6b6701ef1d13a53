' Partial Windows Forms class that declares the form's controls and its private working state, and
' disposes its component container. The constructor must run InitializeComponent before any
' control field is used, since each stays Nothing until then. The remaining fields share state
' across the form's methods, including a DataTable, a SQL string, flags, response data and groups
' of URL strings, and start at their defaults.
Imports System.Data.OleDb
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The WithEvents control fields are only assigned once InitializeComponent has run.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form still disposes even if disposing the component
        ' container throws.
        Try
            ' Components are released only on an explicit Dispose call, not from the finalizer,
            ' and only when a container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls; assigning a new control to a field
    ''' moves those handlers to it.
    ''' </summary>
    Friend WithEvents lblInvoiceNo As System.Windows.Forms.Label
    Friend WithEvents btnFindNext As System.Windows.Forms.Button
    Friend WithEvents gbFind As System.Windows.Forms.GroupBox
    Friend WithEvents txtFind As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnFindOk As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents cmbHSN As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMonth As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents cmbYear As System.Windows.Forms.ComboBox
    Friend WithEvents chkShowExpAmend As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowCDNAmend As System.Windows.Forms.CheckBox
    Friend WithEvents ChkShowSaleAmend As System.Windows.Forms.CheckBox
    Friend WithEvents ChkEsAdd As System.Windows.Forms.CheckBox
    Friend WithEvents lblTotIgstAmt As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents lblSgstTot As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents lblCgstTot As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents lblInvTot As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents lbligsttot As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents ChkAddExpiry As System.Windows.Forms.CheckBox
    Friend WithEvents gbSaleInvoiceHeader As System.Windows.Forms.GroupBox
    Friend WithEvents RdInvalid As System.Windows.Forms.RadioButton
    Friend WithEvents RdValid As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' One DataTable is created per form instance and shared by every method that uses mdt.
    ''' </summary>
    Private mdt As New DataTable, mStrsql As String
    Private iFocus As Integer
    Private mStrResponse As String
    ''' <summary>
    ''' Dim at class level makes these fields Private, like the fields declared around them.
    ''' </summary>
    Dim mStatusCode As Integer
    Dim mUrl_SaleInvoice As String
    Private mGSTvno As String
    ''' <summary>
    ''' mAddInvoice and mFindNext start as False until code sets them.
    ''' </summary>
    Private mAddInvoice As Boolean
    Private mFindNext As Boolean

    ''' <summary>
    ''' mOldEvent starts as an empty string, while the other String fields start as Nothing, so
    ''' members such as Length can be called on it before it is assigned.
    ''' </summary>
    Private mOldEvent As String = ""
    ''' <summary>
    ''' None of the URL strings is assigned here, so each stays Nothing until the form sets it.
    ''' </summary>
    Private mUrl_SaleInvoiceAmended As String
    Private mUrl_SaleDelete As String
    Private mUrl_GetSaleInvoice As String

    Private mUrl_SaleCdnAmended As String
    Private mUrl_SaleCdn As String
    Private mUrl_CdnDelete As String
    Private mUrl_GetSaleCdn As String

    Private mUrl_SaleExportAmended As String
    Private mUrl_SaleExport As String
    Private mUrl_GetSaleExport As String
    Private mUrl_ExportDelete As String

    Private mHSNno As String
End Class
