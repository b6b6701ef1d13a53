' Handles the invoice grid's find box and the batch upload of GSTR-1 sale, note and export
' invoices to a remote JSON service. SearchGrid scans GridInvoice from just past its last hit. It
' keeps its place in static locals and the shared mFindNext flag, so repeated searches walk
' forward through the matches. UploadDataKARVY takes the grid rows in groups of gBatch invoice
' numbers and asks GSTRInvoiceDataKARVY to fill zzTmpUploadGSTR, which it then posts as JSON. It
' records the returned transaction id in zzTmpUploadGSTR1 and SP1GstSumm, and Get_SaleInvoice then
' fetches that id's invalid entries through GetRequest and marks each of them failed.
Imports System.Data.OleDb
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net.Mail
Imports System.Net
Imports System.ComponentModel

Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds the next row whose joined text columns contain the search text, or whose invoiceValue
    ''' equals it as a number. mFoundRow and mFindText are Static, so they survive between calls. A
    ''' changed text or a False mFindNext restarts at row 0; otherwise the scan resumes after the
    ''' last hit. The search never wraps: past the last match it reports Not Found and clears
    ''' mFindNext, so the next search starts over.
    ''' </summary>
    Sub SearchGrid()
        Static mFoundRow As Integer
        Static mFindText As String
        Dim lin As Integer
        Dim mStartfrom As Integer
        Dim mTill As Integer
        Dim mFound As Boolean
        ' The box text is compared trimmed, so editing the query cancels find-next but adding
        ' spaces does not.
        If mFindText <> Trim(txtFind.Text) Then mFindNext = False
        If mFindNext = False Then
            mFindText = Trim(txtFind.Text)
        End If
        If mFindNext = False Then mFoundRow = -1
        If Trim(mFindText) <> "" Then
            mStartfrom = mFoundRow + 1
            mFoundRow = -1
            mTill = GridInvoice.Rows.Count - 1
            For lin = mStartfrom To mTill
                ' InStr is case-sensitive, and txtFind upper-cases keys as they are typed. The
                ' numeric test is skipped when Val of the text is 0. So "ABC" matches only text,
                ' while "1500" also matches a row whose invoiceValue is exactly 1500.
                mFound = InStr(GridInvoice("Altercode", lin).Value + " " + GridInvoice("CustomerName", lin).Value + " " + GridInvoice("invoiceNo", lin).Value + " " + GridInvoice("Status", lin).Value + " " + GridInvoice("CustomerGSTIN", lin).Value + " " + GridInvoice("invoiceDate", lin).Value, mFindText) <> 0 Or IIf(Val(mFindText) = 0, False, Val(GridInvoice("invoiceValue", lin).Value.ToString) = Val(mFindText))
                If mFound = True Then
                    mFoundRow = lin
                    mFindNext = True
                    Exit For
                End If
            Next

        End If
        gbFind.Visible = False

        If mFoundRow = -1 Then
            MsgBox(" Not Found", MsgBoxStyle.Information)
            GridInvoice.Focus()
            mFindNext = False
        Else

            ' The current cell is set to the hit, then to five rows above it when the hit lies
            ' beyond row 13, and finally to column 1 of the hit, which leaves the found row
            ' selected.
            GridInvoice.CurrentCell = GridInvoice.Item(0, mFoundRow)
            GridInvoice.Focus()
            If mFoundRow > 13 Then
                GridInvoice.CurrentCell = GridInvoice.Item(0, mFoundRow - 5)
            Else
                GridInvoice.CurrentCell = GridInvoice.Item(0, mFoundRow)
            End If
            GridInvoice.CurrentCell = GridInvoice.Item(1, mFoundRow)
            GridInvoice.Focus()
        End If
    End Sub

    Private Sub txtFind_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFind.GotFocus
        txtFind.SelectAll()
    End Sub
    Private Sub txtFind_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFind.KeyPress
        ' Enter (13) runs or continues the search, and Escape (27) only hides the find panel.
        e.KeyChar = UCase(e.KeyChar)
        If e.KeyChar = Chr(13) Then
            SearchGrid()
        End If
        If e.KeyChar = Chr(27) Then
            gbFind.Visible = False
        End If
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        gbFind.Visible = False
        GridInvoice.Focus()
    End Sub
    Private Sub btnFindOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindOk.Click
        ' Clearing mFindNext makes the OK button always search from the first row, unlike Enter in
        ' the box.
        mFindNext = False
        SearchGrid()
    End Sub


    Private Sub txtAddInvoice_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAddInvoice.GotFocus
        txtAddInvoice.SelectAll()
    End Sub
    Private Sub txtAddInvoice_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAddInvoice.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnAddInvoice.Focus()
        End If
    End Sub

    Private Sub dtpTo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dtpTo.Validating
        ' Cancelling validation keeps focus on dtpTo while the From date is later than the To
        ' date.
        If dtpFrom.Value > dtpTo.Value Then
            e.Cancel = True
        End If
    End Sub
    Private Sub cmbMonth_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMonth.SelectedIndexChanged
        PickDate()
    End Sub
    Private Sub cmbYear_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbYear.SelectedIndexChanged
        PickDate()
    End Sub
    Private Sub cmbHSN_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbHSN.SelectedIndexChanged
        ' mHSNno is passed to GSTRInvoiceDataKARVY by UploadDataKARVY.
        mHSNno = cmbHSN.SelectedItem.ToString()
    End Sub
    ''' <summary>
    ''' lSaleType picks the JSON list key and the endpoint: B2B and B2C share the sales invoice
    ''' list, CDN uses the note list, and any other value uses the export list. lBatch holds the
    ''' 1-based row that closes the current batch. With gBatch = 50 and 120 rows, batches end at
    ''' rows 50, 100 and 120.
    ''' </summary>
    Private Sub UploadDataKARVY(ByVal lSaleType As String, Optional ByVal lStatusvno As String = "", Optional ByVal lAmendment As Boolean = False)
        Dim mJsonString As String = ""
        Dim mJArray As JArray
        Dim lPostData As String = ""
        Dim mStrGstVno As String = ""

        Dim mjson As JObject

        'Common Varable for Invoices
        Dim mGSTvno As String = ""

        Dim mDTTemp As DataTable
        Dim mSerializeDt As DataTable
        mDTTemp = New DataTable
        mSerializeDt = New DataTable

        Dim lblUHead As String
        Dim lBatch As Integer
        lBatch = gBatch

        Dim lListKey As String = ""
        Application.DoEvents()
        Try
            ' A missing connection is only logged, and the upload still goes ahead.
            If Not CheckForInternetConnection() Then
                CreateTextFile("GSTR1SaleInv.txt", "No Internet Connection", "ErrLog")
            End If
        Catch ex As Exception

        End Try

        Dim lUrl As String

        If lSaleType = "B2B" Or lSaleType = "B2C" Then
            lListKey = "salesinvoicelist"
            lUrl = mUrl_SaleInvoice
        ElseIf lSaleType = "CDN" Then
            lListKey = "salescdnlist"
            lUrl = mUrl_SaleCdn
        Else
            lListKey = "exportinvlist"
            lUrl = mUrl_SaleExport
        End If

        Dim mNoOfRows As Integer
        ' The row count comes from the lblTotalRec label, and the loop reads that many grid rows.
        mNoOfRows = Val(lblTotalRec.Text)

        If mNoOfRows = 0 Then
            Exit Sub
        End If

        ShowHideMessage(True, "Uploading data please wait !!!")
        ProgressBar1.Visible = True

        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = mNoOfRows

        Try
            For cntRow As Integer = 0 To mNoOfRows - 1

                ProgressBar1.Value = ProgressBar1.Value + 1

                ' Each invoice number is quoted with its apostrophes doubled, building an SQL IN
                ' list such as 'A1','B2',. The trailing comma is cut off before the list is used.
                mGSTvno = mGSTvno + "'" + Replace(GridInvoice.Item("invoiceNo", cntRow).Value.ToString, "'", "''") + "',"


                ' A batch closes at the lBatch row or at the final row, so the last batch may be
                ' shorter than gBatch.
                If mGSTvno <> "" And (lBatch = cntRow + 1 Or mNoOfRows = cntRow + 1) Then
                    'Getting Json String from DataTable  
                    Try
                        ' The table is dropped before each batch, and a failure such as the table
                        ' not existing is swallowed.
                        gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR")
                    Catch ex As Exception

                    End Try

                    mGSTvno = mGSTvno.Substring(0, Len(mGSTvno) - 1)

                    ' When any show-all option is ticked, earlier results for these invoices are
                    ' blanked in zzTmpUploadGSTR1. They are then copied to SP1GstSumm, matched on
                    ' date, type and number within the chosen date range.
                    If ChkShowAllSale.Checked = True Or cmdShowAllCDN.Checked = True Or cmdShowAllExp.Checked = True Then
                        gda.InsertUpdateDeleteRecord("update zzTmpUploadGSTR1 set IDResult ='', TransId=0 ,uploadmsg=''  where GSTVno in (" + mGSTvno + ")")
                        gda.InsertUpdateDeleteRecord("update SP1GstSumm S inner join zzTmpUploadGSTR1 z  on (s.Vdt = z.Vdt and S.vtype = z.Vtyp and S.Vno = z.vno)  set s.IDResult = z.IDResult,s.TransId = z.TransId,s.uploadmsg = z.uploadmsg   where s.vdt >= #" + Format(dtpFrom.Value, "dd-MMM-yyyy") + "# and s.vdt <= #" + Format(dtpTo.Value, "dd-MMM-yyyy") + "# and z.GSTvno in (" + mGSTvno + ")")
                    End If
                    Dim mStatus As Boolean

                    mStatus = GSTRInvoiceDataKARVY(Format(dtpFrom.Value, "dd-MMM-yyyy"), Format(dtpTo.Value, "dd-MMM-yyyy"), mGSTvno, lSaleType, mHSNno, lAmendment)

                    If mStatus Then

                        mDTTemp = gda.GetDataTable("select * from zzTmpUploadGSTR")

                        mJsonString = JsonConvert.SerializeObject(mDTTemp)

                        If mDTTemp.Rows.Count > 0 Then
                            ' The body is the rows as a JSON array under the list key, e.g.
                            ' {"salesinvoicelist":[...]}.
                            lPostData = "{""" + lListKey + """:" + mJsonString + "}"
                            System.Threading.Thread.Sleep(2000)

                            mStrResponse = methodRequest(lUrl, lPostData, "POST", lSaleType)

                            ' Colons in the timestamp are replaced because Windows file names
                            ' cannot contain them.
                            CreateTextFile1("SaleDet_" + Replace(Date.Now, ":", ".") + ".txt", mStrResponse + lPostData, "ErrLog")

                            ' A status error stops all later batches. The Finally block still
                            ' resets the message and progress bar, but DropTempTables below is
                            ' skipped.
                            If CheckStatusErr() Then
                                CreateTextFile("SaleInv_Errlog" + mStatusCode.ToString + ".txt", mStrResponse, "ErrLog")
                                ProgressBar1.Value = 0
                                ProgressBar1.Visible = False
                                Exit Sub
                            Else
                                ' MarkSent gets the batch's first zero-based row, lBatch - gBatch,
                                ' and its last row, cntRow: for example 50 and 99 in the second
                                ' batch of 50.
                                MarkSent(GridInvoice, lBatch - gBatch, cntRow)

                                mjson = JObject.Parse(mStrResponse)
                                Dim mtransid As JValue = mjson.GetValue("transid")

                                ' A transid in the response marks the batch 'P' with that id in
                                ' both tables. Get_SaleInvoice then looks up the invalid entries
                                ' under that id.
                                If Not mtransid Is Nothing Then
                                    gda.InsertUpdateDeleteRecord("update zzTmpUploadGSTR1 set IDResult ='P', TransId=" + CLng(mtransid).ToString(System.Globalization.CultureInfo.InvariantCulture) + " where GSTvno in (" + mGSTvno + ")")
                                    gda.InsertUpdateDeleteRecord("update  SP1GstSumm s inner join zzTmpUploadGSTR1 Z  on (s.Vdt = z.Vdt and S.vtype = z.Vtyp and S.Vno = z.vno)   set s.IDResult =z.IDResult, s.TransId = z.TransId   where s.vdt >= #" + Format(dtpFrom.Value, "dd-MMM-yyyy") + "# and s.vdt <= #" + Format(dtpTo.Value, "dd-MMM-yyyy") + "#  and z.GSTvno in (" + mGSTvno + ")")

                                    Get_SaleInvoice(CInt(mtransid), lSaleType)

                                End If
                            End If
                        End If
                        ' For CDN, every row in zzTmpUploadGSTR1 lacking a referenced invoice
                        ' number is marked 'F' with a fixed message, whether or not a POST was
                        ' made.
                        If lSaleType = "CDN" Then
                            gda.InsertUpdateDeleteRecord("update zzTmpUploadGSTR1 set IDResult ='F', TransId=0,uploadmsg='Invoice Reff Mandatory' where (RefGstVno ='' or RefGstVno is null)")
                            gda.InsertUpdateDeleteRecord("update  SP1GstSumm s inner join zzTmpUploadGSTR1 Z  on (s.Vdt = z.Vdt and S.vtype = z.Vtyp and S.Vno = z.vno)  set s.IDResult =z.IDResult, s.TransId = z.TransId,s.uploadmsg=z.uploadmsg  where s.vdt >= #" + Format(dtpFrom.Value, "dd-MMM-yyyy") + "# and s.vdt <= #" + Format(dtpTo.Value, "dd-MMM-yyyy") + "#  and (z.RefGstVno ='' or z.RefGstVno is null)")
                        End If
                    End If
                    ' Resetting the list and moving lBatch forward by gBatch starts the next
                    ' batch.
                    mGSTvno = ""
                    lBatch = lBatch + gBatch
                End If

            Next

        Catch ex As Exception
            ' Any exception abandons the remaining batches, and only its message is logged.
            CreateTextFile("GSTR1SaleInvSQL_Errlog_" + Replace(Date.Now, ":", ".") + ".txt", ex.Message, "ErrLog")
        Finally
            mDTTemp = Nothing
            mJArray = Nothing
            mjson = Nothing
            ShowHideMessage(False, "Generating Data Please wait...")
            ProgressBar1.Value = 0
            ProgressBar1.Visible = False
        End Try

        DropTempTables()

    End Sub

    ''' <summary>
    ''' Fetches the entries the service reports as invalid for transaction lTrnId. For each row of
    ''' the "table" array, it sets IDResult 'F' and the validation error on the matching invoice in
    ''' zzTmpUploadGSTR1, then copies both to SP1GstSumm. Notes are matched by reviseddcnoteno and
    ''' other types by invoiceno. lFlag must be B2B, B2C, CDN or EXPORT, since any other value
    ''' leaves lURI empty. Failures are logged, not raised.
    ''' </summary>
    Private Sub Get_SaleInvoice(ByVal lTrnId As Integer, ByVal lFlag As String)
        Dim mJArray As JArray
        Dim mjson As JObject

        Dim lReturnData As String
        Dim lPostData As String
        Dim mReviseGSTvno As String = ""

        Dim lGSTvno As String
        Dim mErrMsg As String = ""
        Dim lURI As String = ""
        Dim lQuery As String = ""

        Dim lblUHead As String
        Dim lTable As String

        If lFlag = "B2B" Or lFlag = "B2C" Then
            lURI = mUrl_GetSaleInvoice + lTrnId.ToString + "&=&type=Invalid"
        ElseIf lFlag = "CDN" Then
            lURI = mUrl_GetSaleCdn + lTrnId.ToString + "&=&type=Invalid"
        ElseIf lFlag = "EXPORT" Then
            lURI = mUrl_GetSaleExport + lTrnId.ToString + "&=&type=Invalid"
        End If

        Try

            mStrResponse = GetRequest(lURI)

            mjson = JObject.Parse(mStrResponse)
            mJArray = mjson.GetValue("table")

            ' A response without a "table" array changes nothing.
            If Not mJArray Is Nothing Then
                mdt = JsonConvert.DeserializeObject(Of DataTable)(mJArray.ToString)

                If mdt.Rows.Count > 0 Then
                    For lCtr As Integer = 0 To mdt.Rows.Count - 1

                        If lFlag = "B2B" Or lFlag = "B2C" Then
                            ' The raw array is saved under a file name built from the type and the
                            ' transaction id.
                            CreateTextFile("Failed_Invoices_" + lTrnId.ToString + ".txt", mJArray.ToString, lFlag)
                        ElseIf lFlag = "CDN" Then
                            CreateTextFile("Failed_CDN_" + lTrnId.ToString + ".txt", mJArray.ToString, lFlag)
                        ElseIf lFlag = "EXPORT" Then
                            CreateTextFile("Failed_Export_" + lTrnId.ToString + ".txt", mJArray.ToString, lFlag)
                        End If

                        If lFlag = "CDN" Then
                            mReviseGSTvno = mdt.Rows(lCtr).Item("reviseddcnoteno")
                            mErrMsg = mdt.Rows(lCtr).Item("validationerror")
                        Else
                            mReviseGSTvno = mdt.Rows(lCtr).Item("invoiceno")
                            mErrMsg = mdt.Rows(lCtr).Item("validationerror")
                        End If

                        ' Doubling apostrophes keeps quotes in the error text or invoice number
                        ' from ending the SQL string literal.
                        lQuery = "update zzTmpUploadGSTR1 set IDResult='F' ,UploadMsg= '" + Replace(mErrMsg, "'", "''") + "' where GSTvno = ('" + Replace(mReviseGSTvno, "'", "''") + "') "
                        gda.InsertUpdateDeleteRecord(lQuery)

                        ' The join copies the new result and message from zzTmpUploadGSTR1 into
                        ' SP1GstSumm, with no date-range limit here.
                        lQuery = "update  SP1GstSumm s inner join zzTmpUploadGSTR1 Z  on (s.Vdt = z.Vdt and S.vtype = z.Vtyp and S.Vno = z.vno)  set  s.IDResult=z.idresult ,s.UploadMsg= z.UploadMsg   where z.GSTvno = ('" + Replace(mReviseGSTvno, "'", "''") + "')"
                        gda.InsertUpdateDeleteRecord(lQuery)
                    Next
                End If
            End If

        Catch ex As Exception
            CreateTextFile("Get" & lFlag & "_Errlog" & mStatusCode.ToString + ".txt", ex.Message, "ErrLog")

        End Try

    End Sub
    'Get Request for KARVY
    Function GetRequest(ByVal URI As String) As String

        Dim req As HttpWebRequest
        Dim sr As StreamReader

        Dim result As String = ""

        Try
            ' Every GET carries the fixed client headers plus the signed-in user's gUserID and
            ' gPassword as headers.
            req = WebRequest.Create(URI)
            req.Method = "GET"
            req.ContentType = "application/json"
            req.Headers.Add("clientid", "YOUR_CLIENT_ID")
            req.Headers.Add("clientsecret", "YOUR_CLIENT_SECRET")
            req.Headers.Add("emailid", gUserID)
            req.Headers.Add("password", gPassword)
            req.Headers.Add("type", "Magic")

            ' Using disposes the response, and the body is returned trimmed.
            Using resp As WebResponse = req.GetResponse()
                sr = New StreamReader(resp.GetResponseStream())
                result = sr.ReadToEnd().Trim()
                sr.Close()
            End Using

            Return result.Trim

        Catch ex As WebException
            ' A WebException with no response, such as a connection failure, is rethrown.
            ' Otherwise the server's error body is returned like a normal result, so callers must
            ' check its content.
            If ex.Response Is Nothing Then Throw
            'fetch the content which may have some info in case of error
            Dim str As String
            Dim strreader As StreamReader


            strreader = New StreamReader(ex.Response.GetResponseStream)
            str = strreader.ReadToEnd()
            strreader.Close()
            Return str

        Catch ex As Exception
            ' Other exceptions return any text already read, followed by " Message :" and the
            ' exception text.
            Return result + Convert.ToString(" Message :") + ex.Message

        End Try

        Return result

    End Function

End Class
