' Uploads GSTR2 purchase records (B2B invoices, credit/debit notes and exports) to a remote web
' service and then reads the invoices the service rejected. The upload routine walks the invoice
' grid in batches of gBatch rows, builds a JSON body from zzTmpUploadGSTR for each batch, POSTs
' it, and records the returned transaction id in zzTmpUploadGSTR2 and then SP1GstSumm.
' Get_SaleInvoice then uses that id to GET the invalid records through GetRequest and marks each
' one failed with its validation error. DropTempTables removes the scratch objects afterwards, and
' the radio, check-box and key handlers refresh or tag the grids.
Imports System.Net
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography

Partial Public Class frmGSTR2
    Inherits System.Windows.Forms.Form

    Dim mFindText As String

    Private Sub UploadDataKARVY(ByVal lSaleType As String, Optional ByVal lStatusvno As String = "", Optional ByVal lAmendment As Boolean = False)
        Dim Success As Boolean
        Dim lFailedArray As JArray
        Dim jsonObj As JObject
        Dim json As String = ""
        Dim lDocIDs As String = ""
        Dim dt As New DataTable
        Dim dt1 As New DataTable
        Dim lBatchCounter As Integer = gBatch
        Dim lListKey As String = ""

        Dim mUrl As String = ""
        Application.DoEvents()
        Try
            ' A missing connection is only logged; the upload still goes ahead.
            If CheckForInternetConnection() = False Then
                CreateTextFile("GSTR2SaleInv.txt", "No Internet Connection", "ErrLog")
            End If
        Catch ex As Exception
        End Try
        'prepare the url in case of vouchertype
        If lSaleType = "B2BR" Or lSaleType = "B2BUR" Then
            lListKey = "purchaseinvoicelist"
            mUrl = mUrl_PurInvoice

        ElseIf lSaleType = "CDN" Then

            lListKey = "purchasecdnlist"
            mUrl = mUrl_PurCdn
        Else
            mUrl = mUrl_PurExport
        End If

        Dim TotalCnt As Integer

        ' The row count comes from the total label, not from the grid, so the loop trusts that
        ' label to match GridInvoice.
        TotalCnt = Val(lblTotalRec.Text)

        If TotalCnt = 0 Then
            Exit Sub
        End If

        ShowHideMessage(True, "Uploading data please wait !!!")
        ProgressBar1.Visible = True
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = TotalCnt
        Try
            Dim I As Integer
            For I = 0 To TotalCnt - 1
                ProgressBar1.Value += 1
                ' Single quotes are doubled so that each invoice number stays one SQL string
                ' literal inside the IN list.
                lDocIDs += "'" & Replace(GridInvoice.Rows(I).Cells("invoiceNo").Value.ToString, "'", "''") & "',"


                If lDocIDs <> "" And (I = lBatchCounter - 1 Or TotalCnt = I + 1) Then
                    'DO UPLOADING
                    Try
                        ' The scratch table is dropped before each batch so that the rows for this
                        ' batch are the only ones serialized below.
                        gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR")
                    Catch ex As Exception

                    End Try
                    ' Removes the trailing comma, so "'A','B'," becomes "'A','B'".
                    lDocIDs = lDocIDs.Substring(0, Len(lDocIDs) - 1)


                    ' In "show all" mode, rows already uploaded are re-sent, so their earlier
                    ' status, transaction id and message are cleared first in both tables.
                    If ChkShowAllSale.Checked Or chkShowAllCDN.Checked Or chkShowAllExp.Checked Then

                        gda.InsertUpdateDeleteRecord("update zzTmpUploadGSTR2 set IDResult ='', TransId=0 ,uploadmsg=''  where GSTVnoParty in (" & lDocIDs & ")")
                        gda.InsertUpdateDeleteRecord("update s set s.IDResult = z.IDResult,s.TransId = z.TransId,s.uploadmsg = z.uploadmsg from SP1GstSumm S  inner join zzTmpUploadGSTR2 z  on (s.Vdt = z.Vdt and S.vtype = z.Vtyp and S.Vno = z.vno)  where s.vdt >= '" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "' and s.vdt <= '" & Format(dtpTo.Value, "dd-MMM-yyyy") & "' and z.GSTVnoParty in (" & lDocIDs & ")")

                    End If

                    'Create Purchase Invoices Json data 
                    Success = GSTR2InvoiceData_Karvy(Format(dtpFrom.Value, "dd-MMM-yyyy"), Format(dtpTo.Value, "dd-MMM-yyyy"), lDocIDs, lSaleType, mHSNno, rdvdt.Checked)

                    ' The JSON is built and posted only when the data-building call reports
                    ' success; otherwise the batch is skipped and the counters still advance.
                    If Success = True Then
                        dt = gda.GetDataTable("select * from zzTmpUploadGSTR ")
                        json = JsonConvert.SerializeObject(dt)

                        If dt.Rows.Count > 0 Then

                            ' Wraps the serialized row array as an object whose single property is
                            ' the list key, for example {"purchaseinvoicelist":[...]}.
                            json = "{""" & lListKey & """:" & json & "}"

                            ' Waits 1.5 seconds before each POST, so batches reach the service at
                            ' least that far apart.
                            Threading.Thread.Sleep(1500)

                            mStrResponse = methodRequest(mUrl, json, "POST", lSaleType)
                            CreateTextFile2("PurchaseDet_" & Replace(Date.Now, ":", ".") & ".txt", mStrResponse & json, "ErrLog")


                            ' A True result here means the response carried an error status. The
                            ' routine logs it and leaves; Finally still runs, but DropTempTables
                            ' after the Try block is skipped.
                            Success = CheckStatusErr()
                            If (Success) Then
                                CreateTextFile("PurInv_Errlog" & mStatusCode.ToString & ".txt", mStrResponse, "ErrLog")
                                ProgressBar1.Value = 0
                                ProgressBar1.Visible = False
                                Exit Sub
                            End If
                            ' Marks the grid rows of this batch as sent, from the batch's first
                            ' row index to I. With gBatch 50, the second batch passes 50 and 99.
                            MarkSent(GridInvoice, lBatchCounter - gBatch, I)

                            jsonObj = JObject.Parse(mStrResponse)

                            ' Without a transid in the response, no status is written and no
                            ' invalid-record lookup is made for this batch.
                            Dim lTransID As JValue = jsonObj.GetValue("transid")
                            If Not lTransID Is Nothing Then

                                Dim lTransIdNo As Integer = lTransID.ToObject(Of Integer)()
                                ' 'P' plus the transaction id is stored against the batch's rows,
                                ' then copied to SP1GstSumm by joining on date, voucher type and
                                ' number within the selected date range.
                                gda.InsertUpdateDeleteRecord("update zzTmpUploadGSTR2 set IDResult ='P', TransId=" & lTransIdNo.ToString & " where GSTVnoParty in (" & lDocIDs & ")")
                                gda.InsertUpdateDeleteRecord("update s set s.IDResult =z.IDResult, s.TransId = z.TransId from SP1GstSumm S  inner join zzTmpUploadGSTR2 Z  on (s.Vdt = z.Vdt and S.vtype = z.Vtyp and S.Vno = z.vno)  where s.vdt >= '" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "' and s.vdt <= '" & Format(dtpTo.Value, "dd-MMM-yyyy") & "'  and z.GSTVnoParty in (" & lDocIDs & ")")

                                ' Fetches this transaction's invalid records, which overwrite 'P'
                                ' with 'F' for the rejected invoices.
                                Get_SaleInvoice(lTransID, lSaleType)
                            End If

                        End If


                        If lSaleType = "CDN" Then
                            ' Any note without a reference invoice number is marked failed. This
                            ' update is not limited to the current batch, so every such row in
                            ' zzTmpUploadGSTR2 is marked on each batch.
                            gda.InsertUpdateDeleteRecord("update zzTmpUploadGSTR2 set IDResult ='F', TransId=0,uploadmsg='Invoice Reff Mandatory' where (RefGstVno ='' or RefGstVno is null)")
                            gda.InsertUpdateDeleteRecord("update s set s.IDResult =z.IDResult, s.TransId = z.TransId,s.uploadmsg=z.uploadmsg from SP1GstSumm S  inner join zzTmpUploadGSTR2 Z  on (s.Vdt = z.Vdt and S.vtype = z.Vtyp and S.Vno = z.vno)  where s.vdt >= '" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "' and s.vdt <= '" & Format(dtpTo.Value, "dd-MMM-yyyy") & "'  and (z.RefGstVno ='' or z.RefGstVno is null)")
                        End If
                    End If
                    lDocIDs = ""
                    lBatchCounter += gBatch
                End If

            Next

        Catch se As SqlClient.SqlException
            Dim index As Integer = 0
            ' Takes the last space-separated token of the stack trace, which is the line number
            ' when the trace carries one; otherwise the logged line falls back to 0.
            Dim parsed As Boolean = Int32.TryParse(se.StackTrace.Substring(se.StackTrace.LastIndexOf(" "c)), index)
            If parsed Then
            Else
                index = 0
            End If
            ' Colons in the timestamp are replaced because they are not allowed in Windows file
            ' names.
            CreateTextFile("GSTR2PurInvSQL_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", se.Message & vbCrLf & " ErrorLine " & index, "ErrLog")
        Catch ioex As IOException
            Dim index As Integer = 0
            Dim parsed As Boolean = Int32.TryParse(ioex.StackTrace.Substring(ioex.StackTrace.LastIndexOf(" "c)), index)
            If parsed Then
            Else
                index = 0
            End If
            CreateTextFile("GSTR2PurInvIO_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ioex.Message & vbCrLf & " ErrorLine " & index, "ErrLog")
        Catch ex As Exception
            Dim index As Integer = 0
            Dim parsed As Boolean = Int32.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), index)
            If parsed Then

            Else
                index = 0
            End If
            CreateTextFile("GSTR2PurInv_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbCrLf & " ErrorLine " & index, "ErrLog")

        Finally
            dt = Nothing
            lFailedArray = Nothing
            jsonObj = Nothing
            ' Runs on success, on error and on the early exit, so the message and progress bar are
            ' always reset.
            ShowHideMessage(False, "Generating Data Please wait...")
            Me.ProgressBar1.Value = 0
            ProgressBar1.Visible = False
        End Try
        DropTempTables()
    End Sub


    ''' <summary>
    ''' Sends an authenticated GET with credentials in custom headers and returns the response body
    ''' as text. An HTTP error that carries a response body returns that body instead of throwing,
    ''' so callers can still parse the service's error JSON.
    ''' </summary>
    Public Function GetRequest(ByVal URI As String) As String
        Dim lresult As String = ""
        Try

            Dim oRequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(URI)
            oRequest.Method = "GET"
            oRequest.ContentType = "application/json"

            oRequest.Headers.Add("clientid", "YOUR_CLIENT_ID")
            oRequest.Headers.Add("clientsecret", "YOUR_CLIENT_SECRET")
            oRequest.Headers.Add("emailid", gUserID)
            oRequest.Headers.Add("password", gPassword)
            oRequest.Headers.Add("type", "Magic")
            Using oResponse As System.Net.WebResponse = oRequest.GetResponse()
                Dim reader As New StreamReader(oResponse.GetResponseStream)
                lresult = reader.ReadToEnd().Trim()
                reader.Close()
            End Using
            Return lresult.Trim
        Catch webex As WebException
            ' With no response at all, such as a connection failure, the WebException is rethrown
            ' to the caller.
            If webex.Response Is Nothing Then Throw

            Dim httpResponse As HttpWebResponse = TryCast(webex.Response, HttpWebResponse)

            Dim reader As New StreamReader(webex.Response.GetResponseStream())

            lresult = reader.ReadToEnd()
            reader.Close()
            Return lresult
        Catch ex As Exception
            ' Other failures return whatever was read plus the message. That text is not JSON, so
            ' Get_SaleInvoice's parse fails and its handler logs the error.
            Return lresult & " Message :" & ex.Message

        End Try
    End Function

    ''' <summary>
    ''' Asks the service for the invalid records of transaction lTrnId and marks each listed invoice
    ''' 'F' with its validation error, first in zzTmpUploadGSTR2 and then in SP1GstSumm. For any
    ''' flag other than the four handled types, the URL stays empty.
    ''' </summary>
    Private Sub Get_SaleInvoice(ByVal lTrnId As Integer, ByVal lFlag As String)
        Dim lFailedArray As JArray
        Dim jsonObj As JObject
        Dim lInvoiceNo As String = ""
        Dim lErrrMsg As String = ""
        Dim str As String = ""
        Dim mURL As String = ""

        If lFlag = "B2BR" Or lFlag = "B2BUR" Then
            mURL = mUrl_GetPurInvoice & lTrnId.ToString & "&=&type=Invalid"
        ElseIf lFlag = "CDN" Then
            mURL = mUrl_GetPurCdn & lTrnId.ToString & "&=&type=Invalid"

        ElseIf lFlag = "EXPORT" Then
            mURL = mUrl_GetPurExport & lTrnId.ToString & "&=&type=Invalid"
        End If
        Try
            mStrResponse = GetRequest(mURL)

            jsonObj = JObject.Parse(mStrResponse)
            ' The rejected records are expected under the "table" property of the response.
            lFailedArray = CType(jsonObj.GetValue("table"), JArray)
            If lFailedArray.Count > 0 Then
                If Not lFailedArray Is Nothing Then

                    'Save Data History 
                    mdt = JsonConvert.DeserializeObject(Of System.Data.DataTable)(lFailedArray.ToString)
                    If mdt.Rows.Count > 0 Then
                        Dim CurrentRow As Integer = 0
                        For CurrentRow = 0 To mdt.Rows.Count - 1
                            ' The whole failed array is logged once per row. B2BUR has no log
                            ' branch, so its rejects are written to the tables only.
                            If lFlag = "B2BR" Then
                                CreateTextFile("GSTR2Failed_Invoices_" & lTrnId.ToString & ".txt", lFailedArray.ToString, lFlag)
                            ElseIf lFlag = "CDN" Then
                                CreateTextFile("GSTR2Failed_CDN_" & lTrnId.ToString & ".txt", lFailedArray.ToString, lFlag)
                            ElseIf lFlag = "EXPORT" Then
                                CreateTextFile("GSTR2Failed_Export_" & lTrnId.ToString & ".txt", lFailedArray.ToString, lFlag)

                            End If


                            ' Credit/debit notes are matched on the revised note number; all other
                            ' types are matched on the invoice number.
                            If lFlag = "CDN" Then
                                lInvoiceNo = mdt.Rows(CurrentRow)("reviseddcnoteno")
                                lErrrMsg = mdt.Rows(CurrentRow)("validationerror")

                            Else
                                lInvoiceNo = mdt.Rows(CurrentRow)("invoiceno")
                                lErrrMsg = mdt.Rows(CurrentRow)("validationerror")
                            End If

                            ' The error text and invoice number are quote-escaped before being
                            ' embedded, because the validation message can contain apostrophes.
                            str = "update zzTmpUploadGSTR2 set IDResult='F' ,UploadMsg= '" & Replace(lErrrMsg, "'", "''") & "' where GSTVnoParty in ('" & Replace(lInvoiceNo, "'", "''") & "')"
                            gda.InsertUpdateDeleteRecord(str)

                            str = "update S set s.IDResult=z.IDResult,s.UploadMsg=z.UploadMsg from SP1GstSumm S with (nolock) " & _
                                    "  inner join zzTmpUploadGSTR2 z with(nolock) on (s.Vdt = z.Vdt and S.vtype = z.Vtyp and S.Vno = z.vno)  " & _
                                    " where  s.vdt >= '" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "' and s.vdt <= '" & Format(dtpTo.Value, "dd-MMM-yyyy") & "'  and z.GSTVnoParty in ('" & Replace(lInvoiceNo, "'", "''") & "') "
                            gda.InsertUpdateDeleteRecord(str)

                        Next
                    End If
                End If
            End If

        Catch ex As Exception
            CreateTextFile("Get" & lFlag & "_Errlog" & mStatusCode.ToString & ".txt", ex.Message, "ErrLog")
        End Try
    End Sub

    ''' <summary>
    ''' Each object is dropped in its own Try, so a missing object does not stop the remaining
    ''' drops.
    ''' </summary>
    Private Sub DropTempTables()
        ' Drops Temp Tables - PI GSTR2

        Try
            gda.InsertUpdateDeleteRecord("drop procedure [ResultGSTR2]")
        Catch ex As Exception

        End Try

        Try
            gda.InsertUpdateDeleteRecord("drop type [GSTR2Type]")
        Catch ex As Exception

        End Try

        Try
            gda.InsertUpdateDeleteRecord("drop table zzTmpGSTR2Result")
        Catch ex As Exception

        End Try


        Try
            gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR")
        Catch ex As Exception

        End Try

        Try
            gda.InsertUpdateDeleteRecord("drop table zzTmpUploadItemsGSTR2")
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Shared handler for seven view/status radio buttons. CheckedChanged is raised both for the
    ''' button losing the check and for the one gaining it, so btnOk_Click reloads for each.
    ''' </summary>
    Private Sub rdB2BR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdB2BR.CheckedChanged, rdCdnView.CheckedChanged, rdB2BUR.CheckedChanged, rdCdnStatus.CheckedChanged, rdIMPGStatus.CheckedChanged, rdPurchaseStatus.CheckedChanged, rdIMPGView.CheckedChanged
        Dim lRadio As RadioButton = DirectCast(sender, RadioButton)
        If lRadio.Name = "rdB2BR" Then
            Label24.Visible = True
            Label24.Text = "F3 For Update Invoice No."
        ElseIf lRadio.Name = "rdCdnView" Then
            Label24.Visible = True
            Label24.Text = "F3 For Update Pur. Ref. No."
        Else
            Label24.Visible = False

        End If

        ' Clears the "show all" boxes so that a later upload does not reset the statuses of
        ' earlier rows.
        mGSTvno = ""
        mAddInvoice = False
        ChkShowAllSale.Checked = False
        chkShowAllCDN.Checked = False
        chkShowAllExp.Checked = False
        Call btnOk_Click(Nothing, Nothing)
    End Sub

    Private Sub chkTagAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTagAll.CheckedChanged
        ' Tagging stops at the first row whose invoice number is DBNull, so rows after it stay as
        ' they were. Untagging clears every row.
        If (Me.chkTagAll.Checked) Then
            For Each row As DataGridViewRow In Me.grid_SaleInvoice.Rows
                If IsDBNull(Me.grid_SaleInvoice.Item("invoiceNo", row.Index).Value) Then
                    Exit Sub
                Else
                    DirectCast(row.Cells("Tag"), DataGridViewCheckBoxCell).Value = True
                End If
            Next
        Else
            For Each row As DataGridViewRow In Me.grid_SaleInvoice.Rows
                DirectCast(row.Cells("Tag"), DataGridViewCheckBoxCell).Value = False
            Next
        End If
    End Sub

    Private Sub grid_SaleInvoice_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grid_SaleInvoice.CellContentClick
        FillInvalidPurInvSummary()

    End Sub

    ''' <summary>
    ''' The Up and Down keys are taken over so the selection moves to column 0 of the adjacent row
    ''' and the invalid-record summary refreshes for that row.
    ''' </summary>
    Private Sub grid_SaleInvoice_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grid_SaleInvoice.KeyDown

        If e.KeyCode = Keys.Down Then
            ' Suppressing the key stops the grid's own navigation, which would otherwise move the
            ' selection a second time.
            e.SuppressKeyPress = True
            If grid_SaleInvoice.CurrentRow.Index < grid_SaleInvoice.RowCount - 1 Then
                grid_SaleInvoice.CurrentCell = grid_SaleInvoice(0, grid_SaleInvoice.CurrentRow.Index + 1)
            End If
            grid_SaleInvoice_CellContentClick(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.Up Then
            e.SuppressKeyPress = True
            If grid_SaleInvoice.CurrentRow.Index > 0 Then
                grid_SaleInvoice.CurrentCell = grid_SaleInvoice(0, grid_SaleInvoice.CurrentRow.Index - 1)
            End If
            grid_SaleInvoice_CellContentClick(Nothing, Nothing)
        End If


    End Sub
End Class
