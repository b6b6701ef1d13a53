' Uploads the tagged invoices in GridInv to an e-way bill web service in batches of up to 100 grid
' rows and records the outcome. UploadData collects each batch's invoice numbers and has
' EwayBillsJson prepare them. It then reads the invoices and their items back from zzTmpEwayJson
' and zzTmpEwayJsonItems and builds one JSON payload per batch by hand. methodRequest posts the
' payload and leaves the status and body in mStatusCode and mStrResponse, which CheckStatusErr and
' UploadData read afterwards, so the post must come before either is checked. A successful reply
' goes through a table-valued parameter into zzTmpEwayBillResult, which SaveTransportDetails joins
' against the sales tables to write eWayBillDet and eWayBillSumm rows, and the temporary database
' objects are dropped again when the upload ends.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Web.Script.Serialization
Imports System.Data.SqlClient
Imports System.Data
Imports System.IO
Imports System.Net
Partial Public Class frmEWAYBILLS
    Inherits System.Windows.Forms.Form

#Region "Declaration"

#End Region

#Region "Add Code"
    ''' <summary>
    ''' Walks every grid row once and flushes a batch when the row count reaches lBcnt or the last
    ''' row. With 250 rows the batches end at i = 99, 199 and 249, while lBcnt is 100, 200 and 300
    ''' at those points. Any exception ends the whole run, so later batches are not sent.
    ''' </summary>
    Private Sub UploadData()
        Dim lContinue As Boolean

        Dim lInvoiceJson As String = ""
        Dim lItemsJson As String = ""

        Dim lArrJson As New JArray()
        Dim lResponceJson As New JObject()

        Dim lDt As New DataTable
        Dim lDtItems As New DataTable

        Dim lInvoiceDetails As String = ""
        Dim lItemdetails As String = ""

        Dim lGSTvNo As String = ""
        Dim lGSTvNo_new As String = ""
        Dim lGSTvNos As String = ""

        'BatchSize
        gEWAYBatch = 100
        ' lBcnt holds the row count at which the current batch closes, and it advances by
        ' gEWAYBatch after each boundary.
        Dim lBcnt As Integer = gEWAYBatch

        Dim lSupplyType As String = cmbSupplyType.SelectedValue.ToString()
        Dim i As Integer
        Dim TotalRow As Integer
        Application.DoEvents()
        TotalRow = GridInv.RowCount

        If TotalRow = 0 Then Exit Sub
        Call ShowHideMessage(True, "Uploading Eway Bills please wait !!!")

        ProgressBar1.Visible = True
        ProgressBar1.Minimum = 0
        ' The bar steps once per grid row, tagged or not, so its maximum is the total row count.
        ProgressBar1.Maximum = TotalRow

        Try
            For i = 0 To GridInv.RowCount - 1
                ProgressBar1.Value = ProgressBar1.Value + 1
                If GridInv.Item("Tag", i).Value = True Then
                    ' Tagged invoice numbers build up as a quoted, comma-separated list such as
                    ' 'A1','A2', and the trailing comma is cut before the list is passed on.
                    lGSTvNos = lGSTvNos & "'" & GridInv.Item("invoiceNo", i).Value.ToString() & "',"
                End If

                If lGSTvNos <> "" And (lBcnt = i + 1 Or TotalRow = i + 1) Then

                    Try
                        ' The temporary tables are dropped first so that rows from an earlier
                        ' batch are not read back. Errors are ignored because the tables may not
                        ' exist yet.
                        gda.InsertUpdateDeleteRecord("drop table zzTmpEwayJson", 0)
                    Catch ex As Exception

                    End Try

                    Try
                        gda.InsertUpdateDeleteRecord("drop table zzTmpEwayJsonItems", 0)
                    Catch ex As Exception

                    End Try

                    lGSTvNos = lGSTvNos.Substring(0, Len(lGSTvNos) - 1)


                    ' Dates are passed as dd-MMM-yyyy text, and the temporary tables are read only
                    ' when EwayBillsJson returns True.
                    lContinue = EwayBillsJson(Format(dtpFrom.Value, "dd-MMM-yyyy"), Format(dtpTo.Value, "dd-MMM-yyyy"), lGSTvNos)
                    lInvoiceDetails = String.Empty
                    If lContinue Then

                        lDt = gda.GetDataTable("select * from zzTmpEwayJson ")
                        ' Serializing a DataTable yields a JSON array with one object per row, so
                        ' each invoice becomes one JObject in lArrJson.
                        lInvoiceJson = JsonConvert.SerializeObject(lDt)

                        lArrJson = JArray.Parse(lInvoiceJson)
                        lInvoiceJson = String.Empty
                        lDt.Dispose()
                        'Only Invoice Ends

                        'Invoice and Items Start
                        For j As Integer = 0 To lArrJson.Count - 1
                            lGSTvNo_new = lArrJson(j)("inum").ToString()
                            ' The invoice's inum selects its item rows, with quotes doubled to
                            ' keep the SQL literal intact. GSTvno is then removed so it does not
                            ' appear inside the item objects.
                            lDtItems = gda.GetDataTable("select * from zzTmpEwayJsonItems where GSTvno ='" & lGSTvNo_new.Replace("'", "''") & "'")
                            lDtItems.Columns.Remove("GSTvno")
                            lInvoiceJson = JsonConvert.SerializeObject(lArrJson(j))
                            lItemsJson = JsonConvert.SerializeObject(lDtItems)

                            If lGSTvNo_new <> "" And lItemsJson <> "" Then
                                ' Splices the items into the invoice object by cutting off its
                                ' closing brace and appending the items plus "},". For example,
                                ' {"inum":"A1"} becomes {"inum":"A1","items":[...]},.
                                lInvoiceDetails = lInvoiceDetails & lInvoiceJson
                                lInvoiceDetails = Microsoft.VisualBasic.Left(lInvoiceDetails, Len(lInvoiceDetails) - 1)
                                lInvoiceDetails = lInvoiceDetails & ",""items"":" & lItemsJson & "},"
                            End If

                            lDtItems.Dispose()
                            lInvoiceJson = ""
                            lItemsJson = ""
                            lGSTvNo_new = ""
                        Next
                        'Invoice and Items Ends

                        If lInvoiceDetails <> "" Then
                            ' Dropping the last two characters removes the final "}," and the
                            ' wrapper adds "}]}" back. For example, "{a},{b}," becomes
                            ' {"gstin":"...","invoices":[{a},{b}]}.
                            lInvoiceDetails = lInvoiceDetails.Substring(0, lInvoiceDetails.Length - 2)
                            lInvoiceDetails = "{""gstin"":""" & mGSTNo & """,""invoices"":[" & lInvoiceDetails & "}]}"
                            ' The post fills mStatusCode and mStrResponse, and the lines below
                            ' depend on both.
                            mStrResponse = methodRequest(mUrl_EwayBills, lInvoiceDetails, "POST", gEWAYToken)

                            If CheckStatusErr() Then
                                ' On an error status, the response and the exact payload are
                                ' written to a log, and the batch's results are not saved. Colons
                                ' in the timestamp become dots because Windows file names cannot
                                ' contain colons.
                                CreateTextFile("EWayBill_" & lSupplyType & "_Errlog_" & mStatusCode & "_" & Replace(Date.Now, ":", ".") & ".txt", mStrResponse & vbCrLf & lInvoiceDetails, "ErrLog")
                            Else
                                ' Rows turn green once the service has answered for their batch.
                                MarkSent(GridInv, lBcnt - gEWAYBatch, i, True)
                                ' The reply is read as a JSON array of per-invoice result objects.
                                lArrJson = JsonConvert.DeserializeObject(mStrResponse)
                                If Not lArrJson Is Nothing Then
                                    'write to temp table
                                    Dim lDt1 As New DataTable
                                    Try
                                        ' The procedure is dropped before the type because SQL
                                        ' Server will not drop a table type that a procedure still
                                        ' references. The result table is dropped so that SELECT
                                        ' INTO can create it again.
                                        gda.InsertUpdateDeleteRecord("drop procedure [ResultEwayBill]", 0)
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        gda.InsertUpdateDeleteRecord("drop type [EWayBillTableType]", 0)
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        gda.InsertUpdateDeleteRecord("drop table zzTmpEwayBillResult", 0)
                                    Catch ex As Exception

                                    End Try

                                    ' The table is shaped toward EWayBillTableType. lineItemNumber
                                    ' is dropped, and a message column is added when the reply has
                                    ' none, so accepted rows without a message still carry the
                                    ' column.
                                    lDt1 = JsonConvert.DeserializeObject(Of DataTable)(lArrJson.ToString())
                                    If lDt1.Columns.Contains("lineItemNumber") = True Then
                                        lDt1.Columns.Remove("lineItemNumber")
                                    End If
                                    If lDt1.Columns.Contains("message") = False Then
                                        lDt1.Columns.Add("message", GetType(String))
                                    End If

                                    For Each lRow As DataRow In lDt1.Rows
                                        ' Only the third |-separated part of referenceNumber is
                                        ' kept, because SaveTransportDetails joins it to
                                        ' Salepurchase1.GSTVno. For example, x|y|INV1 becomes
                                        ' INV1. A value with fewer than three parts throws, and
                                        ' the outer handler then ends the upload.
                                        Dim parts As String() = lRow("referenceNumber").ToString().Split("|")
                                        lRow("referenceNumber") = parts(2).ToString()
                                    Next

                                    ' The type and procedure are created for each batch so the
                                    ' result rows can be passed as a table-valued parameter and
                                    ' copied into zzTmpEwayBillResult by SELECT INTO.
                                    gda.InsertUpdateDeleteRecord("CREATE TYPE [dbo].[EWayBillTableType] AS TABLE([recordNumber] [int],[success] bit,[referenceNumber] [varchar] (50),[message] [nvarchar](250))", 0)

                                    gda.InsertUpdateDeleteRecord("CREATE PROCEDURE [dbo].[ResultEwayBill] " _
                                        & " @tableType EWayBillTableType readonly " _
                                        & "AS " _
                                        & "BEGIN " _
                                        & "select * into zzTmpEwayBillResult from @tableType " _
                                        & "END", 0)

                                    gda.ExecuteProcType("ResultEwayBill", lDt1, "@tableType")
                                    ' The row count decides whether anything is saved, and zero
                                    ' only shows a message.
                                    SaveTransportDetails(lDt1.Rows.Count)

                                End If
                            End If
                            lInvoiceDetails = String.Empty
                        End If
                    End If

                    lGSTvNos = ""
                    lBcnt = lBcnt + gEWAYBatch
                ElseIf lBcnt = i + 1 Then
                    ' A boundary reached without any tagged rows still advances lBcnt, so the next
                    ' batch closes gEWAYBatch rows later.
                    lBcnt = lBcnt + gEWAYBatch
                End If
            Next

        Catch ex As Exception
            ' Logs the message together with the source line of the innermost stack frame, a
            ' number that is only available when debug symbols are present.
            Call CreateTextFile("EWAYBILL_" & lSupplyType & "_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbCrLf & " STACK " & (New System.Diagnostics.StackTrace(ex, True)).GetFrame(0).GetFileLineNumber().ToString, "ErrLog")
        Finally
            ' Runs on success and failure alike. It restores the form and drops every temporary
            ' table, type and procedure, each in its own Try so that one missing object does not
            ' stop the other drops.
            lDt.Dispose()
            lDt = Nothing
            Call ShowHideMessage(False, "Generating Data Please wait...")

            ProgressBar1.Value = 0
            ProgressBar1.Visible = False

            Try
                gda.InsertUpdateDeleteRecord("drop table zzTmpEwayJson", 0)

            Catch ex As Exception

            End Try

            Try
                gda.InsertUpdateDeleteRecord("drop table zzTmpEwayJsonItems", 0)

            Catch ex As Exception

            End Try

            Try
                gda.InsertUpdateDeleteRecord("drop procedure [ResultEwayBill]", 0)
            Catch ex As Exception

            End Try

            Try
                gda.InsertUpdateDeleteRecord("drop type [EWayBillTableType]", 0)
            Catch ex As Exception

            End Try

            Try
                gda.InsertUpdateDeleteRecord("drop table zzTmpEwayBillResult", 0)
            Catch ex As Exception

            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Records one batch's outcome under a new transaction number: one eWayBillDet row per matched
    ''' invoice, plus one eWayBillSumm header built from the form's transport fields, both sharing
    ''' the same TrnNo. Exceptions are shown in a message box and not rethrown, so UploadData
    ''' carries on with the next batch.
    ''' </summary>
    Private Sub SaveTransportDetails(ByVal lCount As Integer)

        Dim lReturn As Integer
        Dim lSqlStr, lSqlStrFld As String
        lSqlStr = "" : lSqlStrFld = "" : Dim lWhereCndtn As String = ""

        Dim lTrnNo As Integer = 0
        lReturn = 0

        Try
            If lCount > 0 Then

                ' The next TrnNo is the current maximum plus one, or 1 when eWayBillSumm is empty.
                lTrnNo = gda.GetRecordsCount("select isnull(max(TrnNo),0)+1 from eWayBillSumm")

                lSqlStrFld = "insert into eWayBillDet (trnNo,TrnDt,DocNo,Vdt,Vtype,Vno,Amt,Taxable,Tax, Acno,To_OtherPartyCode,To_OtherPartyName,To_GSTIN,To_Address1,To_Address2,To_Place,To_PinCode,To_State,Uid,IdResult,UploadMsg)  select " & lTrnNo & ",'" & Date.Now.ToString("dd-MMM-yyyy") & "',GS.GSTVno,GS.vdt,GS.Vtype,s1.Vno,s1.Amt,s1.Amt01,s1.Taxamt,s1.Acno,a.Altercode " _
                         & " ,case when s1.acno = -1 then s1.Narr1 else a.Name end ,a.GSTNo,a.address,a.address1 + '' + case when a.address2 <> '' then ',' + a.address2 else '' End,case when ae.city is null or ae.city<>'' then ae.city else isnull(a.address3,'') end as c_place " _
                         & " ,ae.PIN,a.statecode,'" & gUserID & "' "

                ' Result rows are matched to sales documents on GSTVno = referenceNumber, and
                ' DISTINCT keeps a repeated result row from inserting the same document twice. Acm
                ' is joined on TrfAc unless TrfAc is null, empty or starts with '#', or localcent
                ' is 'C', in which case acno is used. Only voucher types S plus a digit or B, Z1
                ' to Z9, ES, and BT with Lorc 'C' are taken.
                lSqlStr = " from SP1GstSumm GS with (nolock) inner join Salepurchase1 s1 with (nolock) on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno) " _
                          & "  inner join (select distinct recordNumber,success, referenceNumber,message from zzTmpEwayBillResult) zz on s1.GSTVno=zz.referenceNumber " _
                           & " inner join Acm a with (nolock) on case when (s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C') then Convert(nvarchar(10),s1.acno) else s1.TrfAc end = Convert(nvarchar(10),a.code) " _
                           & " and case when s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#' " _
                           & " or s1.localcent = 'C' then s1.slcd else a.slcd end  = a.slcd" _
                          & " left join acmextra ae with (nolock) on s1.acno=ae.code " _
                         & " where (GS.Vtype like 'S[0-9B]' or GS.vtype like 'Z[1-9]' or GS.vtype like 'ES' or (GS.vtype like 'BT' and GS.Lorc = 'C')) "

                ' Both inserts share the same SELECT. Accepted invoices get IdResult P with an
                ' empty message, and rejected ones get F with the service's message.
                gda.InsertUpdateDeleteRecord(lSqlStrFld & ",'P',''" & lSqlStr & " and zz.success=1 ", 0)
                gda.InsertUpdateDeleteRecord(lSqlStrFld & ",'F',zz.message " & lSqlStr & " and zz.success=0 ", 0)
                ' Single quotes in every text field are doubled because the values are
                ' concatenated into the SQL. A transporter code of 00 or -- is stored as empty,
                ' and mTransCode goes in unquoted.
                lSqlStr = "insert into eWayBillSumm (TrnNo,TrnDt,SupplyType,SubType,DocType,From_OtherPartyName,From_GSTIN,From_Address1 ,From_Address2,From_Place,From_PinCode,From_State,TransMode,DistanceLevel,TransCode,TransAlterCode,TransName,TransId ,TransDocNo,TransDate,VehicleNo,Uid) values (" & lTrnNo & ",'" & Date.Now.ToString("dd-MMM-yyyy") & "','" & cmbSupplyType.Text.ToString().Replace("'", "''") & "'" _
                    & ",'" & cmbSubType.Text.ToString().Replace("'", "''") & "','" & cmbDocType.Text.ToString().Replace("'", "''") & "','" & txtPartyName.Text.Trim.Replace("'", "''") & "','" & txtGSTIN.Text.Trim.Replace("'", "''") & "'" _
                   & ",'" & txtAddress1.Text.Trim.Replace("'", "''") & "','" & txtAddress2.Text.Trim.Replace("'", "''") & "','" & txtPlace.Text.Trim.Replace("'", "''") & "','" & txtPin.Text.Trim.Replace("'", "''") & "','" & cmbState.Text.Trim.Replace("'", "''") & "'" _
                   & ",'" & cmbTransMode.Text.ToString().Replace("'", "''") & "','" & txtDistance.Text.Trim.Replace("'", "''") & "'," & mTransCode & ",'" & IIf(txtTransCode.Text = "00" Or txtTransCode.Text = "--", "", txtTransCode.Text.Trim.Replace("'", "''")) & "'" _
                   & ",'" & txtTransName.Text.Trim.Replace("'", "''") & "','" & txtTransId.Text.Trim.Replace("'", "''") & "','" & txtTransDocNo.Text.Trim.Replace("'", "''") & "','" & dtpTransDate.Value.ToString("dd-MMM-yyyy") & "'" _
                   & ",'" & txtVehicleNo.Text.Trim.Replace("'", "''") & "','" & gUserID & "')"


                gda.InsertUpdateDeleteRecord(lSqlStr, 0)
            Else
                MessageBox.Show("Nothing Update Any Records.", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Sends reqString as a UTF-8 JSON body with the token in a key header and returns the response
    ''' body, which is also left in mStrResponse with the status in mStatusCode. HttpWebRequest
    ''' raises WebException for error statuses, so the catch reads the error body too, letting
    ''' callers log the service's own message.
    ''' </summary>
    Function methodRequest(ByVal url As String, ByVal reqString As String, Optional ByVal lReqMethod As String = "POST", Optional lToken As String = "") As String
        Dim nRequest As System.Net.HttpWebRequest

        nRequest = WebRequest.Create(url)
        nRequest.Method = lReqMethod
        nRequest.Headers.Add("key", lToken)

        nRequest.ContentType = "application/json"
        nRequest.UserAgent = "Mozilla/5.0 (Windows NT 6.1; WOW64) AppleWebKit/537.36 (KHTML, like Gecko) Chrome/43.0.2357.134 Safari/537.36"
        nRequest.KeepAlive = True
        ' Timeout is in milliseconds, so this allows 500 seconds.
        nRequest.Timeout = 500000
        Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes((reqString))
        ' ContentLength has to be set before the request stream is opened.
        nRequest.ContentLength = bytes.Length
        Using requestStream As System.IO.Stream = nRequest.GetRequestStream()
            requestStream.Write(bytes, 0, bytes.Length)
        End Using

        If IsDBNull(nRequest) Then Throw New ArgumentNullException("request")

        Try
            Using lResponse As System.Net.WebResponse = nRequest.GetResponse
                mStatusCode = DirectCast(lResponse, Net.HttpWebResponse).StatusCode
                Using sr As New System.IO.StreamReader(lResponse.GetResponseStream)
                    Try
                        mStrResponse = sr.ReadToEnd()
                    Catch ex As Exception
                        Throw
                    Finally
                        sr.Close()
                    End Try
                End Using
            End Using
        Catch exp As WebException

            ' With no response at all, such as after a timeout or a failed connection, the status
            ' is set to 503 so that CheckStatusErr reports an error. The body then holds the
            ' failure status and message.
            If exp.Response Is Nothing Then
                mStatusCode = HttpStatusCode.ServiceUnavailable
                mStrResponse = exp.Status.ToString() & ": " & exp.Message
                Return mStrResponse
            End If
            mStatusCode = DirectCast(exp.Response, Net.HttpWebResponse).StatusCode
            Using sr As New System.IO.StreamReader(exp.Response.GetResponseStream())
                Try
                    mStrResponse = sr.ReadToEnd()
                Catch ex As Exception
                    Throw
                Finally
                    sr.Close()
                End Try
            End Using

        End Try

        Return mStrResponse
    End Function

    ''' <summary>
    ''' Treats every status from 400 upward as an error. The listed codes return True directly, and
    ''' any higher code returns True through the final check. Codes below 400 reach the end without
    ''' a Return, so the function yields the Boolean default False. For example, 200 gives False and
    ''' 503 gives True.
    ''' </summary>
    Function CheckStatusErr() As Boolean
        Select Case mStatusCode
            Case HttpStatusCode.BadRequest
                Return True
            Case HttpStatusCode.Unauthorized
                Return True
            Case HttpStatusCode.Forbidden
                Return True
            Case HttpStatusCode.NotFound
                Return True
            Case HttpStatusCode.MethodNotAllowed
                Return True
            Case HttpStatusCode.PreconditionFailed
                Return True

        End Select

        If mStatusCode > HttpStatusCode.BadRequest Then
            Return True
        End If

    End Function
#End Region

End Class
