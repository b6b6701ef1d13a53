' Exports GST return data shown on this form to new Excel workbooks through late-bound COM
' automation, building each sheet from an in-memory object array pasted in one block under a
' header row. The sale-invoice export reads rows from grid_SaleInvoice. The purchase exports read
' the same zzTmpUploadGSTR2 query, fill a fixed 200001-row array and pass it to WriteSheet.
' btnCreateExcel_Click picks between them by radio button. On failure each export logs the message
' with CreateTextFile, calls QuitExcel and shows a message box. The other handlers rerun PickDate,
' btnOk_Click or GetPUR_INVOICES_STATUS when the filters change.
Partial Public Class frmGSTR2
    Inherits System.Windows.Forms.Form

    Private Sub btnExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExcel.Click

        ' Room for 200001 rows of 9 columns, of which only 0–7 are filled. Assigning the whole
        ' array to a range costs one COM call instead of one per cell.
        Dim arr(200000, 8) As Object
        Dim xlWorkSheet1, xlApp, xlWorkBook, xlWorkSheet As Object
        Dim path As String
        Dim arrCol() As String
        Dim clm As String
        Dim lLastCol As Object, objFile As String
        Dim cnt As Long = 0
        Dim timeStr As String = ""


        clm = ""
        objFile = ""
        lLastCol = ""
        path = ""
        ' Header texts in the same order as arr columns 0–7, written across A1:H1.
        arrCol = {"Altercode", "Customer Name", "State Code", "GSTIN", "Invoice", "Date", "Amount", "Reason"}


        Try
            For rowIndex As Integer = 0 To grid_SaleInvoice.RowCount - 1
                ' Copying stops at the first row whose invoiceNo is DBNull, and filled rows after
                ' it are not exported. cnt counts the copied rows and is also the next free index
                ' into arr.
                If IsDBNull(grid_SaleInvoice.Item("invoiceNo", rowIndex).Value) = True Then Exit For

                arr(cnt, 0) = grid_SaleInvoice.Item("altercode", rowIndex).Value
                arr(cnt, 1) = grid_SaleInvoice.Item("customerName", rowIndex).Value
                arr(cnt, 2) = grid_SaleInvoice.Item("statecode", rowIndex).Value
                arr(cnt, 3) = grid_SaleInvoice.Item("customerGSTIN", rowIndex).Value
                arr(cnt, 4) = grid_SaleInvoice.Item("invoiceNo", rowIndex).Value
                ' The date is stored as dd-MMM-yyyy text. A value Convert.ToDateTime cannot
                ' convert raises an exception that the Catch below handles.
                arr(cnt, 5) = Convert.ToDateTime(grid_SaleInvoice.Item("invoiceDate", rowIndex).Value).ToString("dd-MMM-yyyy")
                arr(cnt, 6) = grid_SaleInvoice.Item("invoiceValue", rowIndex).Value
                arr(cnt, 7) = grid_SaleInvoice.Item("Reason", rowIndex).Value

                cnt = cnt + 1
            Next
            ' With no rows copied, Excel is never started.
            If cnt > 0 Then

                xlApp = CreateObject("Excel.Application")
                xlWorkBook = xlApp.Workbooks.Add()
                xlWorkSheet = xlApp.Sheets(1)
                lLastCol = "H"
                With xlWorkSheet
                    .range("A1:" & lLastCol & "1").Value = arrCol

                    ' Data starts at A2 because the header takes row 1. The block is cnt + 1 rows
                    ' by 8 columns and is filled from the top-left of arr, so arr's ninth column
                    ' is never written.
                    .range("A2").Resize(cnt + 1, 8).Value = arr 'Data
                    ' Covers the header and the data rows, e.g. cnt = 3 gives A1:H4.
                    .range("A1:" & lLastCol & (cnt + 1)).Font.Name = "Rockwell"

                    .Range("A1:" & lLastCol & "1").Interior.Colorindex = 34
                    .Range("A1:" & lLastCol & "1").Font.Color = 1
                    .Range("A1:" & lLastCol & "1").Font.Bold = True
                    .Range("A1:" & lLastCol & "1").Font.Size = 11

                    ' Columns A, C and E (Altercode, State Code, Invoice) get text format over the
                    ' whole column, not just the filled rows.
                    .range("A1:A" & cnt + 1).EntireColumn.NumberFormat = "@"
                    .range("C1:C" & cnt + 1).EntireColumn.NumberFormat = "@"
                    .range("E1:E" & cnt + 1).EntireColumn.NumberFormat = "@"

                    ' Column G (Amount) shows two decimals.
                    .range("G1:G" & cnt + 1).EntireColumn.NumberFormat = "##0.00"


                    .Range("A:" & lLastCol).entirecolumn.autofit()
                End With
                ' The workbook is left open for the user. Setting the variables to Nothing only
                ' drops this form's references, and Excel keeps running.
                xlApp.visible = True
                xlWorkSheet1 = Nothing
                xlWorkBook = Nothing
                xlApp = Nothing
            End If
        Catch ex As Exception
            CreateTextFile("GSTR1SaleFailedInv_Errlog_.txt", ex.Message, "ErrLog")
            ' xlApp is still Nothing here if the failure came before CreateObject.
            QuitExcel(xlApp)
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub CmbYear_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbYear.SelectedIndexChanged
        PickDate()
    End Sub

    Private Sub cmbMonth_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMonth.SelectedIndexChanged
        PickDate()
    End Sub

    Private Sub ChkShowAllSale_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        ChkShowAllSale.CheckedChanged, chkShowAllCDN.CheckedChanged, chkShowAllExp.CheckedChanged
        ' Any of the three "show all" checkboxes reloads the view by calling the OK handler with
        ' no sender or event args.
        btnOk_Click(Nothing, Nothing)
    End Sub

    Private Sub rdStatusB2BR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdStatusB2BR.CheckedChanged, _
        rdStatusB2BUR.CheckedChanged
        GetPUR_INVOICES_STATUS("INVOICE")
    End Sub

    Private Sub btnExitgbSaleInvoice_Click(sender As Object, e As EventArgs) Handles btnExitgbSaleInvoice.Click
        ' Hides the sale-invoice group box and re-enables month input and the invoice grid.
        gbGetSaleInvoice.Visible = False
        gBMonthInput.Enabled = True
        GridInvoice.Enabled = True
    End Sub

    Private Sub btnCreateExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateExcel.Click

        btnCreateExcel.Cursor = Cursors.WaitCursor
        ' Nothing is exported when the first cell of column 1 in GridInvoice is DBNull.
        If IsDBNull(GridInvoice(1, 0).Value) = False Then
            ShowHideMessage(True, "Generating Data Please wait...")
            ' If neither the B2BR/B2BUR nor the credit/debit note radio button is checked, the
            ' message is only shown and hidden again.
            If rdB2BR.Checked = True Or rdB2BUR.Checked = True Then
                ExcelB2BROrB2BUR()
            ElseIf rdCdnView.Checked = True Then
                ExcelCDNR()
            End If
            ShowHideMessage(False, "Generating Data Please wait...")
        End If
        btnCreateExcel.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Writes every line of the pending purchase list in zzTmpUploadGSTR2 (B2BR or B2BUR) to a new
    ''' Excel workbook, one row per HSN line of each supplier invoice.
    ''' </summary>
    Private Sub ExcelB2BROrB2BUR()
        Dim rsExcel As OleDb.OleDbDataReader
        Dim xlApp, xlWorkBook, xlWorkSheet As Object
        Dim dims(200000, 21) As Object
        Dim nId As Long = 0
        Dim cCol As String = "V"
        Dim headers() As String = {"GSTIN of the supplier", "Name of the supplier", "Supplier invoice no", "Voucher no",
            "Invoice date", "Invoice value", "Place of supply", "Reverse charge", "Supply type", "HSN/ SAC", "Quantity", "UQC",
            "Taxable value", "IGST rate", "IGST amount", "CGST rate", "CGST amount", "SGST rate", "SGST amount", "Cess amount",
            "Company GSTIN", "Branch Code"}
        Try
            ' pos is the first two characters of statecode. Rows come sorted by party, date, type
            ' and number, so each supplier's lines stay together. A 200002nd row would overflow
            ' dims and end in the Catch.
            rsExcel = gda.GetRecords("select Left(statecode,2) as pos,* from zzTmpUploadGSTR2 order by PartyName,vdt,vtyp,vno")
            Do While rsExcel.Read
                ' The leading apostrophe makes Excel keep the value as text, so leading zeros and
                ' digit-only codes are not turned into numbers or dates.
                dims(nId, 0) = "'" & rsExcel("GSTNo")
                dims(nId, 1) = rsExcel("PartyName")
                dims(nId, 2) = "'" & rsExcel("GSTVnoParty")
                dims(nId, 3) = "'" & rsExcel("GstVno")
                dims(nId, 4) = "'" & rsExcel("vdt")
                dims(nId, 5) = rsExcel("Amt")
                dims(nId, 6) = "'" & rsExcel("pos")
                ' Reverse charge is always written as N.
                dims(nId, 7) = "N"
                ' Appending "" turns DBNull into an empty string. Only "C" gives INTER, and
                ' anything else, including null, gives INTRA.
                dims(nId, 8) = IIf(rsExcel("Localcent") & "" = "C", "INTER", "INTRA")
                dims(nId, 9) = "'" & rsExcel("HsnCode")
                dims(nId, 10) = rsExcel("TotQty")
                ' UQC is always the fixed unit PAC.
                dims(nId, 11) = "PAC"
                dims(nId, 12) = rsExcel("GSTOn")
                dims(nId, 13) = rsExcel("Igstper")
                dims(nId, 14) = rsExcel("IGSTAmt")
                dims(nId, 15) = rsExcel("Cgstper")
                dims(nId, 16) = rsExcel("CGSTAmt")
                dims(nId, 17) = rsExcel("Sgstper")
                dims(nId, 18) = rsExcel("SGSTAmt")
                dims(nId, 19) = rsExcel("GSTCessAmt")
                dims(nId, 20) = rsExcel("processgstin")
                dims(nId, 21) = rsExcel("branchcode")
                nId = nId + 1
            Loop
            rsExcel.Close()

            xlApp = CreateObject("Excel.Application")
            xlWorkBook = xlApp.Workbooks.Add
            xlWorkSheet = xlApp.Sheets(1)
            ' 22 columns, A through V, matching cCol.
            WriteSheet(xlWorkSheet, headers, dims, nId, cCol, 22)
            xlApp.visible = True
            xlWorkBook = Nothing
            xlApp = Nothing
        Catch ex As Exception
            CreateTextFile("GSTR2B2BExcel.txt", ex.Message, "ErrLog")
            ' The reader is closed only if it was opened and is still open.
            If rsExcel IsNot Nothing AndAlso Not rsExcel.IsClosed Then rsExcel.Close()
            QuitExcel(xlApp)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes every line of the pending purchase credit/debit note list in zzTmpUploadGSTR2 to a new
    ''' Excel workbook, with the type and reason the upload sends and the invoice each note refers to.
    ''' </summary>
    Private Sub ExcelCDNR()
        Dim rsExcel As OleDb.OleDbDataReader
        Dim xlApp, xlWorkBook, xlWorkSheet As Object
        Dim dims(200000, 23) As Object
        Dim nId As Long = 0
        Dim cCol As String = "X"
        Dim headers() As String = {"GSTIN of the supplier", "Name of the supplier", "Type", "Note/Voucher No", "Note/Voucher Date",
            "Total Value", "Reason For Note", "Invoice No", "Invoice Date", "Indicate whether the supply is taxable/exempt/Non-GST",
            "HSN / SAC", "Quantity", "UQC", "Taxable value", "IGST Rate", "IGST Amount", "CGST Rate", "CGST Amount", "SGST Rate",
            "SGST Amount", "Cess Amount", "Company GSTIN", "Branch Code", "POS"}
        Try
            rsExcel = gda.GetRecords("select Left(statecode,2) as pos,* from zzTmpUploadGSTR2 order by PartyName,vdt,vtyp,vno")
            Do While rsExcel.Read
                dims(nId, 0) = "'" & rsExcel("GSTNo")
                dims(nId, 1) = rsExcel("PartyName")
                ' As in the upload: CN is a credit note, DN and PR debit notes.
                dims(nId, 2) = IIf(rsExcel("vtyp") = "CN", "Credit", "Debit")
                dims(nId, 3) = "'" & rsExcel("GSTVnoParty")
                dims(nId, 4) = "'" & rsExcel("vdt")
                dims(nId, 5) = rsExcel("Amt")
                ' DN maps to "Correction in Invoice" and CN to "Change in POS", and any other
                ' type, such as PR, maps to "Sales Return".
                dims(nId, 6) = IIf(rsExcel("vtyp") = "DN", "Correction in Invoice", IIf(rsExcel("vtyp") = "CN", "Change in POS", "Sales Return"))
                dims(nId, 7) = "'" & rsExcel("RefGstVno")
                dims(nId, 8) = "'" & rsExcel("RefGstvdt")
                ' A row is Exempt only when the IGST, CGST and SGST rates add up to 0; otherwise
                ' it is Taxable.
                dims(nId, 9) = IIf(rsExcel("cgstper") + rsExcel("sgstper") + rsExcel("igstper") = 0, "Exempt", "Taxable")
                dims(nId, 10) = "'" & rsExcel("HsnCode")
                dims(nId, 11) = rsExcel("TotQty")
                dims(nId, 12) = "PAC"
                dims(nId, 13) = rsExcel("GSTOn")
                dims(nId, 14) = rsExcel("Igstper")
                dims(nId, 15) = rsExcel("IGSTAmt")
                dims(nId, 16) = rsExcel("Cgstper")
                dims(nId, 17) = rsExcel("CGSTAmt")
                dims(nId, 18) = rsExcel("Sgstper")
                dims(nId, 19) = rsExcel("SGSTAmt")
                dims(nId, 20) = rsExcel("GSTCessAmt")
                dims(nId, 21) = rsExcel("processgstin")
                dims(nId, 22) = rsExcel("branchcode")
                ' In this layout POS is the last column (X), whereas the B2B sheet puts it in
                ' column G.
                dims(nId, 23) = "'" & rsExcel("pos")
                nId = nId + 1
            Loop
            rsExcel.Close()

            xlApp = CreateObject("Excel.Application")
            xlWorkBook = xlApp.Workbooks.Add
            xlWorkSheet = xlApp.Sheets(1)
            ' 24 columns, A through X, matching cCol.
            WriteSheet(xlWorkSheet, headers, dims, nId, cCol, 24)
            xlApp.visible = True
            xlWorkBook = Nothing
            xlApp = Nothing
        Catch ex As Exception
            CreateTextFile("GSTR2CDNExcel.txt", ex.Message, "ErrLog")
            If rsExcel IsNot Nothing AndAlso Not rsExcel.IsClosed Then rsExcel.Close()
            QuitExcel(xlApp)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the bold, centred header row through column cCol and the nId rows of dims (nCols
    ''' columns) under it.
    ''' </summary>
    Private Sub WriteSheet(ByVal xlWorkSheet As Object, ByVal headers() As String, ByVal dims(,) As Object, ByVal nId As Long, ByVal cCol As String, ByVal nCols As Integer)
        ' With no rows nothing is written, so the caller's workbook opens as an empty sheet.
        If nId > 0 Then
            With xlWorkSheet
                .range("A1:" & cCol & "1").HorizontalAlignment = -4108
                .range("A1:" & cCol & "1").Font.Size = 12
                .range("A1:" & cCol & "1").Font.Bold = True
                .range("A1:" & cCol & "1").Value = headers
                ' Resize takes exactly nId rows of nCols columns from the top-left of dims and
                ' leaves its unused rows behind. nCols must match the column letter in cCol, or
                ' the header and data widths differ.
                .range("A2").Resize(nId, nCols).Value = dims
                ' Covers the header plus nId data rows, e.g. nId = 10 with cCol "V" gives A1:V11.
                .range("A1:" & cCol & nId + 1).Font.Name = "Calibri"
                .Range("A:" & cCol).entirecolumn.autofit
            End With
        End If
    End Sub

End Class
