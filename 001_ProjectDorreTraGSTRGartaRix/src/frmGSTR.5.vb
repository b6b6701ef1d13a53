' Event handlers for a GSTR grid form cover three jobs: searching the invoice grid, deleting
' uploaded invoices through a web request, and linking a voucher to a reference invoice number.
' Delete requests go through methodRequest; the reply is kept in the shared field mStrResponse,
' parsed with Newtonsoft JObject, and a local row in SP1GstSumm is reset when the service reports
' a deletion. Reference linking writes to Salepurchase1 and zzTmpUploadGSTR1 through gda, then
' reloads GridInvoice and its total labels. Grid loops stop at the first row whose invoice number
' is DBNull, because the grid is padded with blank rows.
Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq

Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Input is upper-cased first. Enter runs SearchGrid and Escape hides the find panel, so the
    ''' box works without the buttons.
    ''' </summary>
    Private Sub txtFind_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFind.KeyPress
        e.KeyChar = UCase(e.KeyChar)
        If e.KeyChar = Chr(Keys.Enter) Then
            SearchGrid()
        End If
        If e.KeyChar = Chr(Keys.Escape) Then
            Me.gbFind.Visible = False
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.gbFind.Visible = False
        Me.GridInvoice.Focus()
    End Sub

    Private Sub btnFindOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindOk.Click
        ' mFindNext is shared with SearchGrid, and clearing it here makes the OK button run
        ' SearchGrid with the flag false.
        mFindNext = False
        SearchGrid()
    End Sub
    Private Sub txtAddInvoice_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAddInvoice.GotFocus
        Me.txtAddInvoice.SelectAll()
    End Sub

    Private Sub txtAddInvoice_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAddInvoice.KeyDown
        If e.KeyCode = Keys.Enter Then
            Me.btnAddInvoice.Focus()
        End If
    End Sub
    Private Sub dtpTo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dtpTo.Validating
        ' Cancelling keeps focus on dtpTo while the From date is later than the To date, so an
        ' inverted range can't be left behind.
        If (dtpFrom.Value > dtpTo.Value) Then
            e.Cancel = True
        End If
    End Sub

    Private Sub cmbMonth_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMonth.SelectedIndexChanged
        PickDate()
    End Sub
    Private Sub cmbHSN_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbHSN.SelectedIndexChanged
        ' The chosen HSN text is kept in the form-level mHSNno for other methods to read.
        mHSNno = cmbHSN.SelectedItem.ToString()
    End Sub
    Private Sub CmbYear_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbYear.SelectedIndexChanged
        PickDate()
    End Sub
    Private Sub ChkShowAN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkShowSaleAmend.CheckedChanged

    End Sub

    Private Sub chkShowCDNAmend_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowCDNAmend.CheckedChanged

    End Sub

    Private Sub chkShowExpAmend_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowExpAmend.CheckedChanged

    End Sub
    ''' <summary>
    ''' Sends one delete request for a single invoice number. lFlag picks the endpoint and JSON key:
    ''' INVOICE and EXPORT send an invclist array, and CDN sends a cdnlist array. If lFlag matches
    ''' none of the three, url and the body stay empty.
    ''' </summary>
    Private Sub Delete_Invoice(ByVal lTransId As Integer, ByVal lvno As String, ByVal lFlag As String)

        Dim mStrRequest As String = ""
        Dim jsons As String = ""
        Dim url As String = ""
        Dim lStatusType As String

        Try
            lStatusType = "valid"
            If lFlag = "INVOICE" Then
                ' The number is placed between quotes as the only element of a JSON array, e.g.
                ' lvno INV1 gives {"invclist":["INV1"]}.
                mStrRequest = "{""invclist"":[""" + lvno + """]}"
                url = mUrl_SaleDelete + "?transid=" & lTransId & "&=&type=" + lStatusType
            ElseIf lFlag = "CDN" Then
                mStrRequest = "{""cdnlist"":[""" + lvno + """]}"
                url = mUrl_CdnDelete + "?transid=" & lTransId & "&=&type=" + lStatusType
            ElseIf lFlag = "EXPORT" Then
                mStrRequest = "{""invclist"":[""" + lvno + """]}"
                url = mUrl_ExportDelete + "?transid=" & lTransId & "&=&type=" + lStatusType
            End If

            ' The reply goes into the shared mStrResponse, which CheckStatusErr and both error-log
            ' paths read afterwards.
            mStrResponse = methodRequest(url, mStrRequest, "POST", "")

            ' On an error status the raw reply is saved to a file whose name includes mStatusCode,
            ' and nothing local changes.
            If CheckStatusErr() = True Then
                CreateTextFile("SaleDel_Errlog" & mStatusCode.ToString & ".txt", mStrResponse, "ErrLog")
                Exit Sub
            End If

            Dim meObj As JObject = JObject.Parse(mStrResponse)
            ' The count is read only from the first element of the Result array. When Result is
            ' absent, mCntInvNo stays 0 and no local update runs. An empty array throws and lands
            ' in the Catch.
            Dim meArray As JArray = DirectCast(meObj.GetValue("Result"), JArray)
            Dim mCntInvNo As Integer
            If Not meArray Is Nothing Then
                mCntInvNo = CInt(meArray(0).SelectToken("Deleted_Invc_Count"))
            End If

            If mCntInvNo > 0 Then
                ' When the service confirms a deletion, the voucher's Transid goes back to 0 and
                ' IdResult is cleared, matched by GST voucher number.
                gda.InsertUpdateDeleteRecord("update SP1GstSumm Set Transid=0,IdResult = '' where Gstvno='" & lvno.Replace("'", "''") & "'", 0)
            End If
        Catch ex As Exception
            ' Any exception, including a parse failure, logs whatever reply text is held at that
            ' moment, under the same file-name pattern.
            CreateTextFile("SaleDel_Errlog" & mStatusCode.ToString & ".txt", mStrResponse, "ErrLog")
        End Try
    End Sub

    Private Sub RdValid_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RdValid.CheckedChanged
        ' Tags are cleared before reloading so checks from the previous list aren't carried into
        ' the new one.
        chkTagAll.Checked = False
        Dim mGridGstr1Type As String
        ' CheckedChanged also fires when the button is unchecked, so the list is reloaded only
        ' when it becomes checked. Valid mode shows Delete and hides Upload.
        If RdValid.Checked = True Then
            btnInvoiceDel.Visible = True
            btnInvoiceUpload.Visible = False
            If rdSaleStatus.Checked = True Then
                mGridGstr1Type = "INVOICE"
                GetSale_Invoices_Status(mGridGstr1Type)
            ElseIf rdExportStatus.Checked = True Then
                mGridGstr1Type = "EXPORT"
                GetSale_Invoices_Status(mGridGstr1Type)
            ElseIf rdCdnStatus.Checked = True Then
                mGridGstr1Type = "CDN"
                GetSale_Invoices_Status(mGridGstr1Type)
            End If
        End If

    End Sub
    Private Sub btnInvoiceDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInvoiceDel.Click
        Dim lvnolistupload As New List(Of String)
        Me.btnInvoiceDel.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ShowHideMessage(True, "Generating Data Please wait...")
        ' Rows are handled in grid order, with one blocking request per tagged row. The loop ends
        ' at the first padding row, whose invoiceNo is DBNull. The grid isn't reloaded here.
        For i As Integer = 0 To Me.grid_SaleInvoice.RowCount - 1
            If IsDBNull(Me.grid_SaleInvoice.Item("invoiceNo", i).Value) = True Then
                Exit For
            End If
            ' The status radio selected at click time decides the endpoint used for every row. If
            ' none is checked, tagged rows are skipped.
            If Me.grid_SaleInvoice.Item("Tag", i).Value = True Then
                If Me.rdSaleStatus.Checked = True Then
                    Delete_Invoice(Me.grid_SaleInvoice.Item("transid", i).Value, Me.grid_SaleInvoice.Item("invoiceNo", i).Value, "INVOICE")
                ElseIf Me.rdCdnStatus.Checked = True Then
                    Delete_Invoice(Me.grid_SaleInvoice.Item("transid", i).Value, Me.grid_SaleInvoice.Item("invoiceNo", i).Value, "CDN")
                ElseIf Me.rdExportStatus.Checked = True Then
                    Delete_Invoice(Me.grid_SaleInvoice.Item("transid", i).Value, Me.grid_SaleInvoice.Item("invoiceNo", i).Value, "EXPORT")
                End If

            End If
        Next
        Me.btnInvoiceDel.Cursor = System.Windows.Forms.Cursors.Default
        ShowHideMessage(False, "Generating Data Please wait...")
    End Sub
    Private Sub chkTagAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTagAll.CheckedChanged
        ' Checking tags only real rows, stopping at the first DBNull invoice number. Unchecking
        ' clears every row, padding included.
        If Me.chkTagAll.Checked = True Then
            For Each lRow As DataGridViewRow In Me.grid_SaleInvoice.Rows
                If IsDBNull(Me.grid_SaleInvoice.Item("invoiceNo", lRow.Index).Value) = True Then
                    Exit For
                End If
                DirectCast(lRow.Cells("Tag"), DataGridViewCheckBoxCell).Value = True
            Next
        Else
            For Each lRow As DataGridViewRow In Me.grid_SaleInvoice.Rows
                DirectCast(lRow.Cells("Tag"), DataGridViewCheckBoxCell).Value = False
            Next
        End If
    End Sub

    Private Sub btnInvoiceUpload_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInvoiceUpload.Click
        Dim lRow As Integer = 0
        Dim lRowCheckCnt As Integer = 0
        Dim lTagChecked As Boolean = False
        ' Clicking while a padding row is current does nothing.
        If IsDBNull(Me.grid_SaleInvoice.Item("invoiceNo", Me.grid_SaleInvoice.CurrentRow.Index).Value) = True Then Exit Sub
        btnInvoiceUpload.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' This loop only detects whether any row is tagged. It exits at the first tagged row, so
        ' lRowCheckCnt ends at 0 or 1. This loop checks Vno for the padding row, while the line
        ' above checks invoiceNo.
        For lRow = 0 To Me.grid_SaleInvoice.RowCount - 1
            If IsDBNull(Me.grid_SaleInvoice.Item("Vno", lRow).Value) = True Then
                Exit For
            End If
            If Me.grid_SaleInvoice.Item("Tag", lRow).Value = True Then
                lRowCheckCnt = lRowCheckCnt + 1
                lTagChecked = True
                Exit For
            End If
        Next
        If lTagChecked = True Then
            ' Upload runs only in Invalid mode, with B2B, CDN or EXPORT taken from the status
            ' radio. In any other mode a tagged selection does nothing.
            If rdSaleStatus.Checked = True And RdInvalid.Checked = True Then
                UploadDataPRISAVO_Failed("B2B", "", False)
            ElseIf rdCdnStatus.Checked = True And RdInvalid.Checked = True Then
                UploadDataPRISAVO_Failed("CDN", "", False)
            ElseIf rdExportStatus.Checked = True And RdInvalid.Checked = True Then
                UploadDataPRISAVO_Failed("EXPORT", "", False)
            End If
        Else
            MessageBox.Show("Please Tag Atleast One Invoice.")
        End If
    End Sub

    Private Sub BtnExitRef_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnExitRef.Click
        TxtInvoiceRef.Text = ""
        ' The form's Cancel key goes back to btnExit, and both group boxes are enabled again,
        ' undoing the reference-entry state.
        Me.CancelButton = btnExit
        gBMonthInput.Enabled = True
        Me.GBInvoiceDetails.Enabled = True
        Me.CancelButton = btnExit
        FraUpdateRef.Visible = False
        GridInvoice.Focus()
    End Sub
    ''' <summary>
    ''' Links the current GridInvoice voucher to an earlier invoice found by its GST number, then
    ''' rebuilds the grid and totals from zzTmpUploadGSTR1 and closes the reference panel.
    ''' </summary>
    Private Sub btnUpdateRef_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdateRef.Click
        Dim mrdr As SqlDataReader
        Dim lVno As Long = 0
        Dim lVtype As String = ""
        Dim mUpdSql As String = ""
        Dim ltmpInvoiceDate As DateTime
        Dim mDataTable As DataTable
        Dim mDataTableSum As DataTable

        If TxtInvoiceRef.Text = "" Then
            MsgBox("Please Enter Valid Invoice No.", MsgBoxStyle.Information)
            TxtInvoiceRef.Focus()
            Exit Sub
        End If
        ' Voucher number, type and date of the current grid row identify the record that will
        ' receive the reference.
        lVno = GridInvoice("Vno", GridInvoice.CurrentRow.Index).Value
        lVtype = GridInvoice("Vtype", GridInvoice.CurrentRow.Index).Value
        ltmpInvoiceDate = Format(CDate(GridInvoice("invoiceDate", GridInvoice.CurrentRow.Index).Value), "dd-MMM-yyyy")
        ' The match must carry the typed GST number, be dated on or before the DTFromRef date, and
        ' have an amount above the current row's invoiceValue1. Only the first row the reader
        ' returns is used.
        mrdr = gda.GetRecords("Select * from Salepurchase1 where gstvno='" & TxtInvoiceRef.Text.Replace("'", "''") & "' and vdt<='" & Format((DTFromRef.Value), "dd-MMM-yyyy") & "'  and amt > " & GridInvoice("invoiceValue1", GridInvoice.CurrentRow.Index).Value)
        If mrdr.HasRows = True Then
            mrdr.Read()
            ' The found voucher's date, type and number are copied into the current voucher's mref
            ' fields.
            mUpdSql = "Update salepurchase1 set mrefvdt='" & Format(mrdr("vdt"), "dd-MMM-yyyy") & "',mrefvtype ='" & mrdr("vtyp").ToString().Replace("'", "''") & "' ,mrefvno=" & mrdr("vno") & _
                     " where vdt='" & Format((ltmpInvoiceDate), "dd-MMM-yyyy") & "' and vtyp ='" & lVtype.Replace("'", "''") & "' and vno=" & lVno
            ' The reader is closed before the two updates run through gda.
            mrdr.Close()
            gda.InsertUpdateDeleteRecord(mUpdSql, 0)
            ' The typed number and the DTFromRef date are stored on the temporary upload row, so
            ' the reloaded grid shows them as RefGstVno.
            gda.InsertUpdateDeleteRecord("Update zzTmpUploadGSTR1 set RefGstVno='" & TxtInvoiceRef.Text.Trim().Replace("'", "''") & "',RefGstVdt='" & Format((Me.DTFromRef.Value), "dd-MMM-yyyy") & "' where vdt='" & Format((ltmpInvoiceDate), "dd-MMM-yyyy") & "' and vtyp ='" & lVtype.Replace("'", "''") & "' and vno=" & lVno, 0)
        Else
            mrdr.Close()
            MsgBox("Invoice Not Found", MsgBoxStyle.Information)
            TxtInvoiceRef.Focus()
            Exit Sub
        End If

        ' invoiceValue is signed: DN and R-plus-digit types such as R1 are negated, and
        ' invoiceValue1 keeps the raw amount. Example: an invoice of 300 and a DN of 100 sum to
        ' 200 signed and 400 raw.
        mStrsql = " select Altercode as altercode,PartyName as customerName,statecode,GSTNo  as customerGSTIN,GSTvno as invoiceNo," & _
                   "convert(varchar(10),vdt,103)  as invoiceDate,  (Amt  * case when vtyp in ('DN') or Vtyp Like 'R[0-9]' then -1 else 1 end) as invoiceValue," & _
                   "case when IdResult = 'F' then 'Failed' else '' end as Status,Vno as Vno,Vtyp as Vtype,Amt as invoiceValue1,RefGstVno " & _
                   " from zzTmpUploadGSTR1 where vno1=3 " & _
                   " group by altercode,PartyName,statecode,GSTNo,GSTvno,vdt,Amt,IdResult,Vno,Vtyp,RefGstVno " & _
                   " order by PartyName,vdt,Vtyp,vno"
        ' Returns a single row of totals. The first four columns use the same sign rule, the last
        ' three are unsigned, and isnull turns an empty set into 0.
        mUpdSql = "select isnull(sum(GSTOn * case when vtyp in ('DN') or Vtyp Like 'R[0-9]' then -1 else 1 end),0) as taxable, " & _
                 "isnull(sum(CGSTAmt * case when vtyp in ('DN') or Vtyp Like 'R[0-9]' then -1 else 1 end),0) as Cgstamt, " & _
                 " isnull(Sum(SGSTAmt * case when vtyp in ('DN') or Vtyp Like 'R[0-9]' then -1 else 1 end),0) as Sgstamt, " & _
                 "isnull(Sum(IGSTAmt * case when vtyp in ('DN') or Vtyp Like 'R[0-9]' then -1 else 1 end),0) as Igstamt, " & _
                 " isnull(sum(CGSTAmt),0) as Cgstamt1,isnull(Sum(SGSTAmt),0) as Sgstamt1,isnull(Sum(IGSTAmt),0) as Igstamt1" & _
                 " from zzTmpUploadGSTR1 where vno1=3  "
        mDataTable = gda.GetDataTable(mStrsql)
        mDataTableSum = gda.GetDataTable(mUpdSql)

        Me.lblTotalRec.Text = mDataTable.Rows.Count
        If mDataTable.Rows.Count > 0 Then
            Dim rows = (From row In mDataTable _
                      Select (row.Field(Of String)("invoiceNo"))).ToList()
            ' Builds a quoted, comma-separated list such as 'A1','B2' from every invoice number,
            ' stored in the shared mAllGSTvno.
            mAllGSTvno = String.Join("','", rows.ToArray)
            mAllGSTvno = "'" & mAllGSTvno & "'"
            ' Each label shows the absolute value of a total. The first four come from signed sums
            ' and the last four from unsigned ones. The whole block is skipped when no rows are
            ' loaded.
            Me.lblTotInvAmt.Text = Format(System.Math.Abs(Convert.ToDouble(mDataTable.Compute("SUM(invoiceValue)", String.Empty))), "0.00")
            Me.lblTotTaxable.Text = Format(System.Math.Abs(Convert.ToDouble(mDataTableSum.Compute("SUM(Cgstamt)", String.Empty))), "0.00")
            Me.lblTotTaxAmt.Text = Format(System.Math.Abs(Convert.ToDouble(mDataTableSum.Compute("SUM(Sgstamt)", String.Empty))), "0.00")
            Me.lblTotIgstAmt.Text = Format(System.Math.Abs(Convert.ToDouble(mDataTableSum.Compute("SUM(Igstamt)", String.Empty))), "0.00")
            Me.lblInvTot.Text = Format(System.Math.Abs(Convert.ToDouble(mDataTable.Compute("SUM(invoiceValue1)", String.Empty))), "0.00")
            Me.lblCgstTot.Text = Format(System.Math.Abs(Convert.ToDouble(mDataTableSum.Compute("SUM(Cgstamt1)", String.Empty))), "0.00")
            Me.lblSgstTot.Text = Format(System.Math.Abs(Convert.ToDouble(mDataTableSum.Compute("SUM(Sgstamt1)", String.Empty))), "0.00")
            lbligsttot.Text = Format(System.Math.Abs(Convert.ToDouble(mDataTableSum.Compute("SUM(Igstamt1)", String.Empty))), "0.00")
        End If
        If mDataTable.Rows.Count < 15 Then
            ' The loop adds blank rows from the current count up to 15 inclusive. Ten rows gain
            ' six blanks and the table ends with 16. These are the DBNull rows that the loops
            ' above stop at.
            For i As Integer = mDataTable.Rows.Count To 15
                mDataTable.Rows.Add(mDataTable.NewRow())
            Next
        End If
        Me.GridInvoice.DataSource = mDataTable
        ' The cursor is reset to the first cell before InitGridInvoice and FillDetails run on the
        ' new data source.
        Me.GridInvoice.CurrentCell = GridInvoice(0, 0)
        InitGridInvoice()
        FillDetails()
        GridInvoice.Focus()
        ' Closes the reference panel and restores the Cancel button, the same as pressing Exit.
        BtnExitRef_Click(Nothing, Nothing)
    End Sub
    Private Sub TxtInvoiceRef_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtInvoiceRef.KeyDown
        ' Enter moves from the number to the date and then to the update button, so the panel can
        ' be filled from the keyboard.
        If e.KeyCode = Keys.Enter Then
            DTFromRef.Focus()
        End If
    End Sub
    Private Sub DTFromRef_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DTFromRef.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnUpdateRef.Focus()
        End If
    End Sub
    Private Sub TxtInvoiceRef_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtInvoiceRef.KeyPress
        Dim lEdt As TextBox
        Dim lEdtName As String

        lEdt = DirectCast(sender, TextBox)
        lEdtName = lEdt.Name.ToString

        ' Keys are upper-cased before the test. Only letters, digits, slash, hyphen and Backspace
        ' get through, and every other key is swallowed by setting Handled.
        e.KeyChar = UCase(e.KeyChar)

        If (lEdtName = "TxtInvoiceRef" And System.Text.RegularExpressions.Regex.IsMatch(e.KeyChar, "[A-Z/0123456789-]")) Or e.KeyChar = ChrW(Keys.Back) Then

            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Sets the DTFromRef default that btnUpdateRef uses as its latest allowed date.
    ''' </summary>
    Private Sub TxtInvoiceRef_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TxtInvoiceRef.Validating
        Dim lEdt As TextBox
        Dim lEdtName As String
        Dim mDr As SqlDataReader

        lEdt = DirectCast(sender, TextBox)
        lEdtName = lEdt.Name.ToString

        If lEdtName = "TxtInvoiceRef" Then
            ' Takes the most recent Salepurchase1 row with this GST number and copies its date.
            ' With no match, the date falls back to the current time.
            mDr = gda.GetRecords("Select top 1 * from Salepurchase1 where gstvno='" & TxtInvoiceRef.Text.Replace("'", "''") & "' order by vdt desc")
            If mDr.HasRows = True Then
                mDr.Read()
                DTFromRef.Value = mDr("vdt")
            Else
                DTFromRef.Value = Now
            End If
            mDr.Close()
        End If
    End Sub
End Class
