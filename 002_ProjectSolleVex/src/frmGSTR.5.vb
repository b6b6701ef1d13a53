Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Web.Script.Serialization
Imports System.Net.Mail

Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form

    'SaleInvoicegstr
    Private Sub UploadDataKARVY_Failed(ByVal lSaleType As String, Optional ByVal lStatusvno As String = "",
                                       Optional ByVal lAmendment As Boolean = False)
        Dim lResult As Boolean
        Dim lReqArray As JArray
        Dim lRespObject As JObject
        Dim lReqstring As String = ""

        Dim lVno As String = ""
        Dim lType As String = ""
        Dim lHead As String = ""
        Dim lGSTVNO As String = ""


        Dim lTransid As JValue
        Dim lTransidNo As Long

        Dim lDt As DataTable = New DataTable()
        Dim lDtHeading As DataTable = New DataTable()

        Dim J As Integer
        Dim lBatch As Integer
        lBatch = gBatch

        Dim lSaleCategory As String
        lSaleCategory = ""

        Application.DoEvents()

        Try
            If CheckForInternetConnection() = False Then
                CreateTextFile("GSTR1SaleInv.txt", "No Internet Connection", "ErrLog")
            End If
        Catch ex As Exception

        End Try


        Dim lUrl As String

        If lSaleType = "B2B" Or lSaleType = "B2C" Then
            lSaleCategory = "salesinvoicelist"
            lUrl = mUrl_SaleInvoice
        ElseIf lSaleType = "CDN" Then
            lSaleCategory = "salescdnlist"
            lUrl = mUrl_SaleCdn
        Else
            lSaleCategory = "exportinvlist"
            lUrl = mUrl_SaleExport
        End If

        Dim lMaxRows As Integer
        lMaxRows = grid_SaleInvoice.RowCount

        If lMaxRows = 0 Then Exit Sub


        ShowHideMessage(True, "Uploading data please wait !!!")
        ProgressBar1.Visible = True
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = lMaxRows

        Try
            For J = 0 To grid_SaleInvoice.RowCount - 1

                ProgressBar1.Value = ProgressBar1.Value + 1
                If grid_SaleInvoice.Item("Tag", J).Value = True Then

                    lVno = lVno & "'" & Replace(grid_SaleInvoice.Item("invoiceNo", J).Value.ToString, "'", "''") & "',"

                End If
                If lVno <> "" And (lBatch = J + 1 Or lMaxRows = J + 1) Then
                    Try
                        gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR")

                    Catch ex As Exception

                    End Try

                    lVno = lVno.Substring(0, Len(lVno) - 1)

                    lResult = GSTRInvoiceDataKARVY(Format(dtpFrom.Value, "dd-MMM-yyyy"),
                                                   Format(dtpTo.Value, "dd-MMM-yyyy"), lVno, lSaleType, mHSNno, lAmendment)

                    If lResult = True Then
                        lDt = gda.GetDataTable("select   *  from zzTmpUploadGSTR")
                        lReqstring = JsonConvert.SerializeObject(lDt)

                        If lDt.Rows.Count > 0 Then

                            lReqstring = "{""" & lSaleCategory & """:" & lReqstring & "}"

                            System.Threading.Thread.Sleep(2000)
                            mStrResponse = methodRequest(lUrl, lReqstring, "POST", lSaleType)
                            CreateTextFile1("SaleDet_" & Replace(Date.Now, ":", ".") & ".txt", mStrResponse & lReqstring, "ErrLog")

                            If CheckStatusErr() = True Then
                                CreateTextFile("SaleInv_Errlog" & mStatusCode.ToString & ".txt", mStrResponse, "ErrLog")

                                ProgressBar1.Value = 0
                                ProgressBar1.Visible = False
                                Exit Sub
                            End If

                            MarkSent(grid_SaleInvoice, lBatch - gBatch, J, True)

                            lRespObject = JObject.Parse(mStrResponse)
                            lTransid = lRespObject.GetValue("transid")

                            If (Not lTransid Is Nothing) Then
                                If Long.TryParse(lTransid.ToString, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, lTransidNo) Then
                                    gda.InsertUpdateDeleteRecord("update SP1GstSumm GS  inner join Salepurchase1 s1 on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)  set IDResult ='P', TransId=" & lTransidNo.ToString(Globalization.CultureInfo.InvariantCulture) &
                                                        " where Gs.vdt between #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "# and s1.GSTvno in(" & lVno & ")")
                                Else
                                    CreateTextFile("SaleInv_Errlog_Transid.txt", mStrResponse, "ErrLog")
                                End If

                                Get_SaleInvoice(lTransid, lSaleType)
                            End If
                        End If
                    End If
                    lVno = ""
                End If
                If lBatch = J + 1 Then lBatch = lBatch + gBatch
            Next

        Catch ex As SqlException
            Dim lErrLine As Integer = 0
            If Integer.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), lErrLine) Then
            Else
                CreateTextFile("GSTR1SaleInvSQL_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbCrLf & " ErrorLine " & lErrLine, "ErrLog")

            End If
            CreateTextFile("GSTR1SaleInvSQL_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbCrLf & " ErrorLine " & lErrLine, "ErrLog")

        Catch ex As IO.IOException

            Dim lErrLine As Integer = 0
            If Integer.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), lErrLine) Then
            Else
                lErrLine = 0
            End If
            CreateTextFile("GSTR1SaleInvIO_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbCrLf & " ErrorLine " & lErrLine, "ErrLog")

        Catch ex As Exception
            Dim lErrLine As Integer = 0
            If Integer.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), lErrLine) Then
            Else
                lErrLine = 0
            End If
            CreateTextFile("GSTR1SaleInv_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbCrLf & " ErrorLine " & lErrLine, "ErrLog")

        Finally
            lDt = Nothing
            lReqArray = Nothing
            lRespObject = Nothing

            ShowHideMessage(False, "Generating Data Please wait...")
            ProgressBar1.Value = 0
            ProgressBar1.Visible = False
        End Try

        DropTempTables()
    End Sub

    Public Function methodRequest(ByVal url As String, ByVal reqString As String,
                                   Optional ByVal lReqMethod As String = "POST", Optional ByVal lSaleType As String = "") As String


        Dim request = DirectCast(WebRequest.Create(url), HttpWebRequest)
        request.Method = lReqMethod
        request.ContentType = "application/json"

        request.Headers.Add("clientid", "YOUR_CLIENT_ID")
        request.Headers.Add("clientsecret", "YOUR_CLIENT_SECRET")
        request.Headers.Add("emailid", gUserID)
        request.Headers.Add("password", gPassword)
        request.Headers.Add("type", "Magic")
        request.UserAgent = "Mozilla/5.0 (Windows NT 6.1; WOW64) AppleWebKit/537.36 (KHTML, like Gecko) Chrome/43.0.2357.134 Safari/537.36"

        request.KeepAlive = True
        request.Timeout = 500000
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(reqString)
        request.ContentLength = bytes.Length

        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Using requestStream = request.GetRequestStream
            requestStream.Write(bytes, 0, bytes.Length)
        End Using

        If IsDBNull(request) Then Throw New ArgumentNullException("request")

        Try
            Using response = DirectCast(request.GetResponse(), HttpWebResponse)
                mStatusCode = response.StatusCode 'EXTRACTs Status Code

                Dim reader As New StreamReader(response.GetResponseStream)
                Try
                    mStrResponse = reader.ReadToEnd
                Catch ex As Exception
                    Throw
                Finally
                    reader.Close()
                End Try
            End Using
        Catch ex As WebException
            If ex.Response Is Nothing Then Throw
            mStatusCode = DirectCast(ex.Response, HttpWebResponse).StatusCode

            Dim reader As New StreamReader(ex.Response.GetResponseStream)
            Try
                mStrResponse = reader.ReadToEnd
            Catch exx As Exception
                Throw
            Finally
                reader.Close()
            End Try

        End Try
        Return mStrResponse

    End Function

    Private Function CreateJson(ByVal dt As DataTable) As String
        Dim serializer As JavaScriptSerializer = New JavaScriptSerializer()
        Dim lRow As Dictionary(Of String, Object)
        Dim rowsList As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))()
        serializer.MaxJsonLength = "2147483647"

        For Each dr As DataRow In dt.Rows
            lRow = New Dictionary(Of String, Object)()
            For Each col As DataColumn In dt.Columns
                lRow.Add(col.ColumnName, dr(col))
            Next
            rowsList.Add(lRow)
        Next
        Return serializer.Serialize(rowsList)
    End Function

    Public Function CheckStatusErr() As Boolean
        Select Case mStatusCode
            Case Net.HttpStatusCode.BadRequest
                Return True
            Case Net.HttpStatusCode.Unauthorized
                Return True
            Case Net.HttpStatusCode.Forbidden
                Return True
            Case Net.HttpStatusCode.NotFound
                Return True
            Case Net.HttpStatusCode.MethodNotAllowed
                Return True
            Case Net.HttpStatusCode.PreconditionFailed
                Return True

        End Select
        If mStatusCode > 400 Then Return True
    End Function

    'Sale Invoice Grid
    Private Sub GridInvoice_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridInvoice.CellClick
        FillDetails()
    End Sub

    Private Sub GridInvoice_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridInvoice.KeyDown
        If e.KeyCode = Keys.Down Then
            e.SuppressKeyPress = True
            If GridInvoice.CurrentRow.Index < (GridInvoice.RowCount - 1) Then
                GridInvoice.CurrentCell = GridInvoice(0, GridInvoice.CurrentRow.Index + 1)
            End If
            GridInvoice_CellClick(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.Up Then
            e.SuppressKeyPress = True
            If GridInvoice.CurrentRow.Index > 0 Then
                GridInvoice.CurrentCell = GridInvoice(0, GridInvoice.CurrentRow.Index - 1)
            End If
            GridInvoice_CellClick(Nothing, Nothing)

        ElseIf e.KeyCode = Keys.F1 Then

            gbFind.Width = 683
            gbFind.Height = 74
            gbFind.Location = New Point(164, 210)

            gbFind.Visible = True
            txtFind.Focus()
            mFindNext = False
        End If
    End Sub

    Private Sub btnUpload_Click(sender As Object, e As EventArgs) Handles btnUpload.Click

        If GridInvoice.CurrentRow Is Nothing Then Exit Sub
        If IsDBNull(GridInvoice.Item("invoiceNo", GridInvoice.CurrentRow.Index).Value) Then Exit Sub

        btnUpload.Cursor = Cursors.WaitCursor

        Dim lShowSaleAmend As Boolean = False

        If rdB2C.Checked = True Then
            If ChkShowSaleAmend.Checked = True Then lShowSaleAmend = True Else lShowSaleAmend = False

            UploadDataKARVY("B2C", "", lShowSaleAmend)
        ElseIf rdB2B.Checked = True Then
            If ChkShowSaleAmend.Checked = True Then lShowSaleAmend = True Else lShowSaleAmend = False
            UploadDataKARVY("B2B", "", lShowSaleAmend)

        ElseIf rdCdnView.Checked = True Then
            If chkShowCDNAmend.Checked = True Then lShowSaleAmend = True Else lShowSaleAmend = False
            UploadDataKARVY("CDN", "", lShowSaleAmend)

        ElseIf rdExportView.Checked = True Then
            If chkShowExpAmend.Checked = True Then lShowSaleAmend = True Else lShowSaleAmend = False
            UploadDataKARVY("EXPORT", "", lShowSaleAmend)
        End If

        btnUpload.Cursor = Cursors.Default
    End Sub

    Private Sub btnCreateExcel_Click(sender As Object, e As EventArgs) Handles btnCreateExcel.Click
        btnCreateExcel.Cursor = Cursors.WaitCursor

        If GridInvoice.RowCount > 0 AndAlso Not IsDBNull(GridInvoice.Item(1, 0).Value) Then

            ShowHideMessage(True, "Generating Data Please wait...")
            If rdB2B.Checked = True Or rdB2C.Checked = True Then
                ExcelB2BorB2C()
            ElseIf rdCdnView.Checked = True Then
                ExcelCNDN()
            End If
            ShowHideMessage(False, "Generating Data Please wait...")
        End If
        btnCreateExcel.Cursor = Cursors.Default
    End Sub

End Class
