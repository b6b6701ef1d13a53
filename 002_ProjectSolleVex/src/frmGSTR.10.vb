' Copies the sale invoice grid into a new Excel workbook through late-bound COM automation. Rows
' are gathered into a two-dimensional array and written to the sheet in one range assignment
' beneath a fixed eight-column header.
Imports System.Data.OleDb

Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form

    Private Sub btnExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExcel.Click
        ' Bounds are inclusive, so the buffer holds 200001 rows by 9 columns, and only columns 0
        ' to 7 are filled.
        Dim ExcelArray(200000, 8) As Object
        Dim dtExcel, dtExcelStock As DataTable
        Dim xlApp, sheet, W As Object, Seperator As String, lLastCol As Object

        Dim HeaderColumnName(7) As String
        Dim FileName, SheetName, Query, ExcelStock As String
        Dim R As Long, T As Integer

        Seperator = ""
        SheetName = ""
        Query = ""
        ExcelStock = ""

        FileName = ""

        dtExcel = New DataTable
        dtExcelStock = New DataTable

        HeaderColumnName(0) = "Altercode"
        HeaderColumnName(1) = "Customer Name"
        HeaderColumnName(2) = "State Code"
        HeaderColumnName(3) = "GSTIN"
        HeaderColumnName(4) = "Invoice"
        HeaderColumnName(5) = "Date"
        HeaderColumnName(6) = "Amount"
        HeaderColumnName(7) = "Reason"

        Try
            xlApp = CreateObject("Excel.Application")
            W = xlApp.Workbooks.Add()
            sheet = xlApp.Sheets(1)

            lLastCol = "H"


            R = 0
            For T = 0 To grid_SaleInvoice.RowCount - 1
                ' Collection stops at the first row whose invoiceNo is DBNull, so no row after it
                ' is exported.
                If IsDBNull(grid_SaleInvoice.Item("invoiceNo", T).Value) = True Then
                    Exit For
                End If
                ' A leading apostrophe makes Excel store the value as text, so codes, invoice
                ' numbers and dates are not reformatted.
                ExcelArray(R, 0) = "'" & grid_SaleInvoice.Item("Altercode", T).Value
                ExcelArray(R, 1) = grid_SaleInvoice.Item("customerName", T).Value
                ExcelArray(R, 2) = grid_SaleInvoice.Item("statecode", T).Value
                ExcelArray(R, 3) = grid_SaleInvoice.Item("customerGSTIN", T).Value
                ExcelArray(R, 4) = "'" & grid_SaleInvoice.Item("invoiceNo", T).Value
                ExcelArray(R, 5) = "'" & grid_SaleInvoice.Item("invoiceDate", T).Value
                ExcelArray(R, 6) = grid_SaleInvoice.Item("invoiceValue", T).Value
                ExcelArray(R, 7) = grid_SaleInvoice.Item("Reason", T).Value
                R = R + 1

            Next

            ' With no rows the header is skipped, but the empty workbook is still shown.
            If R > 0 Then
                With sheet
                    .range("A1:" & lLastCol & "1").Value = HeaderColumnName
                    ' Excel takes only the top-left block of the array that fits the resized
                    ' range, so with R = 3 it fills A2:H5 from array rows 0 to 3.
                    .range("A2").Resize(R + 1, 8).Value = ExcelArray
                    .range("A1:" & lLastCol & R + 1).font.Name = "Rockwell"

                    .Range("A1:" & lLastCol & "1").Interior.Colorindex = 34
                    .Range("A1:" & lLastCol & "1").Font.Color = 1
                    .Range("A1:" & lLastCol & "1").Font.Bold = True
                    .Range("A1:" & lLastCol & "1").Font.Size = 11
                    .Range("A:" & lLastCol).entirecolumn.autofit
                End With
            End If

            ' On success Excel stays open for the user, and only the references are dropped.
            xlApp.visible = True

            W = Nothing
            xlApp = Nothing

        Catch excError As Exception
            ' Errors are logged, QuitExcel is called with the Excel object, and the message is
            ' shown rather than rethrown.
            CreateTextFile("GSTR1Excel.txt", excError.Message, "ErrLog")
            QuitExcel(xlApp)
            MsgBox("Excel export failed: " & excError.Message, MsgBoxStyle.Exclamation)

        End Try

    End Sub



End Class
