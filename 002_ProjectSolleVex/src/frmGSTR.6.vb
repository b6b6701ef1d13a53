' Exports the rows of the zzTmpUploadGSTR1 table to a new Excel workbook in one of two GSTR
' layouts: one for invoices (B2B or B2C) and one for credit and debit notes. It also handles
' keyboard and focus events for the date pickers, closes the sale-invoice panel and sets up the
' sale-invoice grid. Both export methods follow the same path. Each reads every record through
' gda.GetRecords and fills one row of a large in-memory array per record. It then writes the
' header row and the whole array to sheet 1 in single range assignments, and leaves Excel visible.
' The methods share the form-level iFocus flag and gBranchCode, and report errors through
' CreateTextFile and QuitExcel.
Imports System.Data.OleDb

Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' iFocus is 1 only while dtpFrom has focus; LostFocus resets it to 0, and dtpTo never changes
    ''' it.
    ''' </summary>
    Private Sub dtpFrom_GotFocus(sender As Object, e As EventArgs) Handles dtpFrom.GotFocus
        iFocus = 1
    End Sub

    ''' <summary>
    ''' Both pickers share this handler. Enter is turned into a Tab keystroke, so focus moves to the
    ''' next control in tab order.
    ''' </summary>
    Private Sub dtpFrom_KeyDown(sender As Object, e As KeyEventArgs) Handles dtpFrom.KeyDown, dtpTo.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{tab}")
    End Sub

    Private Sub dtpFrom_LostFocus(sender As Object, e As EventArgs) Handles dtpFrom.LostFocus
        iFocus = 0
    End Sub

    ''' <summary>
    ''' Reads every record of zzTmpUploadGSTR1 into dims, one row per record, and pastes dims under
    ''' a header row in a new workbook.
    ''' </summary>
    Private Sub ExcelB2BorB2C()
        Dim rsExcel As OleDbDataReader
        Dim dtHelp As DataTable
        Dim dtProdHelp As DataTable
        Dim xlApp As Object
        Dim cInvSeries As String
        ' Holds up to 200001 rows; only columns 0 to 37 are filled. If a record goes past the last
        ' row, the index throws and the Catch block handles it.
        Dim dims(200000, 39) As Object
        Dim wb, wssheet As Object
        Dim cCol As Object

        Dim strcounterno As String = ""
        Dim strCountername As String = ""
        Dim party_Gstin As String = ""
        Dim party_Name As String = ""
        Dim po_place As String = ""

        dtHelp = New DataTable
        dtProdHelp = New DataTable
        Dim strQ As String
        Dim nId As Long
        rsExcel = Nothing
        xlApp = Nothing
        Try
            Dim headers(36) As String
            headers(0) = "GSTIN/ UIN of the customer" & vbTab & "Name of the customer"
            headers(1) = "Invoice no"
            headers(2) = "Invoice date"
            headers(3) = "Invoice type"
            headers(4) = "Invoice value"
            headers(5) = "Recipient state code"
            headers(6) = "POS"
            headers(7) = "Percentage of reverse charge if applicable"
            headers(8) = "GSTIN of e-commerce operator"
            headers(9) = "Receipt Voucher (Advance document) number"
            headers(10) = "Receipt Voucher (Advance document) date"
            headers(11) = "Amount of advance to be adjusted"
            headers(12) = "Amount of advance tax to be adjusted"
            headers(13) = "Amount of advance cess to be adjusted"
            headers(14) = "Indicate whether the supply is taxable/exempt/Non-GST"
            headers(15) = "HSN/ SAC"
            headers(16) = "Description of product"
            headers(17) = "ERP item code (Product code)"
            headers(18) = "Quantity"
            headers(19) = "UQC"
            headers(20) = "Taxable value"
            headers(21) = "IGST rate"
            headers(22) = "IGST amount"
            headers(23) = "CGST rate"
            headers(24) = "CGST amount"
            headers(25) = "SGST rate"
            headers(26) = "SGST amount"
            headers(27) = "UTGST rate"
            headers(28) = "UTGST amount"
            headers(29) = "Cess amount"
            headers(30) = "Indicate if the invoice is cancelled"
            headers(31) = "Company GSTIN"
            headers(32) = "Branch Code"
            headers(33) = "Difference Percentage"
            headers(34) = "Transaction No"
            headers(35) = "Transaction Date"
            headers(36) = "Bussiness Name"
            ' Splits the first entry on the tab so that GSTIN and customer name become two
            ' headings. The 37 entries become 2 + 36 = 38, one per column from A to AL.
            headers = headers(0).Split(vbTab).Concat(headers.Skip(1)).ToArray()

            cInvSeries = ""
            ' Excel is driven through late-bound COM, so every member call on these Object
            ' variables is resolved at run time. Sheet 1 of a fresh workbook is the target.
            xlApp = CreateObject("Excel.Application")
            wb = xlApp.Workbooks.Add
            wssheet = xlApp.Sheets(1)

            ' AL is the 38th column, the last one in the header row.
            cCol = "AL"
            nId = 0
            ' The query blanks gstin whenever appdt is later than vdt and takes pos as the first
            ' two characters of statecode, for example "29-X" gives "29". The * brings in the
            ' other columns that the loop reads by name.
            strQ = "select format(vdt,'dd/mm/yyyy') as reviseddcnotedate," &
                "iif(appdt > vdt,'',GSTNo) as gstin," &
                "Left(statecode,2) as pos,* from zzTmpUploadGSTR1"


            rsExcel = gda.GetRecords(strQ)

            Do While rsExcel.Read

                ' The leading apostrophe makes Excel keep the value as text, so leading zeros and
                ' date-like strings are not converted. It is used for GSTIN, voucher number, date
                ' and pos.
                dims(nId, 0) = "'" & rsExcel("gstin")
                dims(nId, 1) = rsExcel("Partyname")
                dims(nId, 2) = "'" & rsExcel("Gstvno")
                dims(nId, 3) = "'" & rsExcel("vdt")

                ' This test uses the raw GSTNo, not the query's gstin. A row with appdt later than
                ' vdt therefore still gets "R" while its GSTIN cell is empty.
                dims(nId, 4) = IIf(rsExcel("GSTNo") = "", "", "R")
                dims(nId, 5) = rsExcel("Amt")
                dims(nId, 6) = "'" & rsExcel("pos")
                dims(nId, 7) = "'" & rsExcel("pos")
                dims(nId, 8) = "0"
                dims(nId, 9) = ""

                dims(nId, 10) = ""
                dims(nId, 11) = ""
                dims(nId, 12) = ""
                dims(nId, 13) = ""

                dims(nId, 14) = ""
                dims(nId, 15) = ""
                dims(nId, 16) = rsExcel("HSNCode")
                dims(nId, 17) = ""
                ' The product-code column gets a running 1-based number: the first record gets 1,
                ' the second 2.
                dims(nId, 18) = nId + 1
                dims(nId, 19) = rsExcel("TotQty")
                dims(nId, 20) = "PAC"
                dims(nId, 21) = rsExcel("GSTOn")

                dims(nId, 22) = rsExcel("Igstper")
                dims(nId, 23) = rsExcel("IGSTAmt")

                dims(nId, 24) = rsExcel("cgstper")
                dims(nId, 25) = rsExcel("CGSTAmt")

                dims(nId, 26) = rsExcel("Sgstper")
                dims(nId, 27) = rsExcel("SGSTAmt")

                dims(nId, 28) = "0"
                dims(nId, 29) = "0"

                dims(nId, 30) = rsExcel("GSTCessAmt")
                dims(nId, 31) = "NO"

                dims(nId, 32) = rsExcel("processgstin")
                dims(nId, 33) = gBranchCode

                dims(nId, 34) = ""
                dims(nId, 35) = ""
                dims(nId, 36) = ""
                dims(nId, 37) = ""

                nId = nId + 1
            Loop
            rsExcel.Close()

            ' When the table is empty, nothing is written, but Excel is still shown with a blank
            ' workbook.
            If nId > 0 Then
                With wssheet
                    ' -4108 is Excel's constant for horizontal centering.
                    .range("A1:" & cCol & "1").HorizontalAlignment = -4108
                    .range("A1:" & cCol & "1").Font.Size = 12
                    .range("A1:" & cCol & "1").Font.Bold = True
                    .range("A1:" & cCol & "1").Value = headers
                    ' Assigning the whole array from A2 in one call avoids a COM call per cell.
                    ' Excel fills the resized area from the top-left part of dims.
                    .range("A2").Resize(nId + 1, 38).Value = dims
                    .range("A1:" & cCol & nId + 1).Font.Name = "Calibri"
                    .Range("A:" & cCol).entirecolumn.autofit
                End With
            End If

            ' Excel is left open for the user. Only the references are dropped, so the workbook
            ' stays on screen.
            xlApp.visible = True
            wb = Nothing
            xlApp = Nothing

        Catch ex As Exception
            ' Failures are logged to the ErrLog file and shown.
            CreateTextFile("GSTR1B2BorB2C.txt", ex.Message, "ErrLog")
            ' The reader is Nothing if the failure comes before GetRecords, hence the guard. xlApp
            ' can likewise still be Nothing when passed to QuitExcel.
            If rsExcel IsNot Nothing AndAlso Not rsExcel.IsClosed Then rsExcel.Close()
            QuitExcel(xlApp)
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Exports the same query in the credit/debit-note layout, following the same read, fill and
    ''' paste steps as ExcelB2BorB2C.
    ''' </summary>
    Private Sub ExcelCNDN()
        Dim rsExcel As OleDbDataReader
        Dim dtHelp As DataTable
        Dim dtProdHelp As DataTable
        Dim xlApp As Object
        Dim cInvSeries As String
        Dim dims(200000, 34) As Object
        Dim wb, wssheet As Object
        Dim cCol As Object

        Dim strcounterno As String = ""

        dtHelp = New DataTable
        dtProdHelp = New DataTable
        Dim strQ As String
        Dim nId As Long
        Try
            Dim headers(34) As String
            headers(0) = "GSTIN/UIN"
            headers(1) = "Customer Name"
            headers(2) = "Type"
            headers(3) = "Note/Voucher No"
            headers(4) = "Note/Voucher Date"
            headers(5) = "Total Value"
            headers(6) = "Reason For Note"
            headers(7) = "Invoice Type"
            headers(8) = "Invoice No"
            headers(9) = "Invoice Date"
            headers(10) = "Invoice Value"
            headers(11) = "Indicate whether the supply is taxable/exempt/Non-GST"
            headers(12) = "HSN / SAC"
            headers(13) = "Description"
            headers(14) = "Product ID"
            headers(15) = "Quantity"
            headers(16) = "UQC"
            headers(17) = "Differential Value"
            headers(18) = "IGST Rate"
            headers(19) = "IGST Amount"
            headers(20) = "CGST Rate"
            headers(21) = "CGST Amount"
            headers(22) = "SGST Rate"
            headers(23) = "SGST Amount"
            headers(24) = "UTGST Rate"
            headers(25) = "UTGST Amount"
            headers(26) = "Cess Amount"
            headers(27) = "Company GSTIN"
            headers(28) = "Branch Code"
            headers(29) = "POS"
            headers(30) = "Indicate if the note/voucher is cancelled"
            headers(31) = "Difference Percentage"
            headers(32) = "Transaction No"
            headers(33) = "Transaction Date"
            headers(34) = "Bussiness Name"

            cInvSeries = ""
            xlApp = CreateObject("Excel.Application")
            wb = xlApp.Workbooks.Add
            wssheet = xlApp.Sheets(1)

            ' AI is the 35th column, matching headers(0) to headers(34).
            cCol = "AI"
            nId = 0
            strQ = "select format(vdt,'dd/mm/yyyy') as reviseddcnotedate," &
                "iif(appdt > vdt,'',GSTNo) as gstin," &
                "Left(statecode,2) as pos,* from zzTmpUploadGSTR1"
            rsExcel = gda.GetRecords(strQ)

            Do While rsExcel.Read

                dims(nId, 0) = rsExcel("gstin")
                dims(nId, 1) = rsExcel("Partyname")
                ' A vtyp of "DN" gives Debit; any other value, including "CN", gives Credit.
                dims(nId, 2) = IIf(rsExcel("vtyp") = "DN", "Debit", "Credit") 'vtype
                dims(nId, 3) = "'" & rsExcel("GstVno")
                dims(nId, 4) = "'" & rsExcel("vdt")
                dims(nId, 5) = rsExcel("Amt")
                ' Reason for note: "DN" gives Correction in Invoice, "CN" gives Change in POS, and
                ' any other vtyp gives Sales Return.
                dims(nId, 6) = IIf(rsExcel("vtyp") = "DN", "Correction in Invoice", IIf(rsExcel("vtyp") = "CN", "Change in POS", "Sales Return")) 'vtype
                ' Unlike the invoice export, this uses the query's gstin, so a row whose GSTIN was
                ' blanked because appdt is later than vdt is reported as B2CS.
                dims(nId, 7) = IIf(rsExcel("gstin") = "", "B2CS", "B2B") 'Invoice Type (B2B or B2CS)
                dims(nId, 8) = rsExcel("RefGstvno") 'Invoice No
                dims(nId, 9) = rsExcel("RefGstvdt") 'Invoice DATE
                dims(nId, 10) = "" 'Invoice Value
                ' A total rate of zero marks the row Exempt; for example, 9 + 9 + 0 = 18 gives
                ' Taxable.
                dims(nId, 11) = IIf(rsExcel("cgstper") + rsExcel("sgstper") + rsExcel("igstper") = 0, "Exempt", "Taxable") 'Taxable/Exempt/Non GST
                dims(nId, 12) = rsExcel("HSNCode") 'HSN
                dims(nId, 13) = "" 'description
                dims(nId, 14) = nId + 1
                dims(nId, 15) = rsExcel("TotQty")
                dims(nId, 16) = "PAC"
                dims(nId, 17) = ""
                dims(nId, 18) = rsExcel("Igstper")
                dims(nId, 19) = rsExcel("IGSTAmt")
                dims(nId, 20) = rsExcel("cgstper")
                dims(nId, 21) = rsExcel("CGSTAmt")
                dims(nId, 22) = rsExcel("Sgstper")
                dims(nId, 23) = rsExcel("SGSTAmt")

                dims(nId, 24) = ""
                dims(nId, 25) = ""
                dims(nId, 26) = rsExcel("GSTCessAmt")
                dims(nId, 27) = rsExcel("processgstin")
                dims(nId, 28) = gBranchCode
                ' In this layout POS sits in column 29 and is still prefixed so that Excel keeps
                ' it as text.
                dims(nId, 29) = "'" & rsExcel("pos")
                dims(nId, 30) = "NO"
                dims(nId, 31) = ""
                dims(nId, 32) = ""
                dims(nId, 33) = ""
                dims(nId, 34) = ""
                nId = nId + 1
            Loop
            rsExcel.Close()

            If nId > 0 Then
                With wssheet
                    .range("A1:" & cCol & "1").HorizontalAlignment = -4108
                    .range("A1:" & cCol & "1").Font.Size = 12
                    .range("A1:" & cCol & "1").Font.Bold = True
                    .range("A1:" & cCol & "1").Value = headers
                    .range("A2").Resize(nId + 1, 34).Value = dims
                    .range("A1:" & cCol & nId + 1).Font.Name = "Calibri"
                    .Range("A:" & cCol).entirecolumn.autofit
                End With
            End If

            xlApp.visible = True
            wb = Nothing
            xlApp = Nothing

        Catch ex As Exception
            ' Errors from this export are written to GSTR2.txt in the ErrLog area.
            CreateTextFile("GSTR2.txt", ex.Message, "ErrLog")
            If rsExcel IsNot Nothing AndAlso Not rsExcel.IsClosed Then rsExcel.Close()
            QuitExcel(xlApp)
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Hides the sale-invoice panel and turns the month input and the invoice grid back on.
    ''' </summary>
    Private Sub btnExitgbSaleInvoice_Click(sender As Object, e As EventArgs) Handles btnExitgbSaleInvoice.Click
        gbGetSaleInvoice.Visible = False
        gBMonthInput.Enabled = True
        GridInvoice.Enabled = True
    End Sub

    ''' <summary>
    ''' Sets fonts, widths, captions and sorting by column name. The grid must already hold columns
    ''' with these names; a missing one returns Nothing and the member access throws.
    ''' </summary>
    Private Sub InitGridGetSaleInv()
        With grid_SaleInvoice
            .ColumnHeadersDefaultCellStyle.Font = New Font("Palatino Linotype", 11, FontStyle.Bold)
            .DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 9)
            .Columns("Altercode").Width = 80
            .Columns("customerName").Width = 225
            .Columns("statecode").Width = 90
            .Columns("customerGSTIN").Width = 120
            .Columns("invoiceNo").Width = 90
            .Columns("invoiceDate").Width = 85
            .Columns("invoiceValue").Width = 90
            .Columns("Reason").Width = 160
            ' Vno and Vtype stay in the grid's data but are not shown.
            .Columns("Vno").Visible = False
            .Columns("Vtype").Visible = False

            ' Amounts are right-aligned so that figures line up.
            .Columns("invoiceValue").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("Altercode").HeaderText = "Altercode"
            .Columns("customerName").HeaderText = "Customer Name"
            .Columns("statecode").HeaderText = "State Code"
            .Columns("customerGSTIN").HeaderText = "GSTIN"
            .Columns("invoiceNo").HeaderText = "Invoice"
            .Columns("invoiceDate").HeaderText = "Date"
            .Columns("invoiceValue").HeaderText = "Amount"
            ' Sorting is turned off for these seven columns. Reason keeps its default sort mode
            ' and, having no HeaderText set, shows its column name.
            .Columns("Altercode").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("customerName").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("statecode").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("customerGSTIN").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("invoiceNo").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("invoiceDate").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("invoiceValue").SortMode = DataGridViewColumnSortMode.NotSortable
        End With
    End Sub

End Class
