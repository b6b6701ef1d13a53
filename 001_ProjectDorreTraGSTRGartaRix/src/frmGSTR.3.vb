' Builds one of four invoice summaries (B2C, B2B, CDN or EXPORT) for the chosen date range and
' shows it in a new Excel workbook. The click handler picks the view from the radio buttons and
' assembles a SQL string. It reads the rows through gda.GetRecords into an in-memory array, then
' writes a merged title, a date line, a header row and the array to the first sheet through
' late-bound COM calls. On any exception it logs the message, closes the reader if it is still
' open, passes the Excel object to QuitExcel and shows the message.
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form

    Private Sub btnFormat2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFormat2.Click
        ' The bounds are inclusive, giving 200001 rows by 10 columns of Object. Only columns 0–8
        ' are filled, and a 200002nd row raises an index error that the Catch handles.
        Dim Data2(200000, 9)
        Dim rs As SqlClient.SqlDataReader
        Dim chk As String = ""
        Dim cndttn As String = ""
        Dim cndttn2 As String = ""
        Dim str, str2, strN As String
        str = ""
        Dim dtCDN As New DataTable
        Dim dtEXPORT As New DataTable
        Dim strFile As String
        Dim XcelApp As Object
        Dim XcelWrkBk, XcelWrkSht As Object
        Dim vdt, vno, vname, amt, taxable, cgst, sgst, igst, StateCode, rc, ecom As String
        Dim var1, cnt As Long
        Dim lLastCol As Object
        Dim header As String()
        header = New String(8) {}
        header(0) = "Date"
        header(1) = "Invoice"
        header(2) = "Party Name"
        header(3) = "Amount"
        header(4) = "Taxable"
        header(5) = "CGST Amt."
        header(6) = "SGST Amt."
        header(7) = "IGST Amt."
        header(8) = "StateCode"

        Dim viewTyp As String = ""

        Try
            XcelApp = CreateObject("Excel.Application")
            XcelWrkBk = XcelApp.Workbooks.Add
            XcelWrkSht = XcelApp.Sheets(1)

            lLastCol = "I"
            var1 = 0

            If rdB2C.Checked = True Then

                viewTyp = "B2C"
                ' B2C covers accounts with no GST number, and accounts whose GST number only
                ' applies from ae.appdt when the voucher date is earlier. This condition is only
                ' spliced into the final Else query.
                cndttn = " (a.GSTno = '' or a.GSTno is null or (a.gstno <> '' and GS.vdt < ae.appdt)) and "

            ElseIf rdB2B.Checked = True Then

                viewTyp = "B2B"
                ' B2B needs a GST number and a voucher date on or after appdt. A null appdt, such
                ' as when acmextra has no matching row under the left join, also counts.
                cndttn = " (a.GSTno <> '' and (GS.vdt >= ae.appdt or appdt is null)) and "

            End If

            ' CDN and EXPORT are checked after B2C/B2B, so either one overrides viewTyp, and the
            ' cndttn set above goes unused.
            If rdCdnView.Checked = True Then
                viewTyp = "CDN"
                ' The party comes from TrfAc when it is non-empty, does not start with '#' and
                ' localcent is not 'C'; otherwise it comes from acno with s1.slcd. Grouping per
                ' invoice sums the line-level taxable and tax amounts alongside the bill total.
                str = "select s1.gstvno,s1.vdt,a.name,GS.BillAmt as Amount,sum(G.GSTOn) as taxable,sum(G.CGSTAmt) as CGST,sum(G.SGSTAmt) as SGST, sum(G.IGSTAmt) as IGST,a.statecode " +
                  "from SP1Gst G with (nolock) inner join SP1GstSumm GS with (nolock) on (G.Vdt =GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno) " +
                  "inner join Salepurchase1 s1 with (nolock) on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)  " +
                  "inner join Acm a with (nolock) on case when (s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C') then Convert(nvarchar(10),s1.acno) else s1.TrfAc end = Convert(nvarchar(10),a.code) and case when s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C' then s1.slcd else a.slcd end  = a.slcd left join acmextra ae with (nolock) on s1.acno=ae.code " +
                  " where s1.GSTvno <> '' and (s1.status is null or s1.status <> 'C') and s1.trntype in ('SR','DN','CN') and s1.vtyp  not in ('SC','RC') and (s1.slcd1='SA' or (s1.vtyp <>'CN' and s1.vtyp<>'DN')) and GS.Rcm = 'N' and GS.vdt between '" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "' and '" & Format(dtpTo.Value, "dd-MMM-yyyy") & "'" +
                  " group by s1.gstvno,s1.vdt,a.name,a.statecode,GS.BillAmt order by s1.vdt,s1.gstvno,a.name"
            ElseIf rdExportView.Checked = True Then
                viewTyp = "EXPORT"
                ' Exports are limited to vtype 'SE' and join the party directly on acno and slcd,
                ' with no transfer-account logic.
                str = "select s1.gstvno,s1.vdt,a.name,GS.BillAmt as Amount,sum(G.GSTOn) as taxable,sum(G.CGSTAmt) as CGST,sum(G.SGSTAmt) as SGST, sum(G.IGSTAmt) as IGST,a.statecode " +
                  "from SP1Gst G with (nolock) inner join SP1GstSumm GS with (nolock) on (G.Vdt =GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno) " +
                  "inner join Salepurchase1 s1 with (nolock) on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)  " +
                  "inner join Acm a with (nolock) on (a.code = s1.Acno and a.slcd = s1.slcd) where GS.vtype in ('SE') and (s1.Status <> 'C' or s1.Status is null) and GS.Rcm = 'N' and GS.vdt between '" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "' and '" & Format(dtpTo.Value, "dd-MMM-yyyy") & "'" +
" group by s1.gstvno,s1.vdt,a.name,a.statecode,GS.BillAmt order by s1.vdt,s1.gstvno,a.name"
            Else
                ' 'S[0-9B]' matches S0–S9 and SB, and 'Z[1-9]' matches Z1–Z9. BT vouchers count
                ' only when Lorc is 'C'.
                str = "select s1.gstvno,s1.vdt,a.name,GS.BillAmt as Amount,sum(G.GSTOn) as taxable,sum(G.CGSTAmt) as CGST,sum(G.SGSTAmt) as SGST, sum(G.IGSTAmt) as IGST,a.statecode " +
                     "from SP1Gst G with (nolock) inner join SP1GstSumm GS with (nolock) on (G.Vdt =GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno) " +
                     "inner join Salepurchase1 s1 with (nolock) on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)" +
                     " inner join Acm a with (nolock) on case when (s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C') then Convert(nvarchar(10),s1.acno) else s1.TrfAc end = Convert(nvarchar(10),a.code) and case when s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#' " +
                     " or s1.localcent = 'C' then s1.slcd else a.slcd end  = a.slcd left join acmextra ae with (nolock) on s1.acno=ae.code" +
                       " where" & cndttn &
                       " s1.GSTvno <> '' and (GS.Vtype like 'S[0-9B]' or GS.vtype like 'Z[1-9]' or GS.vtype like 'ES' or (GS.vtype like 'BT' and GS.Lorc = 'C')) and (s1.Status <> 'C' or s1.Status is null) and GS.vdt between '" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "' and '" & Format(dtpTo.Value, "dd-MMM-yyyy") & "'" +
 " group by s1.gstvno,s1.vdt,a.name,a.statecode,GS.BillAmt order by s1.vdt,s1.gstvno,a.name"
            End If

            rs = gda.GetRecords(str)
            Do While rs.Read
                ' The leading apostrophe makes Excel keep the date as text instead of converting
                ' it.
                Data2(var1, 0) = "'" & rs.Item("vdt")
                Data2(var1, 1) = rs.Item("gstvno")
                Data2(var1, 2) = rs.Item("name")
                Data2(var1, 3) = rs.Item("Amount")
                Data2(var1, 4) = rs.Item("taxable")
                Data2(var1, 5) = rs.Item("CGST")
                Data2(var1, 6) = rs.Item("SGST")
                Data2(var1, 7) = rs.Item("IGST")
                Data2(var1, 8) = rs.Item("statecode")
                var1 = var1 + 1
            Loop

            ' The reader is closed before any Excel work, so the connection is not held while the
            ' sheet is filled.
            rs.Close()

            ' With no rows the sheet stays blank, but Excel is still made visible below.
            If var1 > 0 Then
                With XcelWrkSht
                .Range("A1:" & lLastCol & "1").merge()
                .Range("A2:" & lLastCol & "2").merge()

                    .Range("A1:" & lLastCol & "1").HorizontalAlignment = -4108 ' alignment of cell (center)
                    .Range("A1:" & lLastCol & "1").Font.ColorIndex = 9
                    .Range("A1:" & lLastCol & "1").Font.Size = 12
                    .Range("A1:" & lLastCol & "1").Value = viewTyp & " INVOICES"
                    .Range("A1:" & lLastCol & "1").Font.Bold = True
                    .Range("A1:" & lLastCol & "1").Font.Underline = True
                    .Range("A2:" & lLastCol & "2").Value = "From : " & dtpFrom.Value & "  To :" & dtpTo.Value
                    .Range("A2:" & lLastCol & "2").Font.Bold = True
                    .Range("A2:" & lLastCol & "2").Font.Underline = True

                    .Range("A4:" & lLastCol & "4").Value = header
                    ' Rows start at 5. Excel takes the top-left block of the array, so with 3 rows
                    ' the range is A5:I8, where row 8 comes from the empty Data2(3,*). Array
                    ' column 9 is ignored.
                    .Range("A5").Resize(var1 + 1, 9).Value = Data2 ' resize(no. of rows, no. of col)
                    ' + binds tighter than &, so var1 + 4 is added before concatenation. With 3
                    ' rows this gives A1:I7, the last data row.
                    .Range("A1:" & lLastCol & var1 + 4).Font.Name = "Rockwell"  'global font
                    .Range("A4:" & lLastCol & "4").Interior.Colorindex = 34
                    .Range("A4:" & lLastCol & "4").Font.Color = 1
                    .Range("A4:" & lLastCol & "4").Font.Bold = True
                    .Range("A4:" & lLastCol & "4").Font.Size = 11

                    .Range("A:" & lLastCol).entirecolumn.autofit()

                End With

            End If

            ' The workbook is handed to the user open and visible rather than saved.
            XcelApp.Visible = True

            ' Only the references are dropped here, so the visible Excel instance stays running.
            XcelWrkBk = Nothing
            XcelApp = Nothing


        Catch ex As Exception
            ' Any failure, including a row overflow, is written to this log file and shown to the
            ' user.
            CreateTextFile("GSTR1F2.txt", ex.Message, "ErrLog")
            ' rs is still Nothing if the failure came before GetRecords, for example when Excel
            ' could not be created.
            If rs IsNot Nothing AndAlso Not rs.IsClosed Then rs.Close()
            QuitExcel(XcelApp)
            MsgBox(ex.Message)
        End Try

    End Sub
End Class
