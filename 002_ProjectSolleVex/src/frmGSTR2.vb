' Declares a Windows Forms form class together with its designer-managed control fields and
' form-level state. The constructor builds the controls, and Dispose releases them. The Dim fields
' keep state across the form's methods for as long as the form instance lives. They include a
' reusable DataTable and groups of URL strings.
Imports Newtonsoft.Json
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmGSTR2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the component container throws.
        Try
            ' The container is released only on explicit disposal (disposing True), and only if it
            ' was ever created.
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
    ''' WithEvents lets Handles clauses on this class attach to each control's events.
    ''' </summary>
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
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents lblTotIgstTax As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents FraInvoice As System.Windows.Forms.GroupBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents btnUpdateInv As System.Windows.Forms.Button
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents TxtInvoice As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Form-level fields start at 0 or Nothing and keep their values between calls on the same form
    ''' instance.
    ''' </summary>
    Dim mStatusCode As Integer
    Dim mStrResponse As String

    ''' <summary>
    ''' Created once per form, so every method shares one DataTable instead of getting a fresh one
    ''' per call.
    ''' </summary>
    Dim mdt As New DataTable
    Dim mJsonStr As String
    Dim mStrsql As String
    Dim iFocus As Integer

    ''' <summary>
    ''' The URL strings stay Nothing until assigned. The invoice, Cdn and export groups each have
    ''' four: base, amended, get and delete.
    ''' </summary>
    Dim mUrl_PurInvoice As String
    Dim mHSNno As String
    Dim mFindNext As Boolean
    Dim mAddInvoice As Boolean

    Dim mGSTvno As String
    Dim lCheck As String
    Dim mUrl_PurInvoiceAmended As String
    Dim mUrl_PurDelete As String


    Dim mUrl_GetPurInvoice As String


    Dim mUrl_PurCdnAmended As String
    Dim mUrl_PurCdn As String
    Dim mUrl_PurCdnDelete As String

    Dim mUrl_GetPurCdn As String

    Dim mUrl_PurExportAmended As String
    Dim mUrl_PurExport As String
    Dim mUrl_GetPurExport As String
    Dim mUrl_ExportDelete As String

    ''' <summary>
    ''' InitializeComponent runs first so the controls exist before any other code touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
