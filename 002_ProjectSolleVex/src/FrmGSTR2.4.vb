' Lets the user pick a month and year, then either list purchase records by category or list
' purchase records whose IdResult is 'F' along with their tax lines. btnOk_Click routes on the
' checked radio button: view modes hand off to FillPUR_INVOICE, while status modes open the
' gbGetSaleInvoice panel with SetgbGetPurInvoice and then call GetPUR_INVOICES_STATUS. That method
' builds a query in mStrsql over the dtpFrom–dtpTo range, binds and pads grid_SaleInvoice, then
' fills grid_InvalidSaleInvSummary from that grid's current row, so the current cell must be set
' first. PickMonth fills the month and year lists, and PickDate turns the chosen pair into the
' date range. Errors in the status path are written to log files rather than shown.
Partial Public Class frmGSTR2
    Inherits System.Windows.Forms.Form

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' This flag is never set to True here, and FillPUR_INVOICE does not read it.
        Dim lShowAll As Boolean = False
        ' Only one branch runs, taken in radio-button order; if no option is checked, the click
        ' does nothing.
        If rdB2BUR.Checked = True Then
            Label8.Text = "Total No. of Records (B2BUR) :"
            GBInvoiceDetails.Text = "B2BUR INVOICE"
            gbGetSaleInvoice.Visible = False
            FillPUR_INVOICE("INVOICE", "B2BUR", lShowAll)
        ElseIf rdB2BR.Checked = True Then
            Label8.Text = "Total No. of Records (B2BR) :"
            GBInvoiceDetails.Text = "B2BR INVOICE"
            gbGetSaleInvoice.Visible = False
            FillPUR_INVOICE("INVOICE", "B2BR", lShowAll)
        ElseIf rdIMPGView.Checked = True Then
            Label8.Text = "Total No. of Records (IMPG) :"
            GBInvoiceDetails.Text = "IMPG"
            gbGetSaleInvoice.Visible = False
            FillPUR_INVOICE("IMPG", "", lShowAll)
        ElseIf rdCdnView.Checked = True Then
            Label8.Text = "Total No. of Records (CDN) :"
            GBInvoiceDetails.Text = "PURCHASE CDN"
            gbGetSaleInvoice.Visible = False
            FillPUR_INVOICE("CDN", "", lShowAll)
        ElseIf rdPurchaseStatus.Checked = True Then
            GBInvoiceDetails.Text = "PURCHASE INVOICE STATUS"
            ' SetgbGetPurInvoice runs before the query because it checks rdStatusB2BR. The
            ' "INVOICE" call below therefore always gets the registered-GSTIN filter when it comes
            ' from this button.
            SetgbGetPurInvoice()
            GetPUR_INVOICES_STATUS("INVOICE")
        ElseIf rdCdnStatus.Checked = True Then
            GBInvoiceDetails.Text = "PURCHASE CDN STATUS"
            SetgbGetPurInvoice()
            GetPUR_INVOICES_STATUS("CDN")
        ElseIf rdIMPGStatus.Checked = True Then
            GBInvoiceDetails.Text = "IMPG STATUS"
            SetgbGetPurInvoice()
            GetPUR_INVOICES_STATUS("IMPG")
        End If

    End Sub

    ''' <summary>
    ''' lFlag selects one of three queries. Any other value leaves mStrsql holding whatever query
    ''' was built last.
    ''' </summary>
    Private Sub GetPUR_INVOICES_STATUS(ByVal lFlag As String)
        Dim dtPurInv As New DataTable
        Dim i As Integer
        Dim strWhere As String = ""

        ' The filter text ends in "and" so it can sit directly in front of the fixed conditions.
        ' It stays empty for CDN and IMPG.
        strWhere = ""

        'from sp1Gstsumm table 
        If lFlag = "INVOICE" And rdStatusB2BR.Checked Then
            strWhere = "a.GSTno <> '' and  "
        ElseIf lFlag = "INVOICE" And rdStatusB2BUR.Checked Then
            strWhere = "(a.GSTno = '' or a.GSTno is null) and  "
        End If

        Try
            If lFlag = "INVOICE" Then
                ' FillB2BR runs before the query is built.
                FillB2BR()
                ' The account is joined through TrfAc when it is filled, otherwise through acno.
                ' Both sides are compared as text. When acno is -1, the name comes from
                ' Narr1.
                mStrsql = "select iif(isnull(a.altercode),'',a.altercode) as altercode,iif(s1.acno = -1,s1.Narr1,a.Name) as customerName,a.statecode,a.GSTNo as customerGSTIN " & _
                " ,iif(isnull(s1.GSTVnoParty),'',s1.GSTVnoParty) as invoiceNo,format(GS.vdt,'dd/mm/yyyy') as invoiceDate,GS.BillAmt as invoiceValue,GS.UploadMsg as Reason,GS.Vno as [Vno],GS.Vtype as [Vtype] " & _
                " from (SP1GstSumm GS inner join Salepurchase1 s1 on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)) " & _
                " inner join Acm a on iif(s1.Trfac is null or s1.TrfAc = '',cstr(s1.acno),s1.TrfAc) = cstr(a.code) and " & _
                " iif(s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C',s1.slcd,a.slcd)  = a.slcd " & _
                " where " & strWhere & "  a.lorc <> 'I' and (S1.trntype = 'PB' or (S1.trntype='BR' and GS.Lorc = 'C')) and GS.IdResult = 'F' and GS.vdt between #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "# order by a.Name,GS.Vdt,GS.Vtype,GS.vno"

            ElseIf lFlag = "CDN" Then
                FillDNCN()
                mStrsql = "select iif(isnull(a.altercode),'',a.altercode) as altercode,iif(s1.acno = -1,s1.Narr1,a.Name) as customerName, a.statecode,a.GSTNo as customerGSTIN,iif(isnull(s1.GSTVnoParty),'',s1.GSTVnoParty) as invoiceNo, " & _
                " format(GS.vdt,'dd/mm/yyyy') as invoiceDate,GS.BillAmt as invoiceValue,GS.UploadMsg as Reason,s1.Vno as [Vno],GS.Vtype as Vtype " & _
                " from (SP1GstSumm GS inner join Salepurchase1 s1 on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)) " & _
                " inner join Acm a on iif(s1.Trfac is null or s1.TrfAc = '',cstr(s1.acno),s1.TrfAc) = cstr(a.code) and a.slcd = s1.slcd" & _
                " where (GS.vtype in ('ES') or (GS.vtype like 'DN' and (GS.Inout = 'I' or GS.Inout = '')) or (GS.vtype like 'PR' and S1.Rncn = '*')) and GS.IdResult = 'F' and GS.Rcm = 'N' and GS.lorc <> 'I' and " & _
                " GS.vdt between #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "# order by GS.Vdt,GS.Vtype,GS.vno"

            ElseIf lFlag = "IMPG" Then
                mStrsql = "select a.altercode,a.Name as customerName,a.statecode,a.GSTNo as customerGSTIN, " & _
                "iif(isnull(GS.GSTvno),'',GS.GSTvno) as invoiceNo,format(GS.vdt,'dd/mm/yyyy') as invoiceDate,GS.BillAmt as invoiceValue,GS.UploadMsg as Reason,GS.Vno as Vno,GS.Vtype as Vtype " & _
                " from (SP1GstSumm GS inner join Salepurchase1 s1 on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)) " & _
                " inner join Acm a on (a.code = s1.Acno and a.slcd = s1.slcd)" & _
                " where GS.vtype in ('PB') and GS.IdResult = 'F' and GS.lorc = 'I' and GS.Rcm = 'N' and GS.vdt between #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "# order by a.Name,GS.Vdt,GS.Vtype,GS.vno"
            End If
            ' All three status queries keep only rows with IdResult 'F'.
            dtPurInv = gda.GetDataTable(mStrsql)
            ' Pads the table with blank rows so cell (0,0) always exists below. For example, 3
            ' rows gives i = 3..15, which adds 13 rows for 16 in total. A table that already has
            ' exactly 15 rows is left at 15.
            If dtPurInv.Rows.Count < 15 Then
                For i = dtPurInv.Rows.Count To 15
                    dtPurInv.Rows.Add(dtPurInv.NewRow)
                Next
            End If
            grid_SaleInvoice.DataSource = dtPurInv
            AddDataGridColumns()
            grid_SaleInvoice.CurrentCell = grid_SaleInvoice(0, 0)
            FillInvalidPurInvSummary()
            InitGridGetPurInv()
            grid_SaleInvoice.Focus()
        Catch ex As Exception
            ' Only the exception message is logged; the grid keeps whatever it held before the
            ' failure.
            CreateTextFile("GSTR2InvalidPurInvoice_Errlog.txt", ex.Message, "ErrLog")
        Finally
            dtPurInv.Dispose()
            dtPurInv = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Looks up columns by the aliases shared by all three status queries. An alias missing from
    ''' the bound table would make these lookups fail. Vno and Vtype stay bound but hidden so the
    ''' detail query can read them.
    ''' </summary>
    Private Sub InitGridGetPurInv()
        With grid_SaleInvoice
            .ColumnHeadersDefaultCellStyle.Font = New Font("Palatino Linotype", 11, FontStyle.Bold)
            .DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 9)
            .Columns("altercode").Width = 80
            .Columns("customerName").Width = 225
            .Columns("statecode").Width = 90
            .Columns("customerGSTIN").Width = 120
            .Columns("invoiceNo").Width = 90
            .Columns("invoiceDate").Width = 85
            .Columns("invoiceValue").Width = 90
            .Columns("Reason").Width = 160
            .Columns("Vno").Visible = False
            .Columns("Vtype").Visible = False
            .Columns("invoiceValue").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("altercode").HeaderText = "Altercode"
            .Columns("customerName").HeaderText = "Customer Name"
            .Columns("statecode").HeaderText = "State Code"
            .Columns("customerGSTIN").HeaderText = "GSTIN"
            .Columns("invoiceNo").HeaderText = "Invoice"
            .Columns("invoiceDate").HeaderText = "Date"
            .Columns("invoiceValue").HeaderText = "Amount"
            .Columns("altercode").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("customerName").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("statecode").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("customerGSTIN").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("invoiceNo").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("invoiceDate").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("invoiceValue").SortMode = DataGridViewColumnSortMode.NotSortable
        End With
    End Sub

    ''' <summary>
    ''' Loads the tax lines from SP1Gst for the invoice in grid_SaleInvoice's current row. The key
    ''' is Vno, Vtype and date.
    ''' </summary>
    Private Sub FillInvalidPurInvSummary()
        Dim dtGet As DataTable
        Dim i As Integer
        Dim invoiceDate As String = "01-Jan-2000"
        Dim vno As Integer
        Dim Vtype As String
        Try
            ' Padding rows have a DBNull Vno. For those rows vno stays 0, Vtype unset and invoiceDate
            ' 01-Jan-2000, so the query below still runs with those values.
            If Not IsDBNull(grid_SaleInvoice.Item("Vno", grid_SaleInvoice.CurrentRow.Index).Value) Then
                vno = CInt(grid_SaleInvoice.Item("Vno", grid_SaleInvoice.CurrentRow.Index).Value)
                Vtype = CStr(grid_SaleInvoice.Item("Vtype", grid_SaleInvoice.CurrentRow.Index).Value)
                ' invoiceDate arrives as dd/mm/yyyy text from the status query. It is parsed with
                ' CDate under the current culture and reformatted into a dd-MMM-yyyy literal for
                ' the query.
                invoiceDate = Format(CDate(grid_SaleInvoice.Item("invoiceDate", grid_SaleInvoice.CurrentRow.Index).Value), "dd-MMM-yyyy")
            End If

            mStrsql = "select G.HSNCode as hsnsac,G.GSTOn as taxablevalue,G.IGSTPer as igstRate,G.IGSTAmt as igstAmount,G.CGSTPer as cgstRate,G.CGSTAmt as cgstAmount, " & _
            "G.SGSTPer as sgstRate,G.SGSTAmt as sgstAmount,G.TotQty as quantity,G.GSTCessPer as cessRate,G.GSTCessAmt as cessAmount from SP1Gst G where " & _
            "G.vno=" & vno & " and G.vtype='" & Vtype & "' and G.vdt=#" & invoiceDate & "#"
            dtGet = gda.GetDataTable(mStrsql)
            ' Same padding rule as the invoice grid, with a minimum of 6 rows. For example, 2 rows
            ' gives i = 2..5, which adds 4.
            If dtGet.Rows.Count < 5 Then
                For i = dtGet.Rows.Count To 5
                    dtGet.Rows.Add(dtGet.NewRow)
                Next
            End If
            grid_InvalidSaleInvSummary.DataSource = dtGet
            grid_InvalidSaleInvSummary.CurrentCell = grid_InvalidSaleInvSummary(0, 0)
            ' Column layout for the detail grid is handed to InitGridInvoiceDet once data and the
            ' current cell are in place.
            InitGridInvoiceDet(grid_InvalidSaleInvSummary)
        Catch ex As Exception
            CreateTextFile("GSTR2InvalidPurInvSummary_Errlog.txt", ex.Message, "ErrLog")
        Finally
            dtGet.Dispose()
            dtGet = Nothing
        End Try
    End Sub

    Private Sub AddDataGridColumns()
        ' Rebinding keeps the unbound checkbox column, so the Contains check stops a duplicate
        ' being added on each refresh.
        If (grid_SaleInvoice.Columns.Contains("Tag") = False) Then
            Dim checkColumn As New DataGridViewCheckBoxColumn
            checkColumn.HeaderText = ""
            checkColumn.Width = 30
            checkColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            checkColumn.Name = "Tag"
            grid_SaleInvoice.Columns.Insert(9, checkColumn)
        End If
    End Sub

    ''' <summary>
    ''' Enlarges and positions the status panel over the form. For invoice status it also shows the
    ''' B2BR/B2BUR choice, defaulting to B2BR.
    ''' </summary>
    Private Sub SetgbGetPurInvoice()
        gbGetSaleInvoice.Visible = True
        gbGetSaleInvoice.Height = 533
        gbGetSaleInvoice.Width = 1002
        gbGetSaleInvoice.Location = New Point(3, 15)

        If rdPurchaseStatus.Checked = True Then
            rdStatusB2BR.Visible = True
            rdStatusB2BUR.Visible = True
            rdStatusB2BR.Checked = True
        Else
            ' For CDN and IMPG, both sub-options are hidden and cleared, which matches the status
            ' query ignoring them for those flags.
            rdStatusB2BR.Visible = False
            rdStatusB2BUR.Visible = False
            rdStatusB2BR.Checked = False
            rdStatusB2BUR.Checked = False
        End If
    End Sub

    Private Sub PickDate()
        Dim dtCurrent As DateTime
        Dim strMonth As String = ""
        Dim strYear As Integer = 0
        Dim intMonth As Integer
        Try
            ' Parses the month abbreviation with the current culture, so the list entries must
            ' match that culture's "MMM" names.
            intMonth = DateTime.ParseExact(cmbMonth.SelectedItem.ToString, "MMM", System.Globalization.CultureInfo.CurrentCulture).Month
            ' In the current year, a month at or after the current month is clamped to the current
            ' month. For example, picking month 8 while in month 5 gives the range for month 5.
            If cmbYear.SelectedItem.ToString = Now.ToString("yyyy") AndAlso intMonth >= Now.Month Then
                dtCurrent = Now
                dtpFrom.Value = CDate("01-" & MonthName(dtCurrent.Month) & "-" & dtCurrent.Year)
                dtpTo.Value = CDate(DateTime.DaysInMonth(dtCurrent.Year, dtCurrent.Month) & "-" & MonthName(dtCurrent.Month) & "-" & dtCurrent.Year)
            Else
                strYear = cmbYear.SelectedItem.ToString
                strMonth = cmbMonth.SelectedItem.ToString
                dtpFrom.Value = CDate("01" & "-" & strMonth & "-" & strYear)
                ' DaysInMonth supplies the last day. For example, February in a leap year gives
                ' 29, so To becomes the 29th.
                dtpTo.Value = CDate(DateTime.DaysInMonth(strYear, intMonth) & "-" & strMonth & "-" & strYear)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Items are appended, so this is meant to run once per form. A second call would duplicate the
    ''' year and month entries.
    ''' </summary>
    Private Sub PickMonth()
        Dim intMonth As Integer = 1
        Dim strMonth As String
        Try
            cmbYear.Items.Add(Now.Year)
            cmbYear.Items.Add((Now.Year) - 1)
            cmbYear.SelectedIndex = 0

            For intMonth = 1 To 12
                strMonth = MonthName(intMonth, True)
                cmbMonth.Items.Add(strMonth)
            Next
            ' Selecting the current month depends on MonthName(..., True) producing the same text
            ' as Now.ToString("MMM").
            strMonth = Now.ToString("MMM")
            dtpFrom.Value = CDate("01-" & strMonth & "-" & Now.Year)
            cmbMonth.SelectedItem = strMonth
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpload.Click
        ' Blank padding rows have a DBNull invoiceNo, so uploading is skipped for them.
        If IsDBNull(GridInvoice.Item("invoiceNo", GridInvoice.CurrentRow.Index).Value) Then Exit Sub

        btnUpload.Cursor = Cursors.WaitCursor
        ' Only the four view modes upload. In a status mode the cursor flips and is restored
        ' without any upload.
        If rdB2BUR.Checked = True Then
            UploadDataKARVY("B2BUR", "", False)
        ElseIf rdB2BR.Checked = True Then
            UploadDataKARVY("B2BR", "", False)
        ElseIf rdCdnView.Checked = True Then
            UploadDataKARVY("CDN", "", False)
        ElseIf rdIMPGView.Checked = True Then
            UploadDataKARVY("IMPG", "", False)
        End If
        btnUpload.Cursor = Cursors.Default

    End Sub

End Class
