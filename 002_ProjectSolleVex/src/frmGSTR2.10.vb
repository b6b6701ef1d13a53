' Searches the invoice grid and uploads tagged rows of grid_SaleInvoice to a web service in
' batches, then writes each outcome back to the database. The find handlers share mFindNext with
' SearchGrid, whose static variables keep the last search text and matched row between calls, so
' Find Next resumes after the previous hit. The upload path runs from btnInvoiceUpload_Click to
' UploadFailed. For each batch, UploadFailed builds the rows with GSTR2InvoiceData_Karvy, posts
' them, marks the grid rows sent and stamps them 'P' in zzTmpUploadGSTR2 and SP1GstSumm. It then
' calls Get_SaleInvoice, which changes rejected entries to 'F'.
Imports Newtonsoft.Json.Linq
Imports System.Data.SqlClient
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Math
Imports System.Diagnostics

Partial Public Class frmGSTR2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' mHSNno is passed unchanged to GSTR2InvoiceData_Karvy for every upload batch.
    ''' </summary>
    Private Sub cmbHSN_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbHSN.SelectedIndexChanged
        mHSNno = cmbHSN.SelectedItem.ToString
    End Sub
    ''' <summary>
    ''' Hides the find panel without searching, so SearchGrid's saved position stays as it was.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        gbFind.Visible = False
        GridInvoice.Focus()
    End Sub
    ''' <summary>
    ''' Clearing mFindNext makes SearchGrid start again from the first row.
    ''' </summary>
    Private Sub btnFindOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindOk.Click
        mFindNext = False
        SearchGrid()
    End Sub
    ''' <summary>
    ''' Finds the next GridInvoice row after the previous hit that matches the search text. lastfind
    ''' and nrow are Static, so they survive between calls, and nrow holds the last matched row or
    ''' -1.
    ''' </summary>
    Sub SearchGrid()
        Dim I As Integer
        Static lastfind As String
        Static nrow As Integer
        Dim lFind As Boolean
        Select Case True

            ' Changing the text forces a fresh search even when Find Next was pressed.
            Case lastfind <> Trim(txtFind.Text) : mFindNext = False
        End Select
        Select Case True
            Case mFindNext = False : lastfind = Trim(txtFind.Text)
        End Select
        Select Case True
            ' With -1, the scan below starts at row 0.
            Case mFindNext = False : nrow = -1
        End Select
        ' Empty search text skips the scan, and on a fresh search nrow stays -1, so Not Found is
        ' shown.
        Select Case Trim(lastfind)
            Case ""
            Case Else
                Dim nStart As Integer = nrow
                ' nrow is reset before the scan, so a miss leaves -1 even when an earlier hit
                ' existed.
                nrow = -1
                For I = nStart + 1 To GridInvoice.Rows.Count - 1
                    ' With text "500", a row matches if any of the six joined columns contains
                    ' "500" or if its invoiceValue is 500. The numeric test is off when Val gives
                    ' 0, so text such as "ABC" only uses the substring test.
                    lFind = Not (InStr(GridInvoice.Item("Altercode", I).Value + " " + GridInvoice.Item("CustomerName", I).Value + " " + GridInvoice.Item("invoiceNo", I).Value + " " + GridInvoice.Item("Status", I).Value + " " + GridInvoice.Item("CustomerGSTIN", I).Value + " " + GridInvoice.Item("invoiceDate", I).Value, lastfind) = 0) _
                    Or (IIf(Val(lastfind) = 0, False, Val(GridInvoice.Item("invoiceValue", I).Value.ToString) = Val(lastfind)))
                    If lFind Then
                        nrow = I
                        mFindNext = True
                        Exit For
                    End If
                Next
        End Select

        gbFind.Visible = False
        Select Case True
            ' When a Find Next finds nothing further, nrow is -1 and "Not Found" is shown.
            Case nrow = -1
                MsgBox(" Not Found", MsgBoxStyle.Information)
                GridInvoice.Focus()
                mFindNext = False
            Case Else
                ' The CurrentCell changes step through column 0, go five rows up for matches after
                ' row 13, and end on column 1 of the matched row.
                GridInvoice.CurrentCell = GridInvoice.Item(0, nrow)
                GridInvoice.Focus()
                Select Case True
                    Case nrow > 13
                        GridInvoice.CurrentCell = GridInvoice.Item(0, nrow - 5)
                    Case Else
                        GridInvoice.CurrentCell = GridInvoice.Item(0, nrow)
                End Select
                GridInvoice.CurrentCell = GridInvoice.Item(1, nrow)
                GridInvoice.Focus()

        End Select
    End Sub

    Private Sub txtFind_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFind.GotFocus
        txtFind.SelectAll()
    End Sub
    Private Sub txtFind_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFind.KeyPress
        ' Upper-casing every key makes the stored search text upper case.
        e.KeyChar = UCase(e.KeyChar)
        Select Case True
            ' Enter leaves mFindNext as it is, so after a match, pressing Enter again with the
            ' same text continues from the next row.
            Case e.KeyChar = Chr(Keys.Enter) : SearchGrid()
            Case e.KeyChar = Chr(Keys.Escape) : gbFind.Visible = False
            Case Else
        End Select
    End Sub
    Private Sub btnFindNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindNext.Click
        mFindNext = True
        SearchGrid()
    End Sub

    Private Sub btnInvoiceUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInvoiceUpload.Click


        Dim I As Integer = 0
        Dim mCount As Integer = 0
        Dim lAnyTagged As Boolean = False

        ' Nothing is uploaded when the current row has no invoice number.
        If IsDBNull(grid_SaleInvoice.Item("invoiceNo", grid_SaleInvoice.CurrentRow.Index).Value) Then Exit Sub
        btnInvoiceUpload.Cursor = Cursors.WaitCursor

        ' The scan stops at the first tagged row or at the first row with no Vno, so tags below
        ' such a row are not seen here.
        For I = 0 To grid_SaleInvoice.RowCount - 1
            If IsDBNull(grid_SaleInvoice.Item("Vno", I).Value) Then Exit For
            If grid_SaleInvoice.Item("Tag", I).Value = True Then
                mCount = mCount + 1
                lAnyTagged = True
                Exit For
            End If
        Next
        If lAnyTagged = True Then
            ' B2BR and B2BUR also need rdPurchaseStatus checked. If no case matches, nothing is
            ' uploaded and no message is shown.
            Select Case True
                Case rdStatusB2BR.Checked And rdPurchaseStatus.Checked
                    UploadFailed("B2BR")
                Case rdStatusB2BUR.Checked And rdPurchaseStatus.Checked
                    UploadFailed("B2BUR")
                Case rdCdnStatus.Checked
                    UploadFailed("CDN")
                Case rdIMPGStatus.Checked
                    UploadFailed("EXPORT")
            End Select
        Else
            MessageBox.Show("Please Tag Atleast One Invoice.")
        End If
    End Sub

    Private Sub UploadFailed(ByVal lSaleType As String, Optional ByVal lStatusvno As String = "")

        Dim objJson_PurInvoies As JArray
        Dim objJson_Response As JObject

        Dim I As Integer = 0
        Dim vno As String = ""
        Dim lBody As String = ""
        Dim lJson As String = ""
        Dim str As String = ""
        Dim dt As New DataTable
        Dim dtSaleHSN As New DataTable

        Dim mResult As Boolean
        Dim lBatchEndRow As Integer = gBatch
        Dim lListKey As String = ""

        Dim lUrl As String

        Application.DoEvents()
        Try
            ' A failed connection check is only logged, and the upload still goes on.
            If Not CheckForInternetConnection() Then CreateTextFile("GSTR2SaleInv.txt", "No Internet Connection", "ErrLog")
        Catch ex As Exception

        End Try
        ' The type selects both the JSON list key and the endpoint used for the POST.
        If lSaleType = "B2BR" Or lSaleType = "B2BUR" Then
            lListKey = "purchaseinvoicelist"
            lUrl = mUrl_PurInvoice
        ElseIf lSaleType = "CDN" Then
            lListKey = "purchasecdnlist"
            lUrl = mUrl_PurCdn
        Else
            lUrl = mUrl_PurExport
        End If

        Dim lCount As Integer = grid_SaleInvoice.RowCount
        If lCount = 0 Then Exit Sub
        ShowHideMessage(True, "Uploading data please wait !!!")
        ProgressBar1.Visible = True
        ProgressBar1.Minimum = 0
        ' The bar moves one step per grid row. Finally resets it to 0, so the next run starts from
        ' zero.
        ProgressBar1.Maximum = lCount

        Try

            For I = 0 To lCount - 1
                ProgressBar1.Value = ProgressBar1.Value + 1
                If grid_SaleInvoice.Item("Tag", I).Value = True Then
                    ' Quotes are doubled and each number is wrapped in quotes, so str can be
                    ' placed directly into the SQL IN lists below.
                    str = str & "'" & grid_SaleInvoice.Item("invoiceNo", I).Value.ToString.Replace("'", "''") & "',"
                End If
                ' A batch is sent when the row count reaches lBatchEndRow or at the last row, and
                ' only if something is tagged. With gBatch = 50 that is after rows 50, 100 and so
                ' on.
                If str = "" And lBatchEndRow = I + 1 Then lBatchEndRow = lBatchEndRow + gBatch
                If (str <> "") And (lBatchEndRow = I + 1 Or lCount = I + 1) Then
                    Try
                        ' Errors are swallowed, so a missing temp table does not stop the batch.
                        gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR")
                    Catch ex As Exception

                    End Try

                    ' Drops the trailing comma, for example "'A','B'," becomes "'A','B'".
                    str = str.Substring(0, Len(str) - 1)

                    mResult = GSTR2InvoiceData_Karvy(Format(dtpFrom.Value, "dd-MMM-yyyy"), Format(dtpTo.Value, "dd-MMM-yyyy"), str, lSaleType, mHSNno, rdvdt.Checked)

                    If mResult = True Then

                        dt = gda.GetDataTable("select * from zzTmpUploadGSTR")
                        ' The DataTable becomes a JSON array of row objects, which is wrapped as
                        ' {"listkey": [...]} in the body.
                        lJson = Newtonsoft.Json.JsonConvert.SerializeObject(dt)

                        If dt.Rows.Count > 0 Then
                            lBody = "{" & Chr(34) & lListKey & Chr(34) & ":" & lJson & "}"

                            ' Each POST waits two seconds first.
                            Threading.Thread.Sleep(2000)
                            mStrResponse = methodRequest(lUrl, lBody, "POST", lSaleType)

                            CreateTextFile("PurchaseDet_" & Replace(Date.Now, ":", ".") & ".txt", mStrResponse & lBody, "ErrLog")

                            ' On a status error the Sub exits. Finally still hides the message and
                            ' progress bar, but later batches and DropTempTables are not reached.
                            If CheckStatusErr() Then
                                CreateTextFile("PurInv_Errlog" & mStatusCode.ToString & ".txt", mStrResponse, "ErrLog")
                                ProgressBar1.Value = 0
                                ProgressBar1.Visible = False
                                Exit Sub
                            End If
                            ' With gBatch 50, the batch ending at I = 99 marks rows 50 to 99. With
                            ' 120 rows, the last batch has lBatchEndRow 150 and I 119, so it marks
                            ' rows 100 to 119.
                            MarkSent(grid_SaleInvoice, lBatchEndRow - gBatch, I, True)

                            objJson_Response = JObject.Parse(mStrResponse)
                            Dim Id As JValue = objJson_Response.GetValue("transid")
                            ' Without a transid in the response, the rows stay marked sent in the
                            ' grid but no status is written.
                            If Id IsNot Nothing Then
                                Dim lTransId As Integer = CInt(Id)
                                ' When any show-all box is checked, earlier status, TransId and
                                ' message are cleared for the batch before the new status is
                                ' written.
                                If ChkShowAllSale.Checked Or chkShowAllCDN.Checked Or chkShowAllExp.Checked Then
                                    gda.InsertUpdateDeleteRecord("update zzTmpUploadGSTR2 set IDResult ='', TransId=0 ,uploadmsg=''  where GSTVnoParty in (" & str & ")")
                                    gda.InsertUpdateDeleteRecord("update SP1GstSumm S inner join zzTmpUploadGSTR2 Z  on (s.Vdt = z.Vdt and S.vtype = z.Vtyp and S.Vno = z.vno)  set s.IDResult = z.IDResult,s.TransId = z.TransId,s.uploadmsg = z.uploadmsg   where s.vdt >= #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and s.vdt <= #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "#  and z.GSTVnoParty in (" & str & ")")
                                End If

                                ' The whole batch is stamped 'P' first. Get_SaleInvoice then
                                ' overwrites only the rejected entries with 'F', so this order
                                ' matters.
                                gda.InsertUpdateDeleteRecord("update zzTmpUploadGSTR2 set IDResult ='P', TransId=" & lTransId.ToString(Globalization.CultureInfo.InvariantCulture) & " where GSTVnoParty in (" & str & ")")

                                gda.InsertUpdateDeleteRecord("update SP1GstSumm S inner join zzTmpUploadGSTR2 Z  on (s.Vdt = z.Vdt and S.vtype = z.Vtyp and S.Vno = z.vno)   set s.IDResult =z.IDResult, s.TransId = z.TransId  where s.vdt >= #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and s.vdt <= #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "#  and z.GSTVnoParty in (" & str & ")")
                                Get_SaleInvoice(lTransId, lSaleType)

                            End If
                        End If
                    End If
                    ' The batch is cleared after every attempt, even when mResult is False or no
                    ' rows came back, so those invoices are not carried into the next batch.
                    str = ""
                    lBatchEndRow = lBatchEndRow + gBatch
                End If
            Next

        Catch ex As SqlException
            Dim lLineNo As Integer = 0
            If Integer.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), lLineNo) Then
            Else
                lLineNo = 0
            End If
            CreateTextFile("GSTR2PurInvSQL_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbNewLine & " ErrorLine " & lLineNo, "ErrLog")
        Catch ex As IOException
            Dim lLineNo As Integer = 0
            If Integer.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), lLineNo) Then
            Else
                lLineNo = 0
            End If
            CreateTextFile("GSTR2PurInvIO_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbNewLine & " ErrorLine " & lLineNo, "ErrLog")
        Catch ex As Exception
            Dim lLineNo As Integer = 0
            If Integer.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), lLineNo) Then
            Else
                lLineNo = 0
            End If
            CreateTextFile("GSTR2PurInv_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbNewLine & " ErrorLine " & lLineNo, "ErrLog")
        Finally
            dt = Nothing
            objJson_PurInvoies = Nothing
            objJson_Response = Nothing
            ShowHideMessage(False, "Generating Data Please wait...")
            ProgressBar1.Value = 0
            ProgressBar1.Visible = False
        End Try
        ' Runs after the loop finishes or after a caught exception, but not after the early Exit
        ' Sub.
        DropTempTables()
    End Sub

    Private Sub btnAddInvoice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddInvoice.Click
        If txtAddInvoice.Text <> "" Then
            mAddInvoice = True
            ' The first add gives "'A'" and a second gives "'A','B'". Each entry is added with a
            ' trailing comma, which the next line removes.
            mGSTvno = mGSTvno & IIf(mGSTvno = "", "'", ",'") & txtAddInvoice.Text.Replace("'", "''") & "',"
            mGSTvno = Strings.Left(mGSTvno, Len(mGSTvno) - 1)
            ' mAddInvoice is True only for the duration of this btnOk_Click call.
            btnOk_Click(Nothing, Nothing)
            txtAddInvoice.Text = ""
            txtAddInvoice.Focus()
            mAddInvoice = False
        End If
    End Sub

    Private Sub txtAddInvoice_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAddInvoice.GotFocus
        txtAddInvoice.SelectAll()
    End Sub
    Private Sub txtAddInvoice_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAddInvoice.KeyDown
        If e.KeyCode = Keys.Enter Then btnAddInvoice.Focus()
    End Sub

    ''' <summary>
    ''' Fetches the entries of one transaction that the service reports as invalid and marks each
    ''' one 'F' with its validation message. The local mGSTvno hides the form-level variable of the
    ''' same name.
    ''' </summary>
    Private Sub Get_SaleInvoice(ByVal lTrnId As Integer, ByVal lFlag As String)

        Dim objJson_Rejected As JArray
        Dim objJson_PurBody As JObject

        Dim mGSTvno As String = ""
        Dim mIDMsg As String = ""
        Dim lSql As String = ""
        Dim lUrl As String = ""

        If lFlag = "B2BR" Or lFlag = "B2BUR" Then
            ' The transaction id is appended directly to the base URL, followed by the query for
            ' invalid entries.
            lUrl = mUrl_GetPurInvoice & lTrnId.ToString & "&=&type=Invalid"
        ElseIf lFlag = "CDN" Then
            lUrl = mUrl_GetPurCdn & lTrnId.ToString & "&=&type=Invalid"
        ElseIf lFlag = "EXPORT" Then
            lUrl = mUrl_GetPurExport & lTrnId.ToString & "&=&type=Invalid"
        End If

        Try
            mStrResponse = GetRequest(lUrl)

            objJson_PurBody = JObject.Parse(mStrResponse)
            objJson_Rejected = objJson_PurBody.GetValue("table")
            If objJson_Rejected IsNot Nothing Then
                ' mdt is form-level and is replaced by the rejected rows of this transaction.
                mdt = Newtonsoft.Json.JsonConvert.DeserializeObject(Of DataTable)(objJson_Rejected.ToString())
                If mdt.Rows.Count > 0 Then
                    For cnt As Integer = 0 To mdt.Rows.Count - 1

                        ' The whole rejected array is written to the same file once per row, and
                        ' B2BUR writes no file.
                        If lFlag = "B2BR" Then
                            CreateTextFile("GSTR2Failed_Invoices_" & lTrnId.ToString & ".txt", objJson_Rejected.ToString(), lFlag)
                        ElseIf lFlag = "CDN" Then
                            CreateTextFile("GSTR2Failed_CDN_" & lTrnId.ToString & ".txt", objJson_Rejected.ToString(), lFlag)
                        ElseIf lFlag = "EXPORT" Then
                            CreateTextFile("GSTR2Failed_Export_" & lTrnId.ToString & ".txt", objJson_Rejected.ToString(), lFlag)
                        End If

                        If lFlag = "CDN" Then
                            ' CDN entries are matched by reviseddcnoteno and the others by
                            ' invoiceno, and both are compared against GSTVnoParty.
                            mGSTvno = mdt.Rows(cnt)("reviseddcnoteno")
                            mIDMsg = mdt.Rows(cnt)("validationerror")
                        Else
                            mGSTvno = mdt.Rows(cnt)("invoiceno")
                            mIDMsg = mdt.Rows(cnt)("validationerror")
                        End If

                        ' Quotes in both the message and the number are doubled before they go
                        ' into the SQL text.
                        lSql = "update zzTmpUploadGSTR2 set IDResult='F' ,UploadMsg= '" & Replace(mIDMsg, "'", "''") & "' where GSTVnoParty in ('" & Replace(mGSTvno, "'", "''") & "')"
                        gda.InsertUpdateDeleteRecord(lSql)

                        ' This copy is not limited to the date range.
                        lSql = "update  SP1GstSumm s inner join zzTmpUploadGSTR2 Z  on (s.Vdt = z.Vdt and S.vtype = z.Vtyp and S.Vno = z.vno)  set  s.IDResult=z.idresult ,s.UploadMsg= z.UploadMsg   where z.GSTVnoParty = ('" & Replace(mGSTvno, "'", "''") & "')"
                        gda.InsertUpdateDeleteRecord(lSql)

                    Next
                End If
            End If
        Catch ex As Exception
            ' The log file name uses mStatusCode as left by the last request.
            CreateTextFile("Get" & lFlag & "_Errlog" & mStatusCode.ToString & ".txt", ex.Message, "ErrLog")
        End Try

    End Sub

End Class
