' Handles three jobs on the purchase-return form: searching the invoice grid, uploading tagged
' purchase, credit/debit note or import invoices in batches, and adding invoice numbers to a
' quoted list before the list is reloaded. The upload button passes the chosen invoice type to
' UploadFailed. UploadFailed builds each batch through GSTR2InvoiceData_Prisavo and the
' zzTmpUploadGSTR table, posts it as JSON, then writes the returned transaction id into
' zzTmpUploadGSTR2 and SP1GstSumm. The search handlers share mFindText, mFindNext and mFoundRow,
' so a repeated search resumes below the previous match.
Imports System.Data
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Data.SqlClient
Partial Public Class frmGSTR2
    Inherits System.Windows.Forms.Form

#Region "Invoice Detail related Codes"
    Private Sub cmbHSN_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbHSN.SelectedIndexChanged
        ' The selected HSN text is kept in mHSNno and passed to GSTR2InvoiceData_Prisavo on every
        ' upload batch.
        mHSNno = cmbHSN.SelectedItem.ToString
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        gbFind.Visible = False : GridInvoice.Focus()
    End Sub

    Private Sub btnFindOk_Click(sender As System.Object, e As System.EventArgs) Handles btnFindOk.Click
        ' Clearing mFindNext makes SearchGrid restart from the first row.
        mFindNext = False : SearchGrid()
    End Sub
    ''' <summary>
    ''' Grid row of the last match, or -1 when there is none; SearchGrid resumes from the row after
    ''' it.
    ''' </summary>
    Private mFoundRow As Integer

    Sub SearchGrid()
        Dim G As Integer
        ' The search starts again from the top when the text has changed or Find Next was not
        ' requested. Otherwise it resumes after row mFoundRow.
        If mFindText <> Trim(txtFind.Text) Then mFindNext = False
        If mFindNext = False Then mFindText = Trim(txtFind.Text)
        If mFindNext = False Then mFoundRow = -1
        If Trim(mFindText) <> "" Then
            Dim nStart As Integer = mFoundRow
            mFoundRow = -1
            For G = nStart + 1 To GridInvoice.Rows.Count - 1
                ' The blank rows that pad the list end the search.
                If IsDBNull(GridInvoice.Item("invoiceNo", G).Value) Then Exit For
                ' A row matches when the text occurs in the joined alias, customer, invoice
                ' number, status, GSTIN and date text. It also matches when the search text is
                ' numeric and equals the invoice value, so "1500" matches a value of 1500.00. A
                ' search text that evaluates to 0 never uses the value test.
                If InStr(GridInvoice.Item("altercode", G).Value + " " + GridInvoice.Item("customerName", G).Value + " " + GridInvoice.Item("invoiceNo", G).Value + " " + GridInvoice.Item("Status", G).Value + " " + GridInvoice.Item("customerGSTIN", G).Value + " " + GridInvoice.Item("invoiceDate", G).Value, mFindText) <> 0 Or (IIf(Val(mFindText) = 0, False, Val(GridInvoice.Item("invoiceValue", G).Value) = Val(mFindText))) Then
                    ' Only the first match below the start row is kept, and mFindNext stays True
                    ' so a later search with the same text continues from here.
                    mFoundRow = G : mFindNext = True : GoTo Label1
                End If
            Next G
        End If
Label1:
        gbFind.Visible = False

        If mFoundRow = -1 Then
            ' A miss resets mFindNext, so the next search starts from the top again.
            MsgBox(" Not Found", MsgBoxStyle.Information) : GridInvoice.Focus() : mFindNext = False
        Else

            GridInvoice.CurrentCell = GridInvoice.Item(0, mFoundRow)
            GridInvoice.Focus()
            ' For matches past row 13, the current cell passes through the row five above the
            ' match before it settles on column 1 of the match.
            If mFoundRow > 13 Then
                GridInvoice.CurrentCell = GridInvoice.Item(0, mFoundRow - 5)
            Else
                GridInvoice.CurrentCell = GridInvoice.Item(0, mFoundRow)

            End If
            GridInvoice.CurrentCell = GridInvoice.Item(1, mFoundRow)
            GridInvoice.Focus()

        End If
    End Sub

    Private Sub txtFind_GotFocus(sender As System.Object, e As System.EventArgs) Handles txtFind.GotFocus
        txtFind.SelectAll()
    End Sub
    Private Sub txtFind_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtFind.KeyPress
        ' Typed characters are upper-cased, so the search text is always upper case.
        e.KeyChar = UCase(e.KeyChar)
        ' Enter with unchanged text after a match acts as Find Next, because SearchGrid keeps
        ' mFindNext True after a hit.
        If e.KeyChar = Chr(13) Then SearchGrid()
        If e.KeyChar = Chr(27) Then gbFind.Visible = False
    End Sub
    Private Sub btnFindNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFindNext.Click
        mFindNext = True : SearchGrid()
    End Sub

    Private Sub btnInvoiceUpload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInvoiceUpload.Click
        Dim mSelectedInv As Integer = 0, lCount As Integer = 0
        Dim mTagFound As Boolean = False
        If IsDBNull(Me.grid_SaleInvoice.Item("invoiceNo", Me.grid_SaleInvoice.CurrentRow.Index).Value) Then Exit Sub
        Me.btnInvoiceUpload.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' The scan stops at the first row with a null Vno or at the first tagged row. It only
        ' checks that at least one row is tagged.
        For r As Integer = 0 To grid_SaleInvoice.RowCount - 1
            If IsDBNull(grid_SaleInvoice.Item("Vno", r).Value) Then Exit For
            If Me.grid_SaleInvoice.Item("Tag", r).Value = True Then lCount += 1 : mTagFound = True : Exit For
        Next
        If mTagFound = True Then
            ' B2BR and B2BUR also need rdPurchaseStatus checked. If no branch matches, nothing is
            ' uploaded.
            If rdStatusB2BR.Checked = True And rdPurchaseStatus.Checked = True Then
                UploadFailed("B2BR")
            ElseIf rdStatusB2BUR.Checked = True And rdPurchaseStatus.Checked = True Then
                UploadFailed("B2BUR")
            ElseIf rdCdnStatus.Checked = True Then
                UploadFailed("CDN")
            ElseIf rdIMPGStatus.Checked = True Then
                UploadFailed("EXPORT")
            End If
        Else
            MessageBox.Show("Please Tag Atleast One Invoice.")
        End If
    End Sub

    Private Sub UploadFailed(lSaleType As String, Optional lStatusvno As String = "")
        Dim lRet As Boolean
        Dim lResponseObj As JObject
        Dim ljArr1 As JArray
        Dim mSndInvData As String = "", mJsonParams As String = "", lInvoiceNos As String = "", lPostData As String
        Dim dtSaleDetails As New DataTable
        Dim dtTran As New DataTable
        Dim lListKey As String = "", lurl As String
        Dim mLastBatch As Integer = gBatch
        lPostData = ""
        Application.DoEvents()
        Try
            ' A failed connection check is only logged, and the upload still goes ahead.
            If CheckForInternetConnection() = False Then CreateTextFile("GSTR2SaleInv.txt", "No Internet Connection", "ErrLog")
        Catch ex As Exception
        End Try
        ' The sale type picks the JSON list key and the endpoint. The purchase and CDN types have
        ' their own keys, and every other type posts to the export URL.
        If lSaleType = "B2BR" Or lSaleType = "B2BUR" Then
            lListKey = "purchaseinvoicelist"
            lurl = mUrl_PurInvoice
        ElseIf lSaleType = "CDN" Then
            lListKey = "purchasecdnlist"
            lurl = mUrl_PurCdn
        Else
            lurl = mUrl_PurExport
        End If
        Dim lRow As Integer
        Dim lCnt As Integer = grid_SaleInvoice.RowCount
        If lCnt = 0 Then Exit Sub
        ShowHideMessage(True, "Uploading data please wait !!!")
        ProgressBar1.Visible = True : ProgressBar1.Minimum = 0 : ProgressBar1.Maximum = lCnt
        Try
            For lRow = 0 To lCnt - 1
                ProgressBar1.Value = ProgressBar1.Value + 1
                ' Tagged invoice numbers pile up as a quoted, comma-separated SQL list, with
                ' embedded quotes doubled.
                If grid_SaleInvoice.Item("Tag", lRow).Value = True Then lInvoiceNos = lInvoiceNos + "'" + Replace(grid_SaleInvoice.Item("invoiceNo", lRow).Value.ToString, "'", "''") + "',"
                ' A batch is sent when the row count reaches mLastBatch or at the last row. With
                ' gBatch = 50 and lCnt = 120, requests go after rows 50, 100 and 120. The boundary
                ' moves on at every boundary, also one that passes with no tagged rows. With
                ' gBatch = 0 there is a single request at the end.
                If lInvoiceNos = "" And mLastBatch = lRow + 1 Then mLastBatch = mLastBatch + gBatch
                If lInvoiceNos <> "" And (mLastBatch = lRow + 1 OrElse lCnt = lRow + 1) Then
                    Try
                        ' Any earlier temp table is dropped first, and errors are ignored, for
                        ' example when the table does not exist.
                        gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR")
                    Catch ex2 As Exception
                    End Try
                    ' Strips the trailing comma left by the list-building step.
                    lInvoiceNos = lInvoiceNos.Substring(0, Len(lInvoiceNos) - 1)
                    lRet = GSTR2InvoiceData_Prisavo(Format(dtpFrom.Value, "dd-MMM-yyyy"), Format(dtpTo.Value, "dd-MMM-yyyy"), lInvoiceNos, lSaleType, mHSNno, rdvdt.Checked)
                    If lRet Then
                        dtSaleDetails = gda.GetDataTable("select * from zzTmpUploadGSTR")
                        mJsonParams = JsonConvert.SerializeObject(dtSaleDetails)
                        If dtSaleDetails.Rows.Count > 0 Then
                            ' The table rows are serialised as a JSON array under the list key,
                            ' for example {"purchaseinvoicelist":[...]}.
                            lPostData = "{""" + lListKey + """:" + mJsonParams + "}"
                            ' Every batch post waits two seconds first.
                            System.Threading.Thread.Sleep(2000)
                            mStrResponse = methodRequest(lurl, lPostData, "POST", lSaleType)
                            CreateTextFile2("PurchaseDet_" + Replace(DateTime.Now, ":", ".") + ".txt", mStrResponse + lPostData, "ErrLog")

                            ' On an error status the remaining batches are abandoned. Exit Sub
                            ' still runs the Finally block, but DropTempTables below is skipped.
                            If CheckStatusErr() = True Then CreateTextFile("PurInv_Errlog" + mStatusCode.ToString + ".txt", mStrResponse, "ErrLog") : ProgressBar1.Value = 0 : ProgressBar1.Visible = False : Exit Sub
                            ' The marked range runs from the start of the current batch to lRow.
                            ' With gBatch = 50 and 120 rows, the last batch has mLastBatch = 150
                            ' and lRow = 119, so rows 100 to 119 are marked.
                            MarkSent(grid_SaleInvoice, mLastBatch - gBatch, lRow, True)
                            lResponseObj = JObject.Parse(mStrResponse)
                            Dim lTransID As JValue
                            lTransID = lResponseObj.GetValue("transid")
                            If lTransID IsNot Nothing Then
                                If Me.ChkShowAllSale.Checked = True Or Me.chkShowAllCDN.Checked Or Me.chkShowAllExp.Checked Then
                                    ' With a show-all option checked, earlier results for these
                                    ' invoices are cleared in both tables before the new
                                    ' transaction id is written.
                                    gda.InsertUpdateDeleteRecord("update zzTmpUploadGSTR2 set IDResult ='', TransId=0 ,uploadmsg=''  where GSTVnoParty in (" + lInvoiceNos + ")")
                                    gda.InsertUpdateDeleteRecord("update s set s.IDResult = z.IDResult,s.TransId = z.TransId,s.uploadmsg = z.uploadmsg from SP1GstSumm S  inner join zzTmpUploadGSTR2 z  on (s.Vdt = z.Vdt and S.vtype = z.Vtyp and S.Vno = z.vno)  where s.vdt >= '" + Format(dtpFrom.Value, "dd-MMM-yyyy") + "' and s.vdt <= '" + Format(dtpTo.Value, "dd-MMM-yyyy") + "' and z.GSTVnoParty in (" + lInvoiceNos + ")")
                                End If
                                ' Status 'P' and the returned transaction id go into
                                ' zzTmpUploadGSTR2 first. They are then copied into SP1GstSumm,
                                ' matched on date, type and number and limited to the selected
                                ' date range.
                                gda.InsertUpdateDeleteRecord("update zzTmpUploadGSTR2 set IDResult ='P', TransId=" + CStr(CLng(Val(lTransID.ToString))) + " where GSTVnoParty in (" + lInvoiceNos + ")")
                                gda.InsertUpdateDeleteRecord("update s set s.IDResult =z.IDResult, s.TransId = z.TransId from SP1GstSumm S  inner join zzTmpUploadGSTR2 Z  on (s.Vdt = z.Vdt and S.vtype = z.Vtyp and S.Vno = z.vno)  where s.vdt >= '" + Format(dtpFrom.Value, "dd-MMM-yyyy") + "' and s.vdt <= '" + Format(dtpTo.Value, "dd-MMM-yyyy") + "'  and z.GSTVnoParty in (" + lInvoiceNos + ")")
                                Get_SaleInvoice(CInt(lTransID), lSaleType)
                            End If
                        End If
                    End If
                    ' The list resets and the boundary advances after each sent batch, even when
                    ' the builder returned False or produced no rows.
                    lInvoiceNos = "" : mLastBatch = mLastBatch + gBatch
                End If
            Next
        Catch ex As System.Data.SqlClient.SqlException
            Dim Linenumber As Integer = 0
            ' The source line number is taken from the text after the last space in the stack
            ' trace, and 0 is used when that text is not a number.
            If Integer.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), Linenumber) Then Else Linenumber = 0
            CreateTextFile("GSTR2PurInvSQL_Errlog_" + Replace(DateTime.Now, ":", ".") + ".txt", ex.Message + vbNewLine + " ErrorLine " + CStr(Linenumber), "ErrLog")
        Catch ex As System.IO.IOException
            Dim Linenumber As Integer = 0
            If Integer.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), Linenumber) Then Else Linenumber = 0
            CreateTextFile("GSTR2PurInvIO_Errlog_" + Replace(DateTime.Now, ":", ".") + ".txt", ex.Message + vbNewLine + " ErrorLine " + CStr(Linenumber), "ErrLog")
        Catch ex As Exception
            Dim Linenumber As Integer = 0
            If Integer.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), Linenumber) Then Else Linenumber = 0
            CreateTextFile("GSTR2PurInv_Errlog_" + Replace(DateTime.Now, ":", ".") + ".txt", ex.Message + vbNewLine + " ErrorLine " + CStr(Linenumber), "ErrLog")
        Finally
            dtSaleDetails = Nothing : ljArr1 = Nothing : lResponseObj = Nothing
            ShowHideMessage(False, "Generating Data Please wait...") : ProgressBar1.Value = 0 : ProgressBar1.Visible = False
        End Try
        DropTempTables()
    End Sub

    Private Sub btnAddInvoice_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddInvoice.Click
        If txtAddInvoice.Text <> "" Then
            mAddInvoice = True
            ' Appends the entry as a quoted item, then removes the trailing comma. Starting from
            ' an empty list, AB1 gives 'AB1', and adding CD2 then gives 'AB1','CD2'.
            mGSTvno = mGSTvno & IIf(mGSTvno = "", "'", ",'") & Replace(txtAddInvoice.Text, "'", "''") & "',"
            mGSTvno = Strings.Left(mGSTvno, Len(mGSTvno) - 1)
            ' mAddInvoice is True only while btnOk_Click runs for the added invoice.
            btnOk_Click(Nothing, Nothing)
            txtAddInvoice.Text = "" : txtAddInvoice.Focus() : mAddInvoice = False
        End If
    End Sub

    Private Sub txtAddInvoice_GotFocus(sender As System.Object, e As System.EventArgs) Handles txtAddInvoice.GotFocus
        txtAddInvoice.SelectAll()
    End Sub

    Private Sub txtAddInvoice_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtAddInvoice.KeyDown
        ' Enter only moves focus to the Add button. The invoice is added when that button is
        ' clicked.
        If e.KeyCode = Keys.Enter Then btnAddInvoice.Focus()
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        ' Restores btnExit as the form's Cancel button, then re-enables the month and invoice
        ' panels and closes the invoice frame.
        Me.CancelButton = btnExit
        Me.gBMonthInput.Enabled = True : Me.GBInvoiceDetails.Enabled = True : Me.CancelButton = btnExit
        Me.FraInvoice.Visible = False : GridInvoice.Focus()
    End Sub

#End Region
End Class
