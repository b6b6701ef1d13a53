' Declares the form behind a date range, a folder-picker dialog and a settings group holding
' transport, party-address and document-type fields, along with private state for a response
' string, a status code, a query and a data table. The WithEvents control fields stay Nothing
' until the constructor runs InitializeComponent, so any handler bound with Handles attaches only
' once each control is assigned. The public code fields start at zero. Dispose releases the
' designer's component container before the base form cleans up.
Imports Newtonsoft.Json
Imports System.Web.Script.Serialization
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmEWAYBILLS
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    ''' <summary>
    ''' A FolderBrowserDialog shows only when ShowDialog is called, and the chosen folder is then
    ''' read from its SelectedPath property.
    ''' </summary>
    Friend WithEvents jsonFolderDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents gbEwaySettings As System.Windows.Forms.GroupBox
    Friend WithEvents txtTransCode As System.Windows.Forms.TextBox
    Friend WithEvents btnSettingsExit As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents dtpTransDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtVehicleNo As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents txtTransDocNo As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents txtTransId As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents txtTransName As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents txtDistance As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents cmbTransMode As System.Windows.Forms.ComboBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents cmbState As System.Windows.Forms.ComboBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents txtPlace As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents txtAddress2 As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents txtAddress1 As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents txtGSTIN As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txtPin As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txtPartyName As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents cmbDocType As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cmbSubType As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmbSupplyType As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents chkAmtInvWise As System.Windows.Forms.CheckBox
    Friend WithEvents lblTotalRec As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label

    Private mHSNno As String
    Private mStatusCode As Integer
    Private mStrResponse As String
    ''' <summary>
    ''' The field initializer runs before the constructor body, so this table exists even before
    ''' InitializeComponent and is Nothing only if it is later reassigned.
    ''' </summary>
    Private mdt As New DataTable
    Private mStrsql As String
    Private mGSTNo As String
    Private mCompName As String
    Private iFocus As Integer
    Private mUrl_EwayBills As String
    Private mGSTvno As String
    Private mAddInvoice As Boolean
    Private mFindNext As Boolean
    Private mAllGSTvno As String
    Private mFolderPath As String

    ''' <summary>
    ''' These are typed As Object and hold a boxed Integer zero, so comparisons and arithmetic on
    ''' them use late binding rather than compile-time typing, while mRootCode alone is a Long.
    ''' </summary>
    Public mCustCode As Object = 0
    Public mSmanCode As Object = 0
    Public mAreaCode As Object = 0
    Public mTransCode As Object = 0
    Public mRootCode As Long = 0

    ''' <summary>
    ''' Field initializers such as mdt and the zero codes run first, then InitializeComponent
    ''' creates and lays out every control.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing the container throws.
        ' When disposing is False, as when called from a finalizer, the container is left
        ' untouched.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
