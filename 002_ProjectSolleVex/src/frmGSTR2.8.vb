' This form's button handler exports one of four purchase views (B2BR, B2BUR, CDN or IMPG) to a
' new Excel workbook. The radio buttons choose the SQL text and the title, and the show-all
' checkboxes decide whether the status filter is added. The query text goes to gda.GetRecords, and
' the reader's rows are copied into the lolol array. The array is then written in one block to a
' late-bound Excel sheet below a merged title, a date-range line and a header row. On any
' exception the error is logged, the open reader is closed, Excel is quit and the message is
' shown.
Partial Public Class frmGSTR2
    Inherits System.Windows.Forms.Form

    Private Sub btnFormat2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFormat2.Click
        Dim objXLS As Object, objbook As Object
        Dim objsheet As Object, tDR As OleDb.OleDbDataReader
        ' lolol has room for 200001 rows of 10 columns, but only indexes 0 to 8 are filled, to
        ' match the nine ColNames headers and columns A to I.
        Dim lolol(200000, 9) As Object, ColNames(8) As String
        Dim tDT As New DataTable, tDT2 As New DataTable, tstring As String
        Dim r As Long, lastcol As Object, lStatusFilter As String = "", filtstring As String = "", lrccond As String = ""
        Dim sstring As String, glrccond As String = ""
        ColNames = {"Date", "Invoice", "Party Name", "Amount", "Taxable", "CGST Amt.", "SGST Amt.", "IGST Amt.", "StateCode"}

        Dim lSaleType As String = ""
        Try

            ' If neither B2B option is checked, lSaleType and filtstring stay empty. The fallback
            ' query then has no GST-number condition, and the sheet title starts with a blank.
            If rdB2BR.Checked Then
                lSaleType = "B2BR"
                filtstring = " a.GSTno <> '' and "

            ElseIf rdB2BUR.Checked Then
                lSaleType = "B2BUR"
                filtstring = " (a.GSTno = '' or a.GSTno is null) and   "

            End If

            ' Each view has its own show-all checkbox. Unless the checkbox for the active view is
            ' ticked, only rows whose summary IdResult is blank are listed.
            If (ChkShowAllSale.Checked = True And (rdB2BR.Checked = True Or rdB2BUR.Checked = True)) Or (rdCdnView.Checked = True And chkShowAllCDN.Checked = True) Or (rdIMPGView.Checked = True And chkShowAllExp.Checked = True) Then
                lStatusFilter = ""
            Else
                lStatusFilter = " and GS.IdResult = '' "
            End If

            ' The CDN view takes ES vouchers, DN vouchers with a blank or 'I' Inout, and PR
            ' vouchers marked with Rncn '*'. Reverse-charge rows, lorc 'I' rows and vouchers with
            ' zero tax are left out.
            If rdCdnView.Checked = True Then
                lSaleType = "CDN"

                ' Rows are grouped per invoice, so line-level taxable values and taxes are summed,
                ' with null tax amounts counted as 0. The account is matched on TrfAc when it is
                ' set, otherwise on acno as a string, and also on slcd.
                sstring = "select s1.GSTVno,s1.Vdt,a.Name,GS.BillAmt as Amount, sum(G.GSTOn) as taxable," _
                        & "sum(iif(isnull(G.CGSTAmt),0,G.CGSTAmt)) as CGST  ,sum(iif(isnull(G.SGSTAmt),0,G.SGSTAmt)) as SGST,sum(iif(isnull(G.IGSTAmt),0,G.IGSTAmt)) as IGST,a.StateCode " _
                        & " from ((SP1Gst G inner join SP1GstSumm GS on (G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno)) " _
                        & " inner join Salepurchase1 s1 on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)) " _
                        & " inner join Acm a on iif(s1.Trfac is null or s1.TrfAc = '',cstr(s1.acno),s1.TrfAc) = cstr(a.code) and a.slcd = s1.slcd " _
                        & " where s1.GSTvno <> '' and a.GSTno <> '' and (GS.vtype in ('ES') or (GS.vtype like 'DN' and (GS.Inout = 'I' or GS.Inout = ''))" _
                        & " or (GS.vtype like 'PR' and S1.Rncn = '*')) " _
                        & " and GS.Rcm = 'N' and GS.lorc <> 'I' and s1.Taxamt <> 0 and GS.vdt between #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "#" & lStatusFilter _
                        & " group by s1.gstvno,s1.vdt,a.name,a.statecode,GS.BillAmt order by s1.vdt,s1.gstvno,a.name"

            ElseIf rdIMPGView.Checked = True Then
                ' The IMPG view keeps only PB vouchers whose summary lorc is 'I' and that are not
                ' reverse charge.
                lSaleType = "IMPG"

                sstring = "select s1.GSTVno,s1.Vdt,a.Name,GS.BillAmt as Amount, sum(G.GSTOn) as taxable," _
                        & "sum(iif(isnull(G.CGSTAmt),0,G.CGSTAmt)) as CGST  ,sum(iif(isnull(G.SGSTAmt),0,G.SGSTAmt)) as SGST,sum(iif(isnull(G.IGSTAmt),0,G.IGSTAmt)) as IGST,a.StateCode " _
                        & " from ((SP1Gst G inner join SP1GstSumm GS on (G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno))" _
                        & " inner join Salepurchase1 s1 on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)) " _
                        & " inner join Acm a on iif(s1.Trfac is null or s1.TrfAc = '',cstr(s1.acno),s1.TrfAc) = cstr(a.code) and a.slcd = s1.slcd " _
                        & " where GS.GSTvno <> '' and GS.vtype in ('PB') and GS.lorc = 'I' and GS.Rcm = 'N' and GS.vdt between #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "# " & lStatusFilter _
                        & " group by s1.gstvno,s1.vdt,a.name,a.statecode,GS.BillAmt order by s1.vdt,s1.gstvno,a.name "

            Else
                ' The default B2B query takes PB vouchers and BR vouchers with summary Lorc 'C',
                ' for accounts whose lorc is not 'I'. filtstring begins with a space, so an empty
                ' filter still leaves valid "where a.lorc" text.
                sstring = "select s1.GSTVno,s1.Vdt,a.Name,GS.BillAmt as Amount, sum(G.GSTOn) as taxable," _
                        & "sum(iif(isnull(G.CGSTAmt),0,G.CGSTAmt)) as [CGST],sum(iif(isnull(G.SGSTAmt),0,G.SGSTAmt)) as [SGST]  ,sum(iif(isnull(G.IGSTAmt),0,G.IGSTAmt)) as [IGST],a.StateCode" _
                        & " from ((SP1Gst G " _
                        & " inner join SP1GstSumm GS on (G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno)) " _
                        & " inner join Salepurchase1 s1 on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)) " _
                        & " inner join Acm a on iif(s1.Trfac is null or s1.TrfAc = '',cstr(s1.acno),s1.TrfAc) = cstr(a.code) and a.slcd = s1.slcd " _
                        & " where" & filtstring & " a.lorc <> 'I' and (S1.trntype = 'PB' or (S1.trntype='BR' and GS.Lorc = 'C'))" _
                        & " and GS.vdt between #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "#" & lStatusFilter _
                        & " group by s1.gstvno,s1.vdt,a.name,a.statecode,GS.BillAmt order by s1.vdt,s1.gstvno,a.name"
            End If

            tDR = gda.GetRecords(sstring)

            If tDR.HasRows Then

                ' Excel is started only when the reader has rows, so an empty result opens
                ' nothing.
                objXLS = CreateObject("Excel.Application")
                objbook = objXLS.Workbooks.Add
                objsheet = objXLS.Sheets(1)
                lastcol = "I"

                r = 0
                While tDR.Read
                    ' The voucher date is stored as dd-MMM-yyyy text, the same format used for the
                    ' query's date range.
                    lolol(r, 0) = Convert.ToDateTime(tDR("vdt")).ToString("dd-MMM-yyyy")
                    lolol(r, 1) = tDR("gstvno")
                    lolol(r, 2) = tDR("name")
                    lolol(r, 3) = tDR("Amount")
                    lolol(r, 4) = tDR("taxable")
                    lolol(r, 5) = tDR("CGST")
                    lolol(r, 6) = tDR("SGST")
                    lolol(r, 7) = tDR("IGST")
                    lolol(r, 8) = tDR("statecode")
                    r = r + 1
                End While
                tDR.Close()

                If r > 0 Then

                    With objsheet

                        ' Rows 1 and 2 are merged across A to I, matching the nine exported
                        ' columns.
                        .range("A1:" & lastcol & "1").merge()
                        .range("A2:" & lastcol & "2").merge()

                        .range("A1:" & lastcol & "1").HorizontalAlignment = -4108 'xlcenter
                        .range("A1:" & lastcol & "1").Font.ColorIndex = 9
                        .range("A1:" & lastcol & "1").Font.Size = 12
                        .range("A1:" & lastcol & "1").Value = lSaleType & " PURCHASE INVOICES"
                        .range("A1:" & lastcol & "1").Font.Bold = True
                        .range("A1:" & lastcol & "1").Font.Underline = True

                        .range("A2:" & lastcol & "2").Value = "From : " & dtpFrom.Value & "  To :" & dtpTo.Value
                        .range("A2:" & lastcol & "2").Font.Bold = True
                        .range("A2:" & lastcol & "2").Font.Underline = True

                        .range("A4:" & lastcol & "4").Value = ColNames
                        ' The array is written starting at A5 into r+1 rows by 9 columns. For
                        ' example, with r = 3 the range is A5:I8, and the last of those rows comes
                        ' from empty array row 3.
                        .range("A5").Resize((r) + 1, 9).Value = lolol
                        ' Data ends on row r+4, so this font range covers the title, the header
                        ' and all data rows.
                        .range("A1:" & lastcol & ((r) + 4)).Font.Name = "Rockwell"
                        .range("A4:" & lastcol & "4").Interior.Colorindex = 34
                        .range("A4:" & lastcol & "4").Font.Color = 1
                        .range("A4:" & lastcol & "4").Font.Bold = True
                        .range("A4:" & lastcol & "4").Font.Size = 11
                        ' Because EntireColumn is used, the whole of column B gets text format,
                        ' whatever row bound is given.
                        .range("B5:B" & r + 1).EntireColumn.NumberFormat = "@"

                        ' Columns D to G (Amount, Taxable, CGST, SGST) get two-decimal formatting.
                        .range("D5:D" & r + 1).EntireColumn.NumberFormat = "##0.00"
                        .range("E5:E" & r + 1).EntireColumn.NumberFormat = "##0.00"
                        .range("F5:F" & r + 1).EntireColumn.NumberFormat = "##0.00"
                        .range("G5:G" & r + 1).EntireColumn.NumberFormat = "##0.00"

                        .Range("A:" & lastcol).entirecolumn.autofit()
                    End With

                End If

                ' The workbook is left open and visible for the user. Only the local references
                ' are released, and Excel is not quit.
                objXLS.visible = True

                objbook = Nothing
                objXLS = Nothing
            Else
                tDR.Close()
            End If

        Catch ex As Exception
            ' Errors are written to the log file and shown to the user.
            CreateTextFile("GSTR2F2.txt", ex.Message, "ErrLog")
            ' The reader may be Nothing or already closed, depending on where the error happened,
            ' so it is closed only if it is still open.
            If tDR IsNot Nothing AndAlso Not tDR.IsClosed Then tDR.Close()
            QuitExcel(objXLS)
            MsgBox(ex.Message)
        End Try

    End Sub

End Class
