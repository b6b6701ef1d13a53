' Exports purchase-side GST invoice lines for a date range to a new Excel workbook, in the layout
' picked by the form's radio buttons. The click handler builds one of three OleDb queries
' (credit/debit notes, imports, or registered/unregistered purchases) and reads the result from
' gda.GetRecords into an object array. It then writes a title, the date range, a header row and
' the whole array to the first sheet, and formats the columns. Excel is late-bound through
' CreateObject, so every worksheet call is resolved at run time.
Imports System.Data.OleDb
Partial Public Class frmGSTR2
    Inherits System.Windows.Forms.Form

    Private Sub btnFormat3_Click(sender As System.Object, e As System.EventArgs) Handles btnFormat3.Click
        ' Untyped, so each cell is Object; indexes 0 to 12 give 13 columns, and rows 0 to 300000
        ' hold the full result so it can be written to Excel in one Range assignment. A result
        ' with more rows raises an index error, which lands in the Catch.
        Dim myarray(300000, 13)
        Dim drSG As OleDbDataReader
        Dim dtM As New DataTable, dtD As New DataTable
        Dim lQry As String, selectedType As String = "", Srno As String = "", Narr As String, lStatusFilter As String = ""
        Dim strap As String, xlApp As Object, xlBook As Object, xlWorkSheet As Object, rowcntr As Long, lLastCol As Object
        ' The order of arrHead matches column indexes 0 to 12 of myarray, which become sheet
        ' columns A to M.
        Dim xlRange As Object, arrHead() As String = {"Date", "Invoice", "Party Name", "GSTIN", "HSN", "Amount", "Taxable", "CGST Per", "CGST Amt.", "SGST Per", "SGST Amt.", "IGST Per", "IGST Amt."}, lGstinFilter As String = ""

        selectedType = ""
        Try

            ' lGstinFilter ends with "and", so it must sit directly after "where" in the default
            ' query. If neither button is checked, both values stay empty and the query reads
            ' "where a.lorc <> 'I'".
            If rdB2BR.Checked Then
                selectedType = "B2BR"
                lGstinFilter = " a.GSTno <> '' and "
            ElseIf rdB2BUR.Checked Then
                selectedType = "B2BUR"
                lGstinFilter = " (a.GSTno = '' or a.GSTno is null) and   "
            End If
            ' Any one of the three show-all boxes drops the status filter; otherwise only rows
            ' with an empty GS.IdResult are kept. The filter starts with " and ", so it must
            ' follow a complete where clause.
            If ChkShowAllSale.Checked = True Or chkShowAllCDN.Checked = True Or chkShowAllExp.Checked = True Then
                lStatusFilter = ""
            Else
                lStatusFilter = " and GS.IdResult = '' "
            End If
            ' The CDN and IMPG views override selectedType set above and do not use lGstinFilter.
            If rdCdnView.Checked = True Then
                ' CDN rows are ES vouchers, DN vouchers with Inout 'I' or blank, or PR vouchers
                ' with Rncn '*'. The party must have a GSTIN, the row must not be reverse charge
                ' or import, and its tax amount must be nonzero. The dates are built into the
                ' query as #...# date literals.
                selectedType = "CDN"
                ' A blank or null TrfAc falls back to acno. Both sides become text so the
                ' account match is a string comparison.
                lQry = "select s1.Vdt,s1.GSTVno as InvoiceNo,a.Name,a.GSTNo,G.hsncode,G.GSTOn as taxable," & _
               "G.CGSTPer  ,G.CGSTAmt,g.SGSTPer,G.SGSTAmt,G.IGSTPer,G.IGSTAmt,GS.BillAmt as Amount  from ((SP1Gst" & _
               " G inner join SP1GstSumm GS on (G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno)) " & _
               " inner join Salepurchase1 s1 on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)) " & _
               " inner join Acm a on iif(s1.Trfac is null or s1.TrfAc = '',cstr(s1.acno),s1.TrfAc) = cstr(a.code) and a.slcd = s1.slcd " & _
               " where s1.GSTvno <> '' and a.GSTno <> '' and (GS.vtype in ('ES') or (GS.vtype like 'DN' and (GS.Inout = 'I' or GS.Inout = '')) or (GS.vtype like 'PR' and S1.Rncn = '*')) " & _
               " and GS.Rcm = 'N' and GS.lorc <> 'I' and s1.Taxamt <> 0 and GS.vdt between #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "#" & lStatusFilter
            ElseIf rdIMPGView.Checked = True Then
                ' Imports are PB vouchers with lorc 'I' and no reverse charge; no GSTIN filter is
                ' applied here.
                selectedType = "IMPG"
                lQry = "select s1.Vdt,s1.GSTVno as InvoiceNo,a.Name,a.GSTNo,G.hsncode,G.GSTOn as taxable," & _
                "G.CGSTPer  ,G.CGSTAmt,g.SGSTPer,G.SGSTAmt,G.IGSTPer,G.IGSTAmt,GS.BillAmt as Amount  from ((SP1Gst" & _
                " G inner join SP1GstSumm GS on (G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno))" & _
                " inner join Salepurchase1 s1 on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)) " & _
                " inner join Acm a on iif(s1.Trfac is null or s1.TrfAc = '',cstr(s1.acno),s1.TrfAc) =" & _
                "cstr(a.code) and a.slcd = s1.slcd  where GS.GSTvno <> '' and GS.vtype in" & _
                " ('PB') and GS.lorc = 'I' and GS.Rcm = 'N' and GS.vdt between #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "# " & lStatusFilter
            Else

                ' Purchases are PB entries, or BR entries whose summary lorc is 'C', for accounts
                ' whose lorc is not 'I'.
                lQry = "select s1.Vdt,s1.GSTVno as InvoiceNo,a.Name,a.GSTNo,G.hsncode,G.GSTOn as taxable," & _
"G.CGSTPer,G.CGSTAmt,g.SGSTPer,G.SGSTAmt,G.IGSTPer,G.IGSTAmt,GS.BillAmt as Amount " & _
" from ((SP1Gst G " & _
" inner join SP1GstSumm GS on (G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno)) " & _
" inner join Salepurchase1 s1 on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)) " & _
" inner join Acm a on iif(s1.Trfac is null or s1.TrfAc = '',cstr(s1.acno),s1.TrfAc) = cstr(a.code) and a.slcd = s1.slcd " & _
" where" & lGstinFilter & " a.lorc <> 'I' and (S1.trntype = 'PB' or (S1.trntype='BR' and GS.Lorc = 'C')) " & _
" and GS.vdt between #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "#" & lStatusFilter
            End If
            drSG = gda.GetRecords(lQry)
            ' With no rows, the reader is closed and the method returns without starting Excel.
            If drSG.HasRows Then
                xlApp = CreateObject("Excel.Application")
                xlBook = xlApp.Workbooks.Add
                xlWorkSheet = xlApp.Sheets(1)
                ' M is the 13th column, matching the 13 headings.
                lLastCol = "M"
                rowcntr = 0
                Do While drSG.Read
                    ' The date goes to Excel as text in dd-MMM-yyyy form; a null vdt makes
                    ' Convert.ToDateTime throw, which ends in the Catch.
                    myarray(rowcntr, 0) = Convert.ToDateTime(drSG.Item("vdt")).ToString("dd-MMM-yyyy")
                    myarray(rowcntr, 1) = drSG.Item("InvoiceNo")
                    myarray(rowcntr, 2) = drSG.Item("name")
                    myarray(rowcntr, 3) = drSG.Item("GSTNo")
                    myarray(rowcntr, 4) = drSG.Item("hsncode")
                    myarray(rowcntr, 5) = drSG.Item("Amount")
                    myarray(rowcntr, 6) = drSG.Item("taxable")
                    myarray(rowcntr, 7) = drSG.Item("CGSTPer")
                    myarray(rowcntr, 8) = drSG.Item("CGSTAmt")
                    myarray(rowcntr, 9) = drSG.Item("SGSTPer")
                    myarray(rowcntr, 10) = drSG.Item("SGSTAmt")
                    myarray(rowcntr, 11) = drSG.Item("IGSTPer")
                    myarray(rowcntr, 12) = drSG.Item("IGSTAmt")
                    ' After the loop, rowcntr equals the number of rows read; for example, 250
                    ' rows leave rowcntr at 250.
                    rowcntr = rowcntr + 1
                Loop
                drSG.Close()

                If rowcntr > 0 Then


                    xlWorkSheet.Range("A1:" & lLastCol & "1").merge
                    xlWorkSheet.Range("A2:" & lLastCol & "2").merge
                    ' -4108 is Excel's xlCenter value, written as a literal because late binding
                    ' gives no access to Excel's enums.
                    xlWorkSheet.Range("A1:" & lLastCol & "1").HorizontalAlignment = -4108
                    xlWorkSheet.Range("A1:" & lLastCol & "1").Font.ColorIndex = 9
                    xlWorkSheet.Range("A1:" & lLastCol & "1").Font.Size = 12
                    ' ToUpper applies only to the literal, so with CDN the title reads "CDN
                    ' PURCHASE INVOICES"; with no type selected it starts with a space.
                    xlWorkSheet.Range("A1:" & lLastCol & "1").Value = selectedType & " Purchase INVOICES".ToUpper
                    xlWorkSheet.Range("A1:" & lLastCol & "1").Font.Bold = True
                    xlWorkSheet.Range("A1:" & lLastCol & "1").Font.Underline = True
                    xlWorkSheet.Range("A2:" & lLastCol & "2").Value = "From : " & dtpFrom.Value & "  To :" & dtpTo.Value
                    xlWorkSheet.Range("A2:" & lLastCol & "2").Font.Bold = True
                    xlWorkSheet.Range("A2:" & lLastCol & "2").Font.Underline = True

                    ' A one-dimensional array assigned to a one-row range fills it from left to
                    ' right, A4 through M4.
                    xlWorkSheet.Range("A4:" & lLastCol & "4").Value = arrHead
                    ' The array's top-left cell lands on A5; with rowcntr 250 the target is
                    ' A5:M255, and data rows occupy 5 to 254.
                    xlWorkSheet.Range("A5").Resize(rowcntr + 1, 13).Value = myarray
                    ' Row rowcntr + 4 is the last data row, so with 250 rows the font covers
                    ' A1:M254.
                    xlWorkSheet.Range("A1:" & lLastCol & rowcntr + 4).Font.Name = "Rockwell"
                    xlWorkSheet.Range("A4:" & lLastCol & "4").Interior.Colorindex = 34
                    xlWorkSheet.Range("A4:" & lLastCol & "4").Font.Color = 1
                    xlWorkSheet.Range("A4:" & lLastCol & "4").Font.Bold = True
                    xlWorkSheet.Range("A4:" & lLastCol & "4").Font.Size = 11
                    ' Because EntireColumn is used, the row numbers in these addresses do not
                    ' limit the format. Columns B, D and E get text format, and F to M get two
                    ' decimals.
                    xlWorkSheet.Range("B5:B" & rowcntr + 1).EntireColumn.NumberFormat = "@"
                    xlWorkSheet.Range("D5:D" & rowcntr + 1).EntireColumn.NumberFormat = "@"
                    xlWorkSheet.Range("E5:E" & rowcntr + 1).EntireColumn.NumberFormat = "@"
                    xlWorkSheet.Range("F5:F" & rowcntr + 1).EntireColumn.NumberFormat = "##0.00"
                    xlWorkSheet.Range("G5:G" & rowcntr + 1).EntireColumn.NumberFormat = "##0.00"
                    xlWorkSheet.Range("H5:H" & rowcntr + 1).EntireColumn.NumberFormat = "##0.00"

                    xlWorkSheet.Range("I5:I" & rowcntr + 1).EntireColumn.NumberFormat = "##0.00"
                    xlWorkSheet.Range("J5:J" & rowcntr + 1).EntireColumn.NumberFormat = "##0.00"
                    xlWorkSheet.Range("K5:K" & rowcntr + 1).EntireColumn.NumberFormat = "##0.00"
                    xlWorkSheet.Range("L5:L" & rowcntr + 1).EntireColumn.NumberFormat = "##0.00"
                    xlWorkSheet.Range("M5:M" & rowcntr + 1).EntireColumn.NumberFormat = "##0.00"
                    ' Autofit runs after number formats are set, so the widths fit the formatted
                    ' values.
                    xlWorkSheet.Range("A:" & lLastCol).entirecolumn.autofit()
                    xlWorkSheet = Nothing
                End If
                ' The workbook is shown and left open for the user; the references are released
                ' rather than Excel being quit.
                xlApp.Visible = True
                xlBook = Nothing
                xlApp = Nothing

            Else
                drSG.Close()
                Exit Sub
            End If
        Catch ex As Exception
            ' Only the message is written, so the stack trace is lost; the user is shown the
            ' message.
            If drSG IsNot Nothing AndAlso Not drSG.IsClosed Then drSG.Close()
            ' xlApp is still Nothing here if the failure came before CreateObject ran.
            QuitExcel(xlApp)
            ' Only the message text is logged, under the name GSTR2F3.txt with "ErrLog" as the
            ' last argument.
            CreateTextFile("GSTR2" & "F" & "3.txt", ex.Message, "ErrLog")
            MsgBox(ex.Message)
        End Try
    End Sub


End Class
