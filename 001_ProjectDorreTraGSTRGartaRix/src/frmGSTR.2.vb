' Exports the sale-invoice grid to a new, unsaved Excel workbook through late-bound COM
' automation. Grid rows are buffered into an object array and written to the sheet in one range
' assignment under a formatted header row, and then Excel is shown to the user. Errors are logged
' to a text file, Excel is passed to QuitExcel and the message is shown in a box.
Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form

    Private Sub btnExcel_Click(sender As System.Object, e As System.EventArgs) Handles btnExcel.Click
        ' Upper bounds are inclusive, so this holds 200001 rows by 9 columns, of which only
        ' columns 0 to 7 are filled.
        Dim ExcelArray(200000, 8) As Object


        Dim exWB, xlapp As Object
        Dim lLastCol As Object
        Dim xlRW As String = ""
        Dim xlFCName As String = ""
        Dim lsfilename As String = ""
        Dim FC As String = ""
        Dim FilePath As String = ""

        Dim dt As New DataTable
        Dim dt1 As New DataTable
        Dim numRows As Long
        Dim xlWSH As Object
        Dim rowNo As Integer
        Dim Columnheader() As String = {"Altercode", "Customer Name", "State Code", "GSTIN", "Invoice", "Date", "Amount", "Reason"}
        Try
            ' Get Excel Application object.
            xlapp = CreateObject("Excel.Application")


            exWB = xlapp.Workbooks.Add


            xlWSH = xlapp.Sheets(1)

            ' H is the eighth column, matching the eight entries of Columnheader.
            lLastCol = "H"
            numRows = 0 'Initialize our row counter
            For rowNo = 0 To grid_SaleInvoice.RowCount - 1

                ' Export stops at the first row with a null invoice number, so any rows after it
                ' are skipped.
                If IsDBNull(grid_SaleInvoice("invoiceNo", rowNo).Value) = True Then
                    Exit For
                End If

                ' The leading apostrophe makes Excel store the value as text, so codes, invoice
                ' numbers and dates keep their exact form.
                ExcelArray(numRows, 0) = "'" & grid_SaleInvoice("altercode", rowNo).Value
                ExcelArray(numRows, 1) = grid_SaleInvoice("customerName", rowNo).Value
                ExcelArray(numRows, 2) = grid_SaleInvoice("statecode", rowNo).Value
                ExcelArray(numRows, 3) = grid_SaleInvoice("customerGSTIN", rowNo).Value
                ExcelArray(numRows, 4) = "'" & grid_SaleInvoice("invoiceNo", rowNo).Value
                ExcelArray(numRows, 5) = "'" & grid_SaleInvoice("invoiceDate", rowNo).Value
                ExcelArray(numRows, 6) = grid_SaleInvoice("invoiceValue", rowNo).Value
                ExcelArray(numRows, 7) = grid_SaleInvoice("Reason", rowNo).Value


                numRows += 1

            Next

            If numRows > 0 Then



                With xlWSH
                    .range("A1:" & lLastCol & "1").Value = Columnheader
                    ' The target starts under the header. For example, numRows = 3 gives A2:H5,
                    ' whose last row receives the empty array row 3.
                    .range("A2").Resize(numRows + 1, 8).Value = ExcelArray

                    'Format the field names
                    .range("A1:" & lLastCol & numRows + 1).Font.Name = "Rockwell"
                    .Range("A1:" & lLastCol & "1").Interior.Colorindex = 34
                    .Range("A1:" & lLastCol & "1").Font.Color = 1
                    .Range("A1:" & lLastCol & "1").Font.Bold = True
                    .Range("A1:" & lLastCol & "1").Font.Size = 11
                    .Range("A:" & lLastCol).entirecolumn.autofit
                End With
            End If


            ' When no rows were found, Excel still opens with a blank sheet.
            xlapp.visible = True


            ' Release COM objects.
            exWB = Nothing

            xlapp = Nothing

        Catch ex As Exception


            CreateTextFile("GSTR1Excel.txt", ex.Message, "ErrLog")
            QuitExcel(xlapp)
            MsgBox(ex.Message)

        End Try
    End Sub
End Class
