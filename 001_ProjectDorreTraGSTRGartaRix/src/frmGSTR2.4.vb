' Exports the sale-invoice grid to a new Excel workbook and routes other button and selection
' events to the form's helpers. btnExcel_Click copies rows from grid_SaleInvoice into an object
' array until it meets the first row with no invoice number. It then drives Excel late-bound to
' write a header row and the data, format the columns, and show the workbook. Changing the year or
' month calls PickDate, and either B2B status radio reloads the data through
' GetPUR_INVOICES_STATUS("INVOICE"). btnCreateExcel_Click runs ExcelB2BROrB2BUR or ExcelCDNR
' inside a wait message, and only when GridInvoice's first row has a value in column 1.
Partial Public Class frmGSTR2
    Inherits System.Windows.Forms.Form

    Private Sub btnExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExcel.Click
        ' VB bounds are inclusive, so this holds 200001 rows by 9 columns, and only columns 0 to 7
        ' are filled. A grid with more rows throws, and the Catch handles it.
        Dim myXlsArr(200000, 8) As Object
        Dim xlapp, wb, sheet As Object
        Dim q As String
        Dim sheets As Object
        Dim range, path_ As String
        Dim lLastCol As Object
        Dim str As String = ""
        Dim i As Integer
        Dim RowCntr As Long
        RowCntr = 0
        range = ""
        sheets = ""
        path_ = ""
        q = ""
        Dim arr1() As String
        arr1 = {"Altercode", "Customer Name", "State Code", "GSTIN", "Invoice", "Date", "Amount", "Reason"}
        Try
            For i = 0 To grid_SaleInvoice.RowCount - 1
                ' Export stops at the first row whose invoice number is DBNull, so no rows after
                ' it are read.
                If IsDBNull(grid_SaleInvoice.Item("invoiceNo", i).Value) = True Then
                    Exit For
                End If
                myXlsArr(RowCntr, 0) = grid_SaleInvoice.Item("altercode", i).Value
                myXlsArr(RowCntr, 1) = grid_SaleInvoice.Item("customerName", i).Value
                myXlsArr(RowCntr, 2) = grid_SaleInvoice.Item("statecode", i).Value
                myXlsArr(RowCntr, 3) = grid_SaleInvoice.Item("customerGSTIN", i).Value
                myXlsArr(RowCntr, 4) = grid_SaleInvoice.Item("invoiceNo", i).Value
                ' Dates go to Excel as dd-MMM-yyyy text. A DBNull date throws here and is logged
                ' and shown by the Catch.
                myXlsArr(RowCntr, 5) = Convert.ToDateTime(grid_SaleInvoice.Item("invoiceDate", i).Value).ToString("dd-MMM-yyyy")
                myXlsArr(RowCntr, 6) = grid_SaleInvoice.Item("invoiceValue", i).Value
                myXlsArr(RowCntr, 7) = grid_SaleInvoice.Item("Reason", i).Value
                RowCntr = RowCntr + 1
            Next

            ' With no rows copied, Excel is never started.
            If RowCntr > 0 Then
                xlapp = CreateObject("Excel.Application")
                wb = xlapp.Workbooks.Add
                sheet = xlapp.Sheets(1)
                lLastCol = "H"
                With sheet
                    .range("A1:" & lLastCol & "1").Value = arr1
                    ' Excel fills only the top-left part of the larger array. For example, 3 rows
                    ' give A2:H5, and row 5 comes from an unfilled array row, so it stays blank.
                    .range("A2").Resize(RowCntr + 1, 8).Value = myXlsArr
                    ' The header takes row 1, so the data ends at row RowCntr + 1.
                    .range("A1:" & lLastCol & RowCntr + 1).Font.Name = "Rockwell"
                    .Range("A1:" & lLastCol & "1").Interior.Colorindex = 34
                    .Range("A1:" & lLastCol & "1").Font.Color = 1
                    .Range("A1:" & lLastCol & "1").Font.Bold = True
                    .Range("A1:" & lLastCol & "1").Font.Size = 11
                    ' The text formats go on whole columns and are applied after the values are
                    ' written.
                    .range("A1:A" & RowCntr + 1).EntireColumn.NumberFormat = "@"
                    .range("C1:C" & RowCntr + 1).EntireColumn.NumberFormat = "@"
                    .range("E1:E" & RowCntr + 1).EntireColumn.NumberFormat = "@"
                    .range("G1:G" & RowCntr + 1).EntireColumn.NumberFormat = "##0.00"
                    .Range("A:" & lLastCol).entirecolumn.autofit
                End With
                ' The workbook is shown to the user rather than saved, and the local references
                ' are then dropped.
                xlapp.visible = True
                sheets = Nothing : wb = Nothing : xlapp = Nothing
            End If
        Catch ex As Exception
            ' Any failure while reading the grid or driving Excel is written to the error log,
            ' Excel is quit, and the message is shown.
            CreateTextFile("GSTR1SaleFailedInv_Errlog_.txt", ex.Message, "ErrLog")
            QuitExcel(xlapp)
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub CmbYear_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbYear.SelectedIndexChanged
        PickDate()
    End Sub
    Private Sub cmbMonth_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMonth.SelectedIndexChanged
        PickDate()
    End Sub
    Private Sub ChkShowAllSale_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowAllExp.CheckedChanged, chkShowAllCDN.CheckedChanged, ChkShowAllSale.CheckedChanged
    End Sub
    Private Sub rdStatusB2BR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdStatusB2BR.CheckedChanged, rdStatusB2BUR.CheckedChanged
        GetPUR_INVOICES_STATUS("INVOICE")
    End Sub
    Private Sub btnCreateExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateExcel.Click
        btnCreateExcel.Cursor = Cursors.WaitCursor
        ' Only column 1 of the first row is tested before the export runs.
        If IsDBNull(GridInvoice.Item(1, 0).Value) = False Then
            ShowHideMessage(True, "Generating Data Please wait...")
            If rdB2BR.Checked = True Or rdB2BUR.Checked = True Then
                ExcelB2BROrB2BUR()
            ElseIf rdCdnView.Checked = True Then
                ExcelCDNR()
            End If
            ShowHideMessage(False, "Generating Data Please wait...")
        End If
        btnCreateExcel.Cursor = Cursors.Default
    End Sub

End Class
