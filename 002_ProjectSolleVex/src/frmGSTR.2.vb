Imports System.Data.OleDb
Imports System.Net
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.IO
Imports System.Data.SqlClient
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json

Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form

    Public Shared Function ValidateRemoteCertificate(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    Public Shared Function ServerCertificateValidationCallback(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    Private Sub DropTempTables()
        Try
            gda.InsertUpdateDeleteRecord("drop procedure [ResultGSTR1]", 0)
        Catch ex As Exception

        End Try
        Try
            gda.InsertUpdateDeleteRecord("drop type [TableType]", 0)
        Catch ex As Exception

        End Try

        Try
            gda.InsertUpdateDeleteRecord("drop table zzTmpGSTR1Result", 0)
        Catch ex As Exception

        End Try

        Try
            gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR", 0)
        Catch ex As Exception

        End Try
        Try
            gda.InsertUpdateDeleteRecord("drop table zzTmpUploadItemsGSTR", 0)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub frmGSTR_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        UpdateDefaults(Me, cmbHSN, cmbHSN.SelectedIndex)
        DropTempTables()
        If db.State = ConnectionState.Open Then
            db.Close()
        End If
    End Sub
    Private Sub frmGSTR_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf ValidateRemoteCertificate)
        If db.State = ConnectionState.Closed Then
            Dim lb As Boolean
            'Opens the connection to the MS Access database
            lb = Connect()
            If lb = True Then


            Else
                CreateTextFile("Errlog_Connection.txt", "No Database Connectivity !!! Try later !")
            End If

        End If

        mUrl_SaleInvoice = "https://api.karvygst.com/Save/GSTR1SalesInvoice"
        mUrl_GetSaleInvoice = "https://api.karvygst.com/GetData/SalesInvoice?transid="
        mUrl_SaleDelete = "http://api2.karvygst.com/Delete/GSTR1DeleteSalesInvoice"

        mUrl_SaleInvoiceAmended = "https://api2.karvygst.com/Save/GSTR1SalesInvoiceAmended"

        mUrl_SaleCdn = "https://api.karvygst.com/Save/GSTR1SalesCDN"
        mUrl_GetSaleCdn = "https://api.karvygst.com/GetData/SalesCDN?transid="
        mUrl_CdnDelete = "http://api2.karvygst.com/Delete/GSTR1DeleteSalesCDN"
        mUrl_SaleCdnAmended = "http://api2.karvygst.com/Save/GSTR1SalesCDNAmended"

        mUrl_SaleExport = "https://api.karvygst.com/Save/GSTR1SalesExportInvoice"
        mUrl_GetSaleExport = "https://api.karvygst.com/GetData/ExportSalesInvoice?transid="
        mUrl_ExportDelete = "https://api.karvygst.com/Delete/GSTR1DeleteSalesExportInvoice"
        mUrl_SaleExportAmended = "https://api.karvygst.com/Save/GSTR1SalesExportInvoiceAmended"

        Try
            Using dRead As OleDbDataReader = gda.GetRecords("select gstno from control")
                If dRead.HasRows Then
                    dRead.Read()
                    gGSTNo = dRead.Item("gstno")
                End If
                dRead.Close()
            End Using
        Catch ex As Exception
            CreateTextFile("GSTR1Errlog_Connection.txt", "No Database Connectivity !!! Try later !")
        End Try

        cmbHSN.SelectedItem = "8"
        PickDefaults(Me, cmbHSN, cmbHSN.SelectedIndex)

        PickMonth()
        PickDate()
        GridInvoice.Focus()

    End Sub

    ' A date in the file name may hold slashes, which would name folders; they become dashes.
    Private Sub CreateTextFile(ByVal lFileName As String, ByVal lErrMessage As String, Optional ByVal lFlag As String = "ErrLog")
        If Directory.Exists(My.Application.Info.DirectoryPath & "\" & lFlag) = False Then
            Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\" & lFlag)
        End If

        'Create a new file 
        File.WriteAllText(My.Application.Info.DirectoryPath & "\" & lFlag & "\" & lFileName.Replace("/", "-"), lErrMessage)
    End Sub
    Public Function CheckForInternetConnection() As Boolean

        Try
            Using client = New WebClient()
                Using stream = client.OpenRead("http://www.google.com")
                    Return True
                End Using
            End Using
        Catch
            Return False
        End Try
    End Function
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        If iFocus = 0 Then
            If gbGetSaleInvoice.Visible = True Then
                gbGetSaleInvoice.Visible = False
                rdB2C.Checked = True
                GridInvoice.Focus()
                Exit Sub
            ElseIf gbFind.Visible = True Then
                gbFind.Visible = False
                GridInvoice.Focus()
                Exit Sub
            End If
            ProgressBar1.Value = 0
            ShowHideMessage(False, "Generating Data Please wait...")
            If db.State = ConnectionState.Open Then
                db.Close()
            End If
            dtpFrom.Focus()
            iFocus = 1
        Else
            Me.Close()
        End If
    End Sub

    Private Sub FillDetails()
        Dim tblFillDetails As DataTable = Nothing, lDate As String = "01-Jan-2000"
        Dim lVno As Integer
        Dim lVtyp As String = ""

        Try
            If IsDBNull(GridInvoice.Item("vno", GridInvoice.CurrentRow.Index).Value) = False Then
                lVno = GridInvoice.Item("vno", GridInvoice.CurrentRow.Index).Value
                lVtyp = GridInvoice.Item("Vtype", GridInvoice.CurrentRow.Index).Value.ToString
                lDate = Format(CDate(GridInvoice.Item("invoiceDate", GridInvoice.CurrentRow.Index).Value.ToString), "dd-MMM-yyyy")
            End If

            mStrsql = "select G.HSNCode as hsnsac,G.GSTOn as taxablevalue,G.IGSTPer as igstRate," & _
                "G.IGSTAmt as igstAmount,G.CGSTPer as cgstRate,G.CGSTAmt as cgstAmount, " & _
                "G.SGSTPer as sgstRate,G.SGSTAmt as sgstAmount,G.TotQty as quantity," & _
                "G.GSTCessPer as cessRate,G.GSTCessAmt as cessAmount from zzTmpUploadGSTR1 G " & _
                " where G.vno=" & lVno & " and G.vtyp ='" & Replace(lVtyp, "'", "''") & "' and G.vdt=#" & lDate & "#"
            tblFillDetails = gda.GetDataTable(mStrsql)

            If tblFillDetails.Rows.Count < 5 Then
                For I As Integer = tblFillDetails.Rows.Count To 5
                    tblFillDetails.Rows.Add(tblFillDetails.NewRow())
                Next
            End If

            GridInvoiceDet.DataSource = tblFillDetails
            GridInvoiceDet.CurrentCell = GridInvoiceDet(0, 0)
            GetSaleInvTotal()
            InitGridInvoiceDet(GridInvoiceDet)

        Catch ex As Exception
            CreateTextFile("GSTR1Filldetails_Errlog.txt", ex.Message)
        Finally
            tblFillDetails = Nothing
        End Try

    End Sub
    Private Sub FillExport()
        Dim lquery As String = "", lAmended As String = ""
        Dim lcmpanytin As String = ""
        Try
            gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR1", 0)
        Catch ex As Exception

        End Try

        Try

            If ChkShowSaleAmend.Checked = True Then
                lAmended = " and sp1.IdResult = 'A' "
            ElseIf cmdShowAllExp.Checked = False And mAddInvoice = False Then
                lAmended = " and (sp1.IdResult = '' or sp1.IdResult = 'F')"
            End If

            If mAddInvoice = True Then
                lAmended = lAmended & " and (s.GSTvno in (" & mGSTvno & ") or A.altercode in (" & mGSTvno & ") or A.GSTNo in (" & mGSTvno & "))"
            End If
            lquery = " Select s.vdt,s.vtyp,s.vno,iif(isnull(a.altercode),'',a.altercode) as Altercode," &
                "iif(s.acno = -1,s.Narr1,a.Name) as PartyName, " _
                 & " a.statecode,a.GSTNo,iif(isnull(s.GSTvno),'',s.GSTvno) as GstVno," _
                 & "S.amt,s.amt01,s.taxamt,IdResult, " _
                 & " '" & Replace(gGSTNo, "'", "''") & "'  as processgstin,'" & Replace(gBranch, "'", "''") & "' as branchcode,Rem2,Rem1,s.Rem1dt " _
                 & " ,left(sg.hsncode," & cmbHSN.Text & ") as HsnCode,sg.cgstper,sg.sgstper,sg.igstper,sg.gston,sg.cgstamt,sg.sgstamt,sg.igstamt,sg.gstcessper,sg.gstcessamt,sg.TotQty,4 as Vno1,ae.appdt," _
                 & "s.mRefVdt,s.mRefvtype,s.mRefvno,s.GSTVnoParty,s.GSTVnoPartyDT,Sp1.TransId,sp1.UploadMsg,s.Localcent " _
                 & " into zzTmpUploadGSTR1 " _
                 & " from ((((Salepurchase1 s inner join Sp1Gst sg on s.vdt=sg.vdt " _
                 & " and s.vtyp=sg.vtype and s.vno=sg.vno) " _
                 & " inner join Sp1GstSumm Sp1 on s.vdt=sp1.vdt " _
                 & " and s.vtyp=sp1.vtype and s.vno=sp1.vno)  " _
                 & " inner join Acm a on s.acno=a.code and S.slcd = a.slcd) left join acmextra ae on a.code=ae.code and a.slcd=ae.slcd) " _
                 & " where s.vdt >= #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and s.vdt <= #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "#" _
                 & " and  (s.status is null or s.status <> 'C') and s.vtyp  in ('SE') and sp1.rcm = 'N'" & lAmended

            gda.InsertUpdateDeleteRecord(lquery, 0)



        Catch ex As Exception
            CreateTextFile("FillB@BSale_Errlog.txt", ex.Message)
            Exit Sub
        End Try

    End Sub
End Class
