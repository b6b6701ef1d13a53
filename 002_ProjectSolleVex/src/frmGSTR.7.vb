' Backs the GSTR1 screen's invoice views and upload-status views on frmGSTR, plus its month and
' date pickers. The view radio buttons and btnOk_Click route to either FillSALE_INVOICE or
' GetSALE_INVOICES_STATUS. The status path binds a padded table of invoices to grid_SaleInvoice,
' adds a tag checkbox column, and shows the current row's tax lines in grid_InvalidSaleInvSummary.
' Blank padding rows carry DBNull keys, so each grid loop here stops at the first DBNull row.
' btnInvoiceUpload_Click needs at least one tagged row before calling UploadDataKARVY_Failed.
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports Newtonsoft.Json.Linq
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json

Imports System.Data.SqlClient

Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' lFlag selects the fill routine for INVOICE, CDN or EXPORT, and that routine runs before
    ''' zzTmpUploadGSTR1 is queried. Only rows with TransID other than zero are listed. Failures are
    ''' written to an error-log file whose name includes mStatusCode.
    ''' </summary>
    Private Sub GetSALE_INVOICES_STATUS(ByVal lFlag As String)
        Dim lTAB As New DataTable
        Dim lSQL As String = ""
        Try
            If lFlag = "INVOICE" Then
                FillB2bSale()
                mStrsql = "select iif(isnull(altercode),'',altercode) as Altercode, PartyName as customerName, statecode, GSTNo as customerGSTIN, GSTvno as invoiceNo,Format(vdt,'dd/mm/yyyy') as invoiceDate,Amt as invoiceValue,UploadMsg as Reason, Vno as Vno,Vtyp as Vtype,transid from zzTmpUploadGSTR1 where TransID <> 0 group by altercode,PartyName,statecode,GSTNo,GSTvno,vdt,Amt,UploadMsg,Vno,Vtyp,transid order by Vdt, Vtyp,vno"
            ElseIf lFlag = "CDN" Then
                FillDNCN()
                ' In the CDN query, every branch of the nested iif yields an empty customerGSTIN
                ' unless GSTNo is non-empty and appdt is earlier than vdt. For example, a blank
                ' GSTNo gives an empty value whatever Localcent and Amt are.
                mStrsql = "select  altercode , PartyName as customerName, statecode, iif(GSTNo = '' and Localcent = 'C' and Amt >= 250000,'',iif(GSTNo = '' and Localcent = 'L' and Amt < 250000,'',iif(gstno <> '' and (appdt < vdt),gstno,''))) as customerGSTIN, GSTvno as invoiceNo,format(vdt,'dd-mmm-yyyy') as invoiceDate,Amt as invoiceValue,UploadMsg as Reason, Vno as Vno,Vtyp as Vtype,transid from zzTmpUploadGSTR1 where TransID <> 0 group by altercode,PartyName,statecode,GSTNo,Localcent,appdt,GSTvno,vdt,Amt,UploadMsg,Vno,Vtyp,transid order by Vdt,Vtyp,vno"
            ElseIf lFlag = "EXPORT" Then
                FillExport()
                mStrsql = "select altercode,PartyName as customerName, statecode,GSTNo as customerGSTIN, iif(isnull(GSTvno),'',GSTvno) as invoiceNo,format(vdt,'dd-mmm-yyyy') as invoiceDate,Amt as invoiceValue,UploadMsg as Reason, Vno as Vno,Vtyp as Vtype,transid from zzTmpUploadGSTR1 where TransID <> 0 group by altercode,PartyName,statecode,GSTNo,GSTvno,vdt,Amt,UploadMsg,Vno,Vtyp,transid order by  Vdt, Vtyp , vno"
            End If

            lTAB = gda.GetDataTable(mStrsql)
            ' Pads the table with blank rows from the current count up to index 15. Three result
            ' rows get 13 blank rows added, for 16 in all. The blank rows come after the data,
            ' which is why later loops stop at the first DBNull.
            If lTAB.Rows.Count < 15 Then
                Dim i As Integer = lTAB.Rows.Count
                While i <= 15
                    lTAB.Rows.Add(lTAB.NewRow())
                    i = i + 1
                End While
            End If
            grid_SaleInvoice.DataSource = lTAB
            ' Order matters here: the tag column is added after binding, row 0 is made current,
            ' and only then is the summary grid filled for that row.
            AddDataGridColumns()
            grid_SaleInvoice.CurrentCell = grid_SaleInvoice(0, 0)
            FillInvalidSaleInvSummary()
            InitGridGetSaleInv()

            grid_SaleInvoice.Focus()

        Catch ex As Exception
            CreateTextFile("GSTR1InvalidSaleInvoice_Errlog" & mStatusCode.ToString & ".txt", ex.Message, "ErrLog")
        Finally
            lTAB.Dispose()
            lTAB = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The Contains check keeps repeated rebinds from adding a second "Tag" column. The column is
    ''' placed at position 9 of the grid's columns.
    ''' </summary>
    Private Sub AddDataGridColumns()
        If Not grid_SaleInvoice.Columns.Contains("Tag") Then
            Dim tagColumn As New DataGridViewCheckBoxColumn
            tagColumn.HeaderText = ""
            tagColumn.Width = 30
            tagColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            tagColumn.Name = "Tag"

            grid_SaleInvoice.Columns.Insert(9, tagColumn)


        End If

    End Sub

    ''' <summary>
    ''' Reads Vno, Vtype and invoiceDate from the current row of grid_SaleInvoice and loads that
    ''' voucher's SP1Gst tax lines. On a padding row Vno is DBNull, so the query runs with the
    ''' initial defaults.
    ''' </summary>
    Private Sub FillInvalidSaleInvSummary()

        Dim lVno As Int32 = 0
        Dim lVType As String = ""
        Dim lDate As String = "01-Jan-2000"
        Dim lTAB As System.Data.DataTable
        Try
            If Not IsDBNull(grid_SaleInvoice.CurrentRow.Cells("Vno").Value) Then
                lVno = grid_SaleInvoice.CurrentRow.Cells("Vno").Value
                lVType = grid_SaleInvoice.Item("Vtype", grid_SaleInvoice.CurrentRow.Index).Value
                ' invoiceDate goes through CDate and is reformatted as dd-MMM-yyyy for the #date#
                ' literal. The INVOICE query emits dd/mm/yyyy, while the other queries emit
                ' dd-mmm-yyyy.
                lDate = Format(CDate(grid_SaleInvoice.Item("invoiceDate", grid_SaleInvoice.CurrentRow.Index).Value), "dd-MMM-yyyy")
            End If
            ' Single quotes in the voucher type are doubled so the value stays inside the SQL
            ' string literal.
            mStrsql = "select G.HSNCode as hsnsac,G.GSTOn as taxablevalue,G.IGSTPer as igstRate,G.IGSTAmt as igstAmount,G.CGSTPer as cgstRate,G.CGSTAmt as cgstAmount, G.SGSTPer as sgstRate,G.SGSTAmt as sgstAmount,G.TotQty as quantity,G.GSTCessPer as cessRate,G.GSTCessAmt as cessAmount from SP1Gst G  where G.vno=" & lVno & " and G.vtype='" & lVType.Replace("'", "''") & "' and G.vdt=#" & lDate & "#"
            lTAB = gda.GetDataTable(mStrsql)

            ' Pads the table up to index 5. Two result rows get four blank rows added, for six in
            ' all.
            If lTAB.Rows.Count < 5 Then
                Dim i As Integer = lTAB.Rows.Count
                While i <= 5
                    lTAB.Rows.Add(lTAB.NewRow())
                    i = i + 1
                End While
            End If

            grid_InvalidSaleInvSummary.DataSource = lTAB
            grid_InvalidSaleInvSummary.CurrentCell = grid_InvalidSaleInvSummary(0, 0)
            InitGridInvoiceDet(grid_InvalidSaleInvSummary)

        Catch ex As Exception
            CreateTextFile("GSTR1InvalidSaleInvSummary_Errlog" & mStatusCode.ToString & ".txt", ex.Message, "ErrLog")
        Finally
            If lTAB IsNot Nothing Then
                lTAB.Dispose()
            End If
            lTAB = Nothing
        End Try
    End Sub

    'Function to get the checked rows
    Public Function GetCheckedRows(ByVal grid As DataGridView, ByVal checkboxColumnIndex As Integer) As IEnumerable(Of String)
        ' Check state is read from the "Tag" column, while the returned text comes from
        ' checkboxColumnIndex. EditedFormattedValue includes a tick still being edited in the
        ' current cell.
        Dim checkedRowsCodes As New List(Of String)

        For rowIndex As Integer = 0 To grid.RowCount - 1
            Dim checkbox As DataGridViewCheckBoxCell = TryCast(grid("Tag", rowIndex), DataGridViewCheckBoxCell)
            Dim isChecked As Boolean = CBool(checkbox.EditedFormattedValue)
            If isChecked Then
                checkedRowsCodes.Add(grid.Rows(rowIndex).Cells(checkboxColumnIndex).Value.ToString())
            End If
        Next

        Return checkedRowsCodes
    End Function

    ''' <summary>
    ''' Shared handler for the four view radio buttons. It reloads only when the sender's name
    ''' differs from mOldEvent. Before reloading it clears mGSTvno and mAddInvoice, so btnOk_Click
    ''' runs with them reset.
    ''' </summary>
    Private Sub rdB2B_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdB2B.CheckedChanged, rdB2C.CheckedChanged, rdExportView.CheckedChanged, rdCdnView.CheckedChanged
        Me.Cursor = Cursors.WaitCursor
        Dim lrd As RadioButton = CType(sender, RadioButton)
        Dim lname As String = lrd.Name.ToString
        If lname <> mOldEvent Then
            mGSTvno = ""
            mAddInvoice = False
            btnOk_Click(Nothing, Nothing)
            mOldEvent = lname
        End If
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Same guard for the three status radio buttons, without resetting mGSTvno or mAddInvoice.
    ''' </summary>
    Private Sub rdSaleStatus_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdSaleStatus.CheckedChanged, rdExportStatus.CheckedChanged, rdCdnStatus.CheckedChanged

        Me.Cursor = Cursors.WaitCursor
        Dim lrd As RadioButton = CType(sender, RadioButton)
        Dim lname As String = lrd.Name.ToString
        If lname <> mOldEvent Then
            btnOk_Click(Nothing, Nothing)
            mOldEvent = lname
        End If
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub SetgbGetSaleInvoice()
        gbGetSaleInvoice.Visible = True
        gbGetSaleInvoice.Height = 515
        gbGetSaleInvoice.Width = 1002
        gbGetSaleInvoice.Location = New System.Drawing.Point(3, 15)
        ' Checking RdInvalid here matters, because btnInvoiceUpload_Click only uploads while
        ' RdInvalid is checked.
        RdInvalid.Checked = True
    End Sub
    ''' <summary>
    ''' Calls from the radio handlers pass Nothing for sender and e, which this method never reads.
    ''' The view options hide gbGetSaleInvoice and call FillSALE_INVOICE with a type and subtype.
    ''' The status options show the panel and call GetSALE_INVOICES_STATUS. lOkClick is passed as
    ''' False.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim lOkClick As Boolean = False
        btnOk.Cursor = Cursors.WaitCursor
        If rdB2C.Checked = True Then
            Label8.Text = "Total No. of Records (B2C) :"
            GBInvoiceDetails.Text = "B2C INVOICE"
            lblInvoiceNo.Text = "B2C INV.NO./ CODE / GSTIN :"
            gbGetSaleInvoice.Visible = False
            FillSALE_INVOICE("INVOICE", "B2C", lOkClick)
        ElseIf rdB2B.Checked = True Then
            Label8.Text = "Total No. of Records (B2B) :"
            GBInvoiceDetails.Text = "B2B INVOICE"
            lblInvoiceNo.Text = "B2B INV.NO. / CODE / GSTIN :"
            gbGetSaleInvoice.Visible = False
            FillSALE_INVOICE("INVOICE", "B2B", lOkClick)
        ElseIf rdExportView.Checked = True Then
            Label8.Text = "Total No. of Records (EXPORTS) :"
            GBInvoiceDetails.Text = "SALE EXPORT"
            lblInvoiceNo.Text = "EXPORT INV.NO. / CODE / GSTIN :"
            gbGetSaleInvoice.Visible = False
            FillSALE_INVOICE("EXPORT", "", lOkClick)

        ElseIf rdCdnView.Checked = True Then
            Label8.Text = "Total No. of Records (CDN) :"
            GBInvoiceDetails.Text = "SALE CDN"
            lblInvoiceNo.Text = "CDN INV.NO. / CODE / GSTIN :"
            gbGetSaleInvoice.Visible = False
            FillSALE_INVOICE("CDN", "", lOkClick)
        ElseIf rdSaleStatus.Checked = True Then
            GBInvoiceDetails.Text = "SALE INVOICE STATUS"
            SetgbGetSaleInvoice()
            GetSALE_INVOICES_STATUS("INVOICE")
        ElseIf rdCdnStatus.Checked = True Then
            GBInvoiceDetails.Text = "SALE CDN STATUS"
            SetgbGetSaleInvoice()
            GetSALE_INVOICES_STATUS("CDN")

        ElseIf rdExportStatus.Checked = True Then
            GBInvoiceDetails.Text = "SALE EXPORT STATUS"
            SetgbGetSaleInvoice()
            GetSALE_INVOICES_STATUS("EXPORT")
        End If


        btnOk.Cursor = Cursors.Default
    End Sub

    Private Sub btnInvoiceUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInvoiceUpload.Click

        Dim lII As Integer = 0
        Dim lTagCount As Integer = 0
        Dim lFlag As Boolean = False

        ' for empty grid
        If IsDBNull(grid_SaleInvoice.Item("invoiceNo", grid_SaleInvoice.CurrentRow.Index).Value) = True Then
            ' A DBNull invoiceNo on the current row means the grid holds only padding rows.
            Exit Sub
        End If

        btnInvoiceUpload.Cursor = Cursors.WaitCursor

        ' The scan ends at the first blank vno, or at the first tagged row, which is enough to set
        ' lFlag. Which rows are actually uploaded is left to UploadDataKARVY_Failed.
        For lII = 0 To grid_SaleInvoice.RowCount - 1
            If IsDBNull(grid_SaleInvoice.Rows(lII).Cells("vno").Value) = True Then
                Exit For
            ElseIf grid_SaleInvoice.Item("Tag", lII).Value = True Then
                lTagCount = lTagCount + 1
                lFlag = True
                Exit For
            End If
        Next
        If lFlag = True Then
            ' The upload type follows the checked status radio: the sale status view passes "B2B"
            ' rather than "INVOICE". Nothing is called unless RdInvalid is also checked.
            If rdSaleStatus.Checked = True And RdInvalid.Checked Then
                UploadDataKARVY_Failed("B2B", "", False)
            ElseIf rdCdnStatus.Checked = True And RdInvalid.Checked Then
                UploadDataKARVY_Failed("CDN", "", False)
            ElseIf rdExportStatus.Checked = True And RdInvalid.Checked Then
                UploadDataKARVY_Failed("EXPORT", "", False)
            End If
        Else
            MessageBox.Show("Please Tag Atleast One Invoice.")
        End If

    End Sub

    ''' <summary>
    ''' Totals the tax columns of GridInvoiceDet into the footer labels, summing rows until the
    ''' first DBNull hsnsac. A grid with a single row is skipped entirely.
    ''' </summary>
    Private Sub GetSaleInvTotal()
        Dim lTotTaxableVal As Decimal
        Dim lTotIGSTAmt As Decimal
        Dim lTotCGSTAmt As Decimal
        Dim lTotSGSTAmt As Decimal
        Dim lTotCessAmt As Decimal

        If GridInvoiceDet.RowCount > 1 Then
            lTotTaxableVal = 0 : lTotIGSTAmt = 0 : lTotCGSTAmt = 0 : lTotSGSTAmt = 0 : lTotCessAmt = 0

            For Ii As Int32 = 0 To GridInvoiceDet.RowCount - 1
                If IsDBNull(GridInvoiceDet.Rows(Ii).Cells("hsnsac").Value) = True Then
                    Exit For
                End If
                lTotTaxableVal = lTotTaxableVal + GridInvoiceDet.Rows(Ii).Cells("taxablevalue").Value
                lTotIGSTAmt = lTotIGSTAmt + GridInvoiceDet.Rows(Ii).Cells("igstAmount").Value
                lTotCGSTAmt = lTotCGSTAmt + GridInvoiceDet.Rows(Ii).Cells("cgstAmount").Value
                lTotSGSTAmt = lTotSGSTAmt + GridInvoiceDet.Rows(Ii).Cells("sgstAmount").Value
                ' A cessAmount whose text is empty counts as 0. For example, cells 12.50, empty
                ' and 3.00 total 15.50.
                lTotCessAmt = lTotCessAmt + IIf(GridInvoiceDet.Rows(Ii).Cells("cessAmount").Value.ToString <> "", GridInvoiceDet.Rows(Ii).Cells("cessAmount").Value, 0)
            Next

            lblTaxableAmt.Text = Format(lTotTaxableVal, "0.00")
            lblIgstAmt.Text = Format(lTotIGSTAmt, "0.00")
            lblCgstAmt.Text = Format(lTotCGSTAmt, "0.00")
            lblSgstAmt.Text = Format(lTotSGSTAmt, "0.00")
            lblCessAmt.Text = Format(lTotCessAmt, "0.00")

            ' Each label takes the width of its column, but the Left positions are fixed pixel
            ' offsets, so moving a column requires updating these numbers.
            lblTaxableAmt.Width = GridInvoiceDet.Columns("taxablevalue").Width
            lblIgstAmt.Width = GridInvoiceDet.Columns("igstAmount").Width
            lblCgstAmt.Width = GridInvoiceDet.Columns("cgstAmount").Width
            lblSgstAmt.Width = GridInvoiceDet.Columns("sgstAmount").Width
            lblCessAmt.Width = GridInvoiceDet.Columns("cessAmount").Width

            lblTaxableAmt.Left = 185
            lblIgstAmt.Left = 345
            lblCgstAmt.Left = 505
            lblSgstAmt.Left = 665
            lblCessAmt.Left = 885

        End If

    End Sub

    ''' <summary>
    ''' Fills cmbYear with the current and previous year and cmbMonth with abbreviated month names,
    ''' then selects the current month and sets dtpFrom to its first day. Any exception is ignored.
    ''' </summary>
    Private Sub PickMonth()
        Dim lii As Integer = 1
        Dim lmonth As String

        Try
            cmbYear.Items.Add(Now.Year)
            cmbYear.Items.Add(Now.Year - 1)
            cmbYear.SelectedIndex = 0
            For lii = 1 To 12
                lmonth = MonthName(lii, True)
                cmbMonth.Items.Add(lmonth)
            Next
            lmonth = Now.ToString("MMM")
            ' The date string is built as "01-" plus the abbreviated month plus the year and
            ' parsed with CDate. This relies on MonthName and Now.ToString("MMM") producing the
            ' same culture's abbreviations.
            dtpFrom.Value = CDate("01-" & lmonth & "-" & Now.Year)
            cmbMonth.SelectedItem = lmonth
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets dtpFrom and dtpTo to the first and last day of the chosen month. DateTime.DaysInMonth
    ''' supplies the last day, for example 29 for February in a leap year and 28 otherwise.
    ''' </summary>
    Private Sub PickDate()
        Dim rsTmp As OleDbDataReader
        Dim lCurMonth As String
        Dim lToday As DateTime
        Dim lmonth As String = ""
        Dim lYear As Int32 = 0
        Dim lImonth As Integer

        Try
            ' For the current year, a month not yet ended gives today's month.
            If CDbl(cmbYear.SelectedItem.ToString) = Now.Year AndAlso [DateTime].ParseExact(cmbMonth.SelectedItem.ToString(), "MMM", System.Globalization.CultureInfo.CurrentCulture).Month >= Now.Month Then
                lToday = Now
                dtpFrom.Value = CDate("01" & "-" & MonthName(lToday.Month) & "-" & lToday.Year)
                dtpTo.Value = CDate(DateTime.DaysInMonth(lToday.Year, lToday.Month) & "-" & MonthName(lToday.Month) & "-" & lToday.Year)
            Else
                ' Any earlier year, or an earlier month of the current year, uses the selected
                ' month and year as given.
                lYear = cmbYear.SelectedItem.ToString
                lmonth = cmbMonth.SelectedItem.ToString
                lImonth = [DateTime].ParseExact(cmbMonth.SelectedItem.ToString(), "MMM", System.Globalization.CultureInfo.CurrentCulture).Month
                dtpFrom.Value = CDate("01-" & lmonth & "-" & lYear)
                dtpTo.Value = CDate(DateTime.DaysInMonth(lYear, lImonth) & "-" & lmonth & "-" & lYear)
            End If
        Catch ex As Exception
            CreateTextFile("GSTR1PickDate.txt", ex.Message, "ErrLog")
        End Try


    End Sub

    Private Sub chkTagAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTagAll.CheckedChanged

        ' Tagging stops at the first row with a DBNull invoiceNo so padding rows stay untagged.
        ' Untagging clears every row.
        If chkTagAll.Checked = True Then
            For Each lRow As DataGridViewRow In grid_SaleInvoice.Rows
                If IsDBNull(grid_SaleInvoice.Item("invoiceNo", lRow.Index).Value) Then Exit For
                CType(lRow.Cells("Tag"), DataGridViewCheckBoxCell).Value = True
            Next
        Else
            For Each lRow As DataGridViewRow In grid_SaleInvoice.Rows
                CType(lRow.Cells("Tag"), DataGridViewCheckBoxCell).Value = False
            Next
        End If

    End Sub

    ''' <summary>
    ''' Has no Handles clause. It reloads the INVOICE status view when the sender differs from
    ''' mOldEvent, then records the sender's name.
    ''' </summary>
    Private Sub rdStatusB2B_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Cursor = Cursors.WaitCursor
        Dim lrd As RadioButton = CType(sender, RadioButton)
        Dim lname As String = lrd.Name.ToString
        If lname <> mOldEvent Then
            GetSALE_INVOICES_STATUS("INVOICE")
            mOldEvent = lname
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub grid_SaleInvoice_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grid_SaleInvoice.CellContentClick
        ' The handler ignores sender and e, which lets the KeyDown handler call it with Nothing to
        ' refresh the summary for the current row.
        FillInvalidSaleInvSummary()
    End Sub

    ''' <summary>
    ''' Arrow keys are suppressed and handled by hand: the current cell moves to column 0 of the
    ''' next or previous row within the grid's bounds. The summary is then refreshed, even when the
    ''' move was blocked at the first or last row.
    ''' </summary>
    Private Sub grid_SaleInvoice_KeyDown(sender As Object, e As KeyEventArgs) Handles grid_SaleInvoice.KeyDown

        If e.KeyCode = Keys.Down Then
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
