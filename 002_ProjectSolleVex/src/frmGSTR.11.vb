' Builds an Excel report of GST sales invoices for the date range on the form, with the report
' type taken from the radio buttons. The handler picks one of three Jet SQL queries and reads its
' rows, through the reader returned by gda.GetRecords, into an in-memory array. It then writes a
' title, the period, a header row and the whole array to the first sheet in one assignment. Excel
' is started by late-bound COM before the query runs, so any run that reaches the end shows it,
' even with no rows.
Imports System.Data.OleDb

Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form

    Private Sub btnFormat2_Click(sender As Object, e As EventArgs) Handles btnFormat2.Click

        Dim lLastCol As Object, lsVno As String
        Dim lsParty As String, lsINVH As String
        Dim lsSQL As String
        Dim i As Long
        ' Holds at most 300,001 rows. One more raises an index error, which the Catch logs and shows,
        ' and Excel is then never made visible.
        Dim arr(300000, 9)
        Dim Dtr As OleDbDataReader
        Dim lstable As New DataTable
        Dim lstable1 As New DataTable

        Dim lblnB As Boolean, lsApp As Boolean
        Dim lsbw As String, lsbw2 As String, lsbq As String
        Dim lsbf As String, ls As String, dct As Double, cst As Double
        Dim H() As String
        ' The nine headings line up with columns A to I (lLastCol) and with array columns 0 to 8;
        ' the array's tenth column is never filled.
        H = {"Date", "Invoice", "Party Name", "Amount", "Taxable", "CGST Amt.", "SGST Amt.", "IGST Amt.", "StateCode"}
        Dim lsBsf As String, lsConvCity As String
        Dim lsVtype As String
        Dim lGstinFilter As String = ""

        Dim lSaleType As String

        lsbf = ""
        lsVno = ""
        lsParty = ""
        lsINVH = ""
        Dim lsNm As String

        Dim lsPosCond As String
        Dim lspos As String
        ' These are untyped Objects, so every Excel call below is late-bound, which is why
        ' lower-case names such as range and merge resolve.
        Dim excel, wb, ws

        lSaleType = ""

        Try

            ' Excel is created before any query, so a failure here reaches the Catch with no
            ' reader opened.
            excel = CreateObject("Excel.Application")
            wb = excel.Workbooks.Add
            ws = excel.Sheets(1)
            lLastCol = "I"
            i = 0

            If rdB2C.Checked = True Then
                lSaleType = "B2C"
                ' A party counts as B2C when it has no GSTno, or has one but the invoice date is
                ' before its appdt in acmextra; a party with a GSTno and appdt after the invoice
                ' still lands here.
                lGstinFilter = " (a.GSTno = '' or a.GSTno is null or (a.gstno <> '' and GS.vdt < ae.appdt)) and "
            ElseIf rdB2B.Checked = True Then
                lSaleType = "B2B"
                ' This is the complement of the B2C test, plus parties with a GSTno but no appdt.
                lGstinFilter = " (a.GSTno <> '' and (GS.vdt >= ae.appdt or appdt is null)) and "
            End If
            ' CDN and Export are tested after B2C/B2B, so either one replaces the title in lSaleType
            ' and runs its own query; lGstinFilter only feeds the query in the final Else branch.
            If rdCdnView.Checked = True Then
                lSaleType = "CDN"
                lSaleType = "CDN"

                ' CDN rows take trntype SR, DN or CN, skip vtyp SC and RC and status 'C', and keep
                ' CN or DN voucher types only when slcd1 is 'SA'. When TrfAc is blank, null or
                ' starts with '#', or localcent is 'C', the party is matched on acno and slcd;
                ' otherwise TrfAc is matched to the account code and the slcd test becomes a.slcd
                ' = a.slcd.
                lsSQL = "select s1.gstvno,s1.vdt,a.name,GS.BillAmt as Amount,sum(iif(isnull(G.GSTOn),0,G.GSTOn)) as taxable, " & _
                   " sum(iif(isnull(G.CGSTAmt),0,G.CGSTAmt)) as CGST,sum(iif(isnull(G.SGSTAmt),0,G.SGSTAmt)) as SGST," & _
                   " sum(iif(isnull(G.IGSTAmt),0,G.IGSTAmt)) as IGST,a.statecode " & _
                   " from ((((SP1Gst G " & _
                   " inner join SP1GstSumm GS " & _
                   " on (G.Vdt =GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno)) " & _
                   "inner join Salepurchase1 s1 " & _
                   " on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno )) " & _
                   " inner join Acm a " & _
                   " on iif(s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C', str(s1.acno),s1.TrfAc)= str(a.code) " & _
                   " and iif( s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C',s1.slcd,a.slcd)= a.slcd )" & _
                   " left join acmextra ae " & _
                   " on s1.acno=ae.code  )" & _
                   " where s1.GSTvno <> '' and (s1.status is null or s1.status <> 'C')" & _
                   " and s1.trntype in ('SR','DN','CN') and s1.vtyp  not in ('SC','RC') and (s1.slcd1='SA' or (s1.vtyp <>'CN' and s1.vtyp<>'DN')) and " & _
                   "GS.Rcm = 'N' and GS.vdt between #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# " & _
                       "and #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "# " & _
                       "group by s1.gstvno,s1.vdt,a.name,a.statecode,GS.BillAmt order by s1.vdt,s1.gstvno,a.name"
            ElseIf rdExportView.Checked = True Then

                lSaleType = "EXPORT"

                ' Export takes only vtype SE and matches the party directly on acno and slcd, with
                ' no acmextra join and no GSTIN filter.
                lsSQL = "select s1.gstvno,s1.vdt,a.name,GS.BillAmt as Amount,sum(iif(isnull(G.GSTOn),0,G.GSTOn)) as taxable, " & _
                  " sum(iif(isnull(G.CGSTAmt),0,G.CGSTAmt)) as CGST,sum(iif(isnull(G.SGSTAmt),0,G.SGSTAmt)) as SGST," & _
                  " sum(iif(isnull(G.IGSTAmt),0,G.IGSTAmt)) as IGST,a.statecode " & _
                  " from (((SP1Gst G " & _
                  " inner join SP1GstSumm GS " & _
                  " on (G.Vdt =GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno) )" & _
                  " inner join Salepurchase1 s1 " & _
                  " on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)  ) " & _
                  " inner join Acm a " & _
                  " on (a.code = s1.Acno and a.slcd = s1.slcd) )" & _
                  " where GS.vtype in ('SE') and GS.Rcm = 'N' and GS.vdt between #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# " & _
                      "and #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "# " & _
                      "group by s1.gstvno,s1.vdt,a.name,a.statecode,GS.BillAmt order by s1.vdt,s1.gstvno,a.name"
            Else

                ' Jet LIKE patterns select two-character types: S followed by a digit or B, Z
                ' followed by 1 to 9, ES, and BT only when Lorc is 'C'. Unlike the other two
                ' queries, a null BillAmt becomes 0 here. Null GST amounts are summed as 0 in all
                ' three queries.
                lsSQL = "select s1.gstvno,s1.vdt,a.name,iif(isnull(GS.BillAmt),0,GS.BillAmt) as Amount,sum(iif(isnull(G.GSTOn),0,G.GSTOn)) as taxable, " & _
                     " sum(iif(isnull(G.CGSTAmt),0,G.CGSTAmt)) as CGST,sum(iif(isnull(G.SGSTAmt),0,G.SGSTAmt)) as SGST," & _
                     " sum(iif(isnull(G.IGSTAmt),0,G.IGSTAmt)) as IGST,a.statecode " & _
                     " from ((((SP1Gst G " & _
                     " inner join SP1GstSumm GS " & _
                     " on (G.Vdt =GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno) ) " & _
                     " inner join Salepurchase1 s1 " & _
                     " on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno) ) " & _
                     " inner join Acm a " & _
                     " on iif(s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C',str(s1.acno),s1.TrfAc)= str(a.code) " & _
                     " and iif(s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C',s1.slcd,a.slcd)= a.slcd ) " & _
                     " left join acmextra ae " & _
                     " on s1.acno=ae.code )" & _
                     " where" & lGstinFilter & " s1.GSTvno <> '' and (GS.Vtype like 'S[0-9B]' or GS.vtype like 'Z[1-9]'" & _
                     " or GS.vtype like 'ES'" & _
                     " or (GS.vtype like 'BT' and GS.Lorc = 'C'))" & _
                     " and GS.vdt between #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# " & _
                     "and #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "# " & _
                     "group by s1.gstvno,s1.vdt,a.name,a.statecode,GS.BillAmt order by s1.vdt,s1.gstvno,a.name"

            End If
            Dtr = gda.GetRecords(lsSQL)

            Do While Dtr.Read()


                ' The leading apostrophe makes Excel store the date as text, exactly as the reader
                ' formats it.
                arr(i, 0) = "'" & Dtr.Item("vdt")
                arr(i, 1) = Dtr.Item("gstvno")
                arr(i, 2) = Dtr.Item("name")
                arr(i, 3) = Dtr.Item("Amount")
                arr(i, 4) = Dtr.Item("taxable")
                arr(i, 5) = Dtr.Item("CGST")
                arr(i, 6) = Dtr.Item("SGST")
                arr(i, 7) = Dtr.Item("IGST")
                arr(i, 8) = Dtr.Item("statecode")


                ' i serves as both the next free row of arr and the final row count used for the
                ' sheet ranges.
                i = i + 1


            Loop
            ' The reader is closed before any Excel work, so the Catch only needs to close it when
            ' a failure hits inside the read loop.
            Dtr.Close()

            ' With no rows, the sheet stays blank but Excel is still shown.
            If i > 0 Then

                With ws
                    .range("A1:" & lLastCol & "1").merge
                    .range("A2:" & lLastCol & "2").merge
                    .range("A1:" & lLastCol & "1").HorizontalAlignment = -4108
                    .range("A1:" & lLastCol & "1").Font.ColorIndex = 9
                    .range("A1:" & lLastCol & "1").Font.Size = 12
                    ' The title gives, for example, "B2B INVOICES"; if no type radio is checked,
                    ' lSaleType stays empty and the title is just " INVOICES".
                    .range("A1:" & lLastCol & "1").Value = lSaleType & " INVOICES"
                    .range("A1:" & lLastCol & "1").Font.Bold = True
                    .range("A1:" & lLastCol & "1").Font.Underline = True
                    .range("A2:" & lLastCol & "2").Value = "From : " & dtpFrom.Value & "  To :" & dtpTo.Value
                    .range("A2:" & lLastCol & "2").Font.Bold = True
                    .range("A2:" & lLastCol & "2").Font.Underline = True
                    .range("A4:" & lLastCol & "4").Value = H
                    ' The data starts at row 5. Resize(i + 1, 9) takes one row more than was
                    ' filled and only arr's first nine columns. For example, i = 3 gives A5:I8,
                    ' with data in rows 5 to 7 and a blank row 8.
                    .range("A5").Resize(i + 1, 9).Value = arr
                    ' With i = 3, i + 4 = 7, so the font covers the title down to the last data
                    ' row.
                    .range("A1:" & lLastCol & (i + 4)).Font.Name = "Rockwell"
                    .range("A4:" & lLastCol & "4").Interior.Colorindex = 34
                    .range("A4:" & lLastCol & "4").Font.Color = 1
                    .range("A4:" & lLastCol & "4").Font.Bold = True

                    .range("A4:" & lLastCol & "4").Font.Size = 11
                    ' Autofit runs after all values are written, so the widths reflect the data.
                    .Range("A:" & lLastCol).entirecolumn.autofit

                End With
            End If

            ' Only the workbook and application references are released here; the user now owns
            ' the visible Excel instance.
            excel.visible = True
            wb = Nothing
            excel = Nothing



        Catch ex As Exception
            ' Errors are written to the log file and shown to the user.
            CreateTextFile("GSTR1F2.txt", ex.Message, "ErrLog")
            ' The reader may be Nothing if the failure came before the query, or still open if it
            ' came during Read.
            If Dtr IsNot Nothing AndAlso Not Dtr.IsClosed Then Dtr.Close()
            QuitExcel(excel)
            MsgBox(ex.Message)
        End Try

    End Sub

End Class
