' Exports the purchase invoice rows in GridInvoice to a new Excel workbook through late-bound COM
' automation. ExcelRep takes a title from whichever report radio button is checked and copies grid
' rows into a two-dimensional array. It then writes a title, a date-range line, a header row and
' the whole array to the first sheet, with the data going in one assignment. Excel is made visible
' and left open for the user. On failure the message is logged, Excel is passed to QuitExcel and
' the user sees the error.
Imports System.Windows.Forms.Application
Imports Newtonsoft.Json
Imports System.Web.Script.Serialization
Imports System.Data.OleDb
Imports System.Runtime.InteropServices.Marshal

Partial Public Class frmGSTR2
    Inherits System.Windows.Forms.Form

    Private Sub ExcelRep()
        ' Bounds are inclusive, so this holds 200001 rows by 9 columns; only columns 0 to 7 are
        ' filled, matching the eight headers.
        Dim arr(200000, 8)
        Dim dtData As System.Data.DataTable
        Dim dtGst As System.Data.DataTable
        Dim retCode As String
        Dim ObjExcel As Object
        Dim objBook As Object
        Dim objSheet As Object
        Dim ls_path As String
        Dim ColInvoice() As String
        Dim lLastCol As Object
        Dim strName As String
        Dim longTot As Long
        Dim strsql As String
        Dim strSorce As String
        longTot = 0
        strsql = ""
        strSorce = ""
        ls_path = ""
        retCode = ""
        dtData = New DataTable
        dtGst = New DataTable
        ColInvoice = {"Altercode", "Customer Name", "State Code", "GSTIN", "Invoice", "Date", "Amount", "Status"}
        strName = ""
        Try
            ' If no option is checked, strName stays empty and the sheet title reads just "
            ' PURCHASE INVOICES".
            If rdB2BR.Checked = True Then
                strName = "B2BR"
            ElseIf rdB2BUR.Checked = True Then
                strName = "B2BUR"
            ElseIf rdCdnView.Checked = True Then
                strName = "CDN"
            ElseIf rdIMPGView.Checked = True Then
                strName = "IMPG"
            End If
            For cntr1 As Integer = 0 To GridInvoice.RowCount - 1
                ' Copying stops at the first row whose invoice number is DBNull, so rows below it
                ' are never exported.
                If IsDBNull(GridInvoice.Item("invoiceNo", cntr1).Value) = True Then
                    Exit For
                End If
                arr(longTot, 0) = GridInvoice.Item("altercode", cntr1).Value
                arr(longTot, 1) = GridInvoice.Item("customerName", cntr1).Value
                arr(longTot, 2) = GridInvoice.Item("statecode", cntr1).Value
                arr(longTot, 3) = GridInvoice.Item("customerGSTIN", cntr1).Value
                arr(longTot, 4) = GridInvoice.Item("invoiceNo", cntr1).Value
                ' The date is stored as text in day, abbreviated month, year form, so Excel
                ' receives a string rather than a date value.
                arr(longTot, 5) = Convert.ToDateTime(GridInvoice.Item("invoiceDate", cntr1).Value).ToString("dd-MMM-yyyy")
                arr(longTot, 6) = GridInvoice.Item("invoiceValue", cntr1).Value
                arr(longTot, 7) = GridInvoice.Item("Status", cntr1).Value
                longTot = longTot + 1
            Next
            ' With no rows copied, Excel is never started and nothing is shown.
            If longTot > 0 Then
                ObjExcel = CreateObject("Excel.Application")
                objBook = ObjExcel.Workbooks.Add
                objSheet = ObjExcel.Sheets(1)
                lLastCol = "H"
                objSheet.range("A1:" & lLastCol & "1").merge
                objSheet.range("A2:" & lLastCol & "2").merge
                ' -4108 is Excel's centre alignment constant.
                objSheet.range("A1:" & lLastCol & "1").HorizontalAlignment = -4108
                objSheet.range("A1:" & lLastCol & "1").Font.ColorIndex = 9
                objSheet.range("A1:" & lLastCol & "1").Font.Size = 12
                objSheet.range("A1:" & lLastCol & "1").Value = strName & " PURCHASE INVOICES"
                objSheet.range("A1:" & lLastCol & "1").Font.Bold = True
                objSheet.range("A1:" & lLastCol & "1").Font.Underline = True
                objSheet.range("A2:" & lLastCol & "2").Value = "From : " & dtpFrom.Value & "  To :" & dtpTo.Value
                objSheet.range("A2:" & lLastCol & "2").Font.Bold = True
                objSheet.range("A2:" & lLastCol & "2").Font.Underline = True

                ' Assigning the eight-element string array fills A4 through H4 in order.
                objSheet.range("A4:" & lLastCol & "4").Value = ColInvoice

                ' The block starts at row 5 and is longTot+1 rows tall: with three invoices it
                ' covers A5:H8, and row 8 takes the empty array row 3. Only the first eight array
                ' columns are used.
                objSheet.range("A5").Resize(longTot + 1, 8).Value = arr
                ' Row longTot+4 is the last data row, so the font covers title, headers and data.
                objSheet.range("A1:" & lLastCol & longTot + 4).Font.Name = "Rockwell"

                objSheet.range("A4:" & lLastCol & "4").Interior.Colorindex = 34
                objSheet.range("A4:" & lLastCol & "4").Font.Color = 1
                objSheet.range("A4:" & lLastCol & "4").Font.Bold = True
                objSheet.range("A4:" & lLastCol & "4").Font.Size = 11
                ' EntireColumn widens the range to the whole column, so the row numbers here do
                ' not limit the format.
                objSheet.range("A5:A" & longTot + 1).entirecolumn.NumberFormat = "@"
                objSheet.range("E5:E" & longTot + 1).entirecolumn.NumberFormat = "@"
                objSheet.range("G5:G" & longTot + 1).entirecolumn.NumberFormat = "##0.00"
                objSheet.Range("A:" & lLastCol).Entirecolumn.Autofit()
                objSheet = Nothing
                ObjExcel.visible = True

                objBook = Nothing
                ObjExcel = Nothing
            End If

        Catch ex As Exception
            ' Errors, including Excel failing to start, are logged and shown to the user.
            CreateTextFile("GSTR2Excel.txt", ex.Message, "ErrLog")
            ' ObjExcel may still be Nothing here if the failure came before or during
            ' CreateObject.
            QuitExcel(ObjExcel)
            MsgBox(ex.Message)

        End Try
    End Sub


End Class
