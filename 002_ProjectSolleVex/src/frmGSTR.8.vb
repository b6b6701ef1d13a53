' Exports the rows of the invoice grid to a new Excel workbook through late-bound automation, then
' shows Excel to the user. Grid cells are first copied into an in-memory two-dimensional array.
' The copy stops at the first row whose invoice number is a database null. The first sheet then
' gets a title, the date range, a header row and the whole array in one assignment. The title
' comes from whichever invoice-type radio button is checked, and errors go to a log file before
' Excel is passed to QuitExcel.
Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form

    Private Sub ExcelRep()
        Dim ExlApp, ExlBooks, ExlSheets As Object
        ' Holds up to 200001 rows by 9 columns; only columns 0 to 7 are filled, matching the eight
        ' headers.
        Dim ArrDtl(200000, 8) As Object
        Dim arrColhead As String()
        Dim RowCnt As Long
        Dim businessname As String = ""
        Dim address As String = ""
        Dim city As String = ""
        Dim gstin As String = ""
        Dim state As String = ""
        Dim dtHead As New DataTable
        Dim dtBody As New DataTable
        arrColhead = New String() {"Altercode", "Customer Name", "State Code", "GSTIN", "Invoice", "Date", "Amount", "Status"}
        Dim strInvoicetype As String = ""


        Try
            ExlApp = CreateObject("Excel.Application")
            ExlBooks = ExlApp.Workbooks.Add
            ExlSheets = ExlApp.Sheets(1)
            Dim lLastCol As Object
            ' H is the eighth column, so every A-to-H range spans exactly the eight header
            ' columns.
            lLastCol = "H"

            RowCnt = 0
            ' If no option is checked, the type stays empty and the title reads just " INVOICES".
            If rdB2C.Checked = True Then
                strInvoicetype = "B2C"
            ElseIf rdB2B.Checked = True Then
                strInvoicetype = "B2B"
            ElseIf rdCdnView.Checked = True Then
                strInvoicetype = "CDN"
            ElseIf rdExportView.Checked = True Then
                strInvoicetype = "EXPORT"
            End If


            With GridInvoice

                For iIdx As Integer = 0 To .RowCount - 1
                    ' Rows after the first null invoice number are never exported.
                    If IsDBNull(.Item("invoiceNo", iIdx).Value) Then
                        Exit For
                    End If
                    ' The leading apostrophe makes Excel keep the value as text, so codes and
                    ' dates are not reformatted.
                    ArrDtl(RowCnt, 0) = "'" & .Item("altercode", iIdx).Value
                    ArrDtl(RowCnt, 1) = .Item("customerName", iIdx).Value
                    ArrDtl(RowCnt, 2) = .Item("statecode", iIdx).Value

                    ArrDtl(RowCnt, 3) = .Item("customerGSTIN", iIdx).Value
                    ArrDtl(RowCnt, 4) = "'" & .Item("invoiceNo", iIdx).Value

                    ArrDtl(RowCnt, 5) = "'" & .Item("invoiceDate", iIdx).Value

                    ArrDtl(RowCnt, 6) = .Item("invoiceValue", iIdx).Value

                    ArrDtl(RowCnt, 7) = .Item("Status", iIdx).Value

                    RowCnt = RowCnt + 1
                Next

            End With
            ' With no rows, the sheet is left blank but Excel is still made visible below.
            If RowCnt > 0 Then

                With ExlSheets
                    .range("A1:" & lLastCol & "1").merge()
                    .range("A2:" & lLastCol & "2").merge()
                    .range("A1:" & lLastCol & "1").HorizontalAlignment = -4108
                    .range("A1:" & lLastCol & "1").Font.ColorIndex = 9
                    .range("A1:" & lLastCol & "1").Font.Size = 12
                    .range("A1:" & lLastCol & "1").Value = strInvoicetype & " INVOICES"
                    .range("A1:" & lLastCol & "1").Font.Bold = True
                    .range("A1:" & lLastCol & "1").Font.Underline = True

                    .range("A2:" & lLastCol & "2").Value = "From : " & dtpFrom.Value & "  To :" & dtpTo.Value
                    .range("A2:" & lLastCol & "2").Font.Bold = True
                    .range("A2:" & lLastCol & "2").Font.Underline = True

                    .range("A4:" & lLastCol & "4").Value = arrColhead
                    ' Data starts below the title, date, blank and header rows; with RowCnt 3,
                    ' Resize gives A5:H8 and row 8 receives the empty array row 3.
                    .range("A5").Resize(RowCnt + 1, 8).Value = ArrDtl
                    ' With RowCnt 3 this covers A1:H7, ending at the last data row.
                    .range("A1:" & lLastCol & RowCnt + 4).Font.Name = "Rockwell"

                    .range("A4:" & lLastCol & "4").Interior.Colorindex = 34
                    .range("A4:" & lLastCol & "4").Font.Color = 1
                    .range("A4:" & lLastCol & "4").Font.Bold = True
                    .range("A4:" & lLastCol & "4").Font.Size = 11
                    .Range("A:" & lLastCol).entirecolumn.autofit()
                End With


            End If
            ExlApp.visible = True
            ExlBooks = Nothing
            ExlApp = Nothing

        Catch ex As Exception
            ' Failures are written to the log file and shown.
            CreateTextFile("GSTR1Excel.txt", ex.Message, "ErrLog")
            QuitExcel(ExlApp)
            MsgBox(ex.Message)
        End Try

    End Sub
End Class
