' Declares a Windows Forms form's private state (request status, response text, a DataTable and
' URL strings) and a constructor that builds the form's controls.
Imports System
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json.Linq

Partial Public Class frmGSTR2
    Inherits System.Windows.Forms.Form

    Private mStatusCode As Integer
    ''' <summary>
    ''' mdt is created with the form, so it is never Nothing at start, while string fields start as
    ''' Nothing.
    ''' </summary>
    Private mStrResponse As String : Private mdt As New DataTable
    Private mJsonStr As String : Private mStrsql As String
    Private iFocus As Integer
    Private mHSNno As String
    Private mFindNext As Boolean
    Private mAddInvoice As Boolean
    Private mGSTvno As String, lCheck As String
    ''' <summary>
    ''' This line and the next two each hold four URL strings: a base address plus amended, delete
    ''' and get variants.
    ''' </summary>
    Private mUrl_PurInvoice As String, mUrl_PurInvoiceAmended As String, mUrl_PurDelete As String, mUrl_GetPurInvoice As String
    Private mUrl_PurCdnAmended As String, mUrl_PurCdn As String, mUrl_PurCdnDelete As String, mUrl_GetPurCdn As String
    Private mUrl_PurExportAmended As String, mUrl_PurExport As String, mUrl_GetPurExport As String, mUrl_ExportDelete As String

    ''' <summary>
    ''' InitializeComponent must run here so the controls exist before any other code touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
