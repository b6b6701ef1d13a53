' Exports the invoice rows shown in GridInv to a new Excel workbook through late-bound COM
' automation. ExcelRep first copies grid cells into an in-memory array, then formats the sheet: a
' title row, a date-range row, a header row and the data block. Finally it shows Excel to the
' user. Any failure is logged to a text file and reported in a message box.
Partial Public Class frmEWAYBILLS
    Inherits System.Windows.Forms.Form

    Private Sub ExcelRep()

        ' Indices run 0 to 200000 and 0 to 7, so at most 200001 rows fit; a larger grid throws,
        ' and the Catch logs and reports it.
        Dim exlArr(200000, 7)

        Dim str As String = ""
        Dim SQLstr1 As String = ""
        Dim SQLstr2 As String = ""
        Dim SQLstr3 As String = ""
        Dim SQLstr4 As String = ""

        Dim ds As New DataTable
        Dim ds1 As New DataTable
        Dim xlapp
        Dim xlwb

        Dim cnt As Long
        Dim xlSht

        Dim lLastCol

        Dim Head(6) As String
        Head(0) = "Altercode"
        Head(1) = "Customer Name"
        Head(2) = "State Code"
        Head(3) = "GSTIN"
        Head(4) = "Invoice"
        Head(5) = "Date"
        Head(6) = "Amount"


        Dim rptStr As String = ""

        Dim ii As Integer


        Try
            xlapp = CreateObject("Excel.Application")
            xlwb = xlapp.Workbooks.Add
            xlSht = xlapp.Sheets(1)

            lLastCol = "G"

            cnt = 0

            ' Stops at the first row whose invoiceNo is DBNull, so rows after it are never
            ' exported.
            For ii = 0 To GridInv.RowCount - 1
                If IsDBNull(GridInv("invoiceNo", ii).Value) = True Then
                    Exit For
                End If
                ' A leading apostrophe makes Excel store the value as text, keeping leading zeros
                ' and the date as the grid formatted it.
                exlArr(cnt, 0) = "'" & GridInv("altercode", ii).Value
                exlArr(cnt, 1) = GridInv("customerName", ii).Value
                exlArr(cnt, 2) = GridInv("statecode", ii).Value
                exlArr(cnt, 3) = GridInv("customerGSTIN", ii).Value
                exlArr(cnt, 4) = "'" & GridInv("invoiceNo", ii).Value
                exlArr(cnt, 5) = "'" & GridInv("invoiceDate", ii).Value
                exlArr(cnt, 6) = GridInv("invoiceValue", ii).Value
                cnt += 1
            Next


            ' With no rows copied, nothing is written, but Excel still opens with a blank
            ' workbook.
            If cnt > 0 Then

                xlSht.range("A1:" & lLastCol & "1").merge()
                xlSht.range("A2:" & lLastCol & "2").merge()

                xlSht.range("A1:" & lLastCol & "1").HorizontalAlignment = -4108
                xlSht.range("A1:" & lLastCol & "1").Font.ColorIndex = 9
                xlSht.range("A1:" & lLastCol & "1").Font.Size = 12
                xlSht.range("A1:" & lLastCol & "1").Value = rptStr & " INVOICES"
                xlSht.range("A1:" & lLastCol & "1").Font.Bold = True
                xlSht.range("A1:" & lLastCol & "1").Font.Underline = True
                xlSht.range("A2:" & lLastCol & "2").Value = "From : " & dtpFrom.Value & "  To :" & dtpTo.Value
                xlSht.range("A2:" & lLastCol & "2").Font.Bold = True
                xlSht.range("A2:" & lLastCol & "2").Font.Underline = True

                ' The seven header strings in the one-dimensional array fill A4 to G4 across the
                ' row.
                xlSht.range("A4:" & lLastCol & "4").Value = Head

                ' The array is written in one call starting at row 5, which is much faster than
                ' setting cells one at a time.
                xlSht.range("A5").Resize(cnt + 1, 8).Value = exlArr

                ' Data ends at row cnt + 4, so with three rows the font is set on A1:G7.
                xlSht.range("A1:" & lLastCol & cnt + 4).Font.Name = "Rockwell"

                xlSht.range("A4:" & lLastCol & "4").Interior.Colorindex = 34
                xlSht.range("A4:" & lLastCol & "4").Font.Color = 1
                xlSht.range("A4:" & lLastCol & "4").Font.Bold = True
                xlSht.range("A4:" & lLastCol & "4").Font.Size = 11

                xlSht.Range("A:" & lLastCol).entirecolumn.autofit()

            End If

            ' The workbook is left open and visible; only the local references are released.
            xlapp.visible = True
            xlwb = Nothing
            xlapp = Nothing

        Catch ex As Exception
            CreateTextFile("eWayBillExcelF1.txt", ex.Message, "ErrLog")
            QuitExcel(xlapp)
            MessageBox.Show("Excel export failed: " & ex.Message)
        End Try


    End Sub

End Class
