' Exports invoice rows for a chosen date range into a new Excel sheet, adds typed invoice numbers
' to a quoted list and reruns the main load, and searches the invoice grid. The export picks one
' of three queries from the radio buttons and buffers the rows in an array. It then writes a
' title, a header row and the data to the sheet in one block. Searching keeps its state in
' mFindText, mFoundRow and mFindNext between calls, so Find Next resumes after the last match.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Math
Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the query, reads every row into g, then formats the sheet; any error is logged to
    ''' GSTR1.txt, the reader is closed and Excel is quit.
    ''' </summary>
    Private Sub btnFormat3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFormat3.Click
        ' g holds at most 300001 rows (0 to 300000); a larger result overflows the array, and the
        ' Catch logs the error and shows it. Column 13 is never filled, and only columns 0 to 12 are
        ' written to the sheet.
        Dim g(0 To 300000, 0 To 13)
        Dim rsTmp As SqlDataReader
        Dim dtTmp, dtTmp1 As DataTable
        Dim mtype, mTitle As String
        ' These are declared as Object, so each Excel call on them is resolved at run time through
        ' COM.
        Dim xlapp, xlsBook, xlsSheet As Object
        Dim st As String
        Dim hdr() As String
        Dim lGstinFilter, ss4, ss5 As String
        Dim lLastCol As Object
        lGstinFilter = ""
        ss4 = ""
        ss5 = ""
        st = ""
        mtype = ""
        dtTmp = New DataTable
        dtTmp1 = New DataTable
        Dim Query As String
        Dim cnt As Long
        Dim ex As Exception

        hdr = New String() {"Date", "Invoice", "Party Name", "GSTIN", "HSN", "Amount", "Taxable", "CGST Per", "CGST Amt.", "SGST Per", "SGST Amt.", "IGST Per", "IGST Amt."}
        mTitle = ""
        Try
            xlapp = CreateObject("Excel.Application")
            xlsBook = xlapp.Workbooks.Add
            xlsSheet = xlapp.Sheets(1)

            ' "M" is the 13th column, matching the 13 header entries and columns 0 to 12 of g.
            lLastCol = "M"
            cnt = 0
            If rdB2C.Checked = True Then
                mTitle = "B2C"
                ' B2C takes parties with no GSTIN, or with a GSTIN whose voucher date is before
                ' ae.appdt; a GSTIN party with a null appdt fails the date test here, so it lands
                ' only in B2B.
                lGstinFilter = " (a.GSTno = '' or a.GSTno is null or (a.gstno <> '' and GS.vdt < ae.appdt)) and "
            ElseIf rdB2B.Checked = True Then
                mTitle = "B2B"
                ' B2B is the complement for GSTIN parties: the voucher date is on or after appdt,
                ' or appdt is null because acmextra has no row for the account.
                lGstinFilter = " (a.GSTno <> '' and (GS.vdt >= ae.appdt or appdt is null)) and "
            End If
            ' For the CDN and export views, lGstinFilter is ignored because only the default query uses it.
            ' If neither B2C nor B2B is checked, lGstinFilter stays empty and the default query has no
            ' GSTIN filter.
            If rdCdnView.Checked = True Then
                mTitle = "CDN"
                ' Credit/debit notes: trntype SR, DN or CN, vtyp not SC or RC, and CN/DN voucher
                ' types only when slcd1 is 'SA'; the party is the TrfAc account unless TrfAc is
                ' empty, null, starts with '#' or localcent is 'C', in which case it is acno with
                ' s1.slcd.
                Query = "select s1.vdt,s1.gstvno as InvoiceNo,a.name,a.GSTNo,G.hsncode,G.GSTOn as taxable, g.CGSTPer,G.CGSTAmt,g.SGSTPer,G.SGSTAmt,G.IGSTPer,G.IGSTAmt,GS.BillAmt as Amount " & _
                        "from SP1Gst G with (nolock) inner join SP1GstSumm GS with (nolock) on (G.Vdt =GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno) " & _
                        "inner join Salepurchase1 s1 with (nolock) on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)  " & _
                        "inner join Acm a with (nolock) on case when (s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C') then Convert(nvarchar(10),s1.acno) else s1.TrfAc end = Convert(nvarchar(10),a.code) and case when s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#' " & _
                        " or s1.localcent = 'C' then s1.slcd else a.slcd end  = a.slcd " & _
                        "left join acmextra ae with (nolock) on s1.acno=ae.code  " & _
                        "where s1.GSTvno <> '' and (s1.status is null or s1.status <> 'C') and s1.trntype in ('SR','DN','CN') and s1.vtyp  not in ('SC','RC') and (s1.slcd1='SA' or (s1.vtyp <>'CN' and s1.vtyp<>'DN')) and GS.Rcm = 'N' and GS.vdt between '" & _
                        Format(dtpFrom.Value, "dd-MMM-yyyy") & "' and '" & Format(dtpTo.Value, "dd-MMM-yyyy") & "' order by s1.vdt,s1.gstvno,a.name"
            ElseIf rdExportView.Checked = True Then
                mTitle = "EXPORT"
                ' Exports take only voucher type 'SE' and join the account directly on acno and
                ' slcd, with no TrfAc substitution.
                Query = "select s1.vdt,s1.gstvno as InvoiceNo,a.name,a.GSTNo,G.hsncode,G.GSTOn as taxable, g.CGSTPer,G.CGSTAmt,g.SGSTPer,G.SGSTAmt,G.IGSTPer,G.IGSTAmt,GS.BillAmt as Amount " & _
                        "from SP1Gst G with (nolock) inner join SP1GstSumm GS with (nolock) on (G.Vdt =GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno) " & _
                        "inner join Salepurchase1 s1 with (nolock) on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)  " & _
                        "inner join Acm a with (nolock) on (a.code = s1.Acno and a.slcd = s1.slcd) " & _
                        "where GS.vtype in ('SE') and (s1.status is null or s1.status <> 'C') and GS.Rcm = 'N' and GS.vdt between '" & _
                        Format(dtpFrom.Value, "dd-MMM-yyyy") & "' and '" & Format(dtpTo.Value, "dd-MMM-yyyy") & "' order by s1.vdt,s1.gstvno,a.name"
            Else
                ' Default sales: voucher types S plus a digit or B, Z1 to Z9, ES, or BT with Lorc
                ' 'C'; lGstinFilter is spliced right after "where" and ends in "and ", so an empty
                ' filter still leaves a valid clause. All three queries drop status 'C' rows and
                ' sort by date, invoice and name.
                Query = "select s1.vdt,s1.gstvno as InvoiceNo,a.name,a.GSTNo,G.hsncode,G.GSTOn as taxable, g.CGSTPer,G.CGSTAmt,g.SGSTPer,G.SGSTAmt,G.IGSTPer,G.IGSTAmt,GS.BillAmt as Amount " & _
                        "from SP1Gst G with (nolock) inner join SP1GstSumm GS with (nolock) on (G.Vdt =GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno) " & _
                        "inner join Salepurchase1 s1 with (nolock) on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno) " & _
                        "inner join Acm a with (nolock) on case when (s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C') then Convert(nvarchar(10),s1.acno) else s1.TrfAc end = Convert(nvarchar(10),a.code) and case when s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#' " & _
                        " or s1.localcent = 'C' then s1.slcd else a.slcd end  = a.slcd " & _
                        "left join acmextra ae with (nolock) on s1.acno=ae.code where" & lGstinFilter & " s1.GSTvno <> '' and (s1.status is null or s1.status <> 'C') and (GS.Vtype like 'S[0-9B]' or GS.vtype like 'Z[1-9]' or GS.vtype like 'ES' or (GS.vtype like 'BT' and GS.Lorc = 'C')) and GS.vdt between '" & _
                        Format(dtpFrom.Value, "dd-MMM-yyyy") & "' and '" & Format(dtpTo.Value, "dd-MMM-yyyy") & "' order by s1.vdt,s1.gstvno,a.name"
            End If
            rsTmp = gda.GetRecords(Query)
            While rsTmp.Read
                ' The leading apostrophe makes Excel store the date as text instead of converting
                ' it.
                g(cnt, 0) = "'" & rsTmp.Item("vdt")
                g(cnt, 1) = rsTmp.Item("InvoiceNo")
                g(cnt, 2) = rsTmp.Item("name")
                g(cnt, 3) = rsTmp.Item("GSTNo")
                g(cnt, 4) = rsTmp.Item("hsncode")
                ' Amount is written before taxable so the columns line up with hdr, not with the
                ' SELECT order.
                g(cnt, 5) = rsTmp.Item("Amount")
                g(cnt, 6) = rsTmp.Item("taxable")
                g(cnt, 7) = rsTmp.Item("CGSTPer")
                g(cnt, 8) = rsTmp.Item("CGSTAmt")
                g(cnt, 9) = rsTmp.Item("SGSTPer")
                g(cnt, 10) = rsTmp.Item("SGSTAmt")
                g(cnt, 11) = rsTmp.Item("IGSTPer")
                g(cnt, 12) = rsTmp.Item("IGSTAmt")
                cnt = cnt + 1
            End While
            rsTmp.Close()
            ' With no rows, nothing is written, but the blank workbook is still shown.
            If cnt > 0 Then
                With xlsSheet
                    .Range("A1:" & lLastCol & "1").merge()
                    .Range("A2:" & lLastCol & "2").merge()
                    ' -4108 is Excel's xlCenter alignment constant.
                    .Range("A1:" & lLastCol & "1").HorizontalAlignment = -4108
                    .Range("A1:" & lLastCol & "1").Font.ColorIndex = 9
                    .Range("A1:" & lLastCol & "1").Font.Size = 12
                    .Range("A1:" & lLastCol & "1").Value = mTitle + " INVOICES"
                    .Range("A1:" & lLastCol & "1").Font.Bold = True
                    .Range("A1:" & lLastCol & "1").Font.Underline = True
                    .Range("A2:" & lLastCol & "2").Value = "From : " & dtpFrom.Value & "  To :" & dtpTo.Value
                    .Range("A2:" & lLastCol & "2").Font.Bold = True
                    .Range("A2:" & lLastCol & "2").Font.Underline = True
                    ' The 13-element hdr array fills A4:M4 in one assignment.
                    .Range("A4:" & lLastCol & "4").Value = hdr
                    ' Resize takes the first cnt+1 rows of g; for cnt = 3 it fills A5:M8, and row
                    ' 8 comes from the unfilled g(3, ...) row, so it is blank.
                    .Range("A5").Resize(cnt + 1, 13).Value = g
                    ' Data ends at row cnt+4, so the font covers the title, header and all data
                    ' rows.
                    .Range("A1:" & lLastCol & cnt + 4).Font.Name = "Rockwell"
                    .Range("A4:" & lLastCol & "4").Interior.Colorindex = 34
                    .Range("A4:" & lLastCol & "4").Font.Color = 1
                    .Range("A4:" & lLastCol & "4").Font.Bold = True
                    .Range("A4:" & lLastCol & "4").Font.Size = 11
                    .Range("A:" & lLastCol).entirecolumn.autofit
                End With
            End If
            ' The workbook is left open and unsaved for the user; only the references are dropped.
            xlapp.visible = True
            xlsBook = Nothing
            xlapp = Nothing
        Catch ex
            CreateTextFile("GSTR1.txt", ex.Message, "ErrLog")
            ' rsTmp is still Nothing if the error came before GetRecords returned.
            If rsTmp IsNot Nothing AndAlso Not rsTmp.IsClosed Then rsTmp.Close()
            QuitExcel(xlapp)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Shared, empty handler for the three show-all check boxes.
    ''' </summary>
    Private Sub ChkShowAllSale_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowAllExp.CheckedChanged, ChkShowAllSale.CheckedChanged, chkShowAllCDN.CheckedChanged
    End Sub

    ''' <summary>
    ''' Adds the typed invoice to mGSTvno and reloads through btnOk_Click, with mAddInvoice True
    ''' only for the duration of that call.
    ''' </summary>
    Private Sub btnAddInvoice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddInvoice.Click
        If txtAddInvoice.Text <> "" Then
            mAddInvoice = True
            ' Single quotes in the text are doubled; starting from "" with text A1, this gives
            ' "'A1',", and a later B2 gives "'A1','B2',".
            mGSTvno = mGSTvno & IIf(mGSTvno = "", "'", ",'") & txtAddInvoice.Text.Replace("'", "''") & "',"
            ' Drops the trailing comma, leaving a list such as 'A1','B2'.
            mGSTvno = Microsoft.VisualBasic.Left(mGSTvno, Len(mGSTvno) - 1)
            Call btnOk_Click(Nothing, Nothing)
            txtAddInvoice.Text = ""
            txtAddInvoice.Focus()
            mAddInvoice = False
        End If
    End Sub

    ''' <summary>
    ''' Setting mFindNext makes SearchGrid continue after the previous match instead of from the
    ''' top.
    ''' </summary>
    Private Sub btnFindNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindNext.Click
        mFindNext = True
        SearchGrid()
    End Sub

    Private mFoundRow As Integer
    Private mFindText As String
    ''' <summary>
    ''' The search steps through the rows after mFoundRow. Changing the search text starts again from
    ''' row 0.
    ''' </summary>
    Public Sub SearchGrid()
        Dim i As Integer
        Dim nStart As Integer
        Dim found As Boolean
        ' Changed text cancels Find Next, so the next two lines restart the search from row -1.
        If mFindText <> Trim(txtFind.Text) Then mFindNext = False
        If Not mFindNext Then mFindText = Trim(txtFind.Text)
        If Not mFindNext Then mFoundRow = -1
        If Trim(mFindText) <> "" Then
            nStart = mFoundRow
            ' Cleared before the loop so that a pass with no match leaves -1 and reports Not
            ' Found.
            mFoundRow = -1
            For i = nStart + 1 To GridInvoice.Rows.Count - 1
                ' The blank rows that pad the list end the search.
                If IsDBNull(GridInvoice.Item("invoiceNo", i).Value) Then Exit For
                ' A row matches if the text occurs in the joined ID, name, invoice, status, GSTIN
                ' and date columns, or if the text has a nonzero numeric value equal to the
                ' invoice value; "1500" matches either way.
                found = InStr(GridInvoice.Item("altercode", i).Value + " " + GridInvoice.Item("customerName", i).Value + " " + GridInvoice.Item("invoiceNo", i).Value + " " + GridInvoice.Item("Status", i).Value + " " + GridInvoice.Item("customerGSTIN", i).Value + " " + GridInvoice.Item("invoiceDate", i).Value, mFindText) <> 0 _
                Or IIf(Val(mFindText) = 0, False, (Val(GridInvoice.Item("invoiceValue", i).Value) = Val(mFindText)))

                If found Then
                    mFoundRow = i
                    mFindNext = True
                    ' The search stops at the first match and keeps mFoundRow, so Find Next resumes
                    ' from the following row.
                    GoTo l99:
                End If
            Next
l99:
        End If
        ' The find panel is hidden whatever the result.
        gbFind.Visible = False
        If mFoundRow = -1 Then
            MsgBox(" Not Found", MsgBoxStyle.Information)
            GridInvoice.Focus()
            ' Clearing mFindNext makes the next search start again from the first row.
            mFindNext = False
        Else
            ' Each CurrentCell assignment makes the grid bring that row into view; for a match
            ' past row 13 it moves to five rows above before landing on column 1 of the match.
            GridInvoice.CurrentCell = GridInvoice.Item(0, mFoundRow)
            GridInvoice.Focus()
            If mFoundRow > 13 Then
                GridInvoice.CurrentCell = GridInvoice.Item(0, mFoundRow - 5)
            Else
                GridInvoice.CurrentCell = GridInvoice.Item(0, mFoundRow)
            End If
            GridInvoice.CurrentCell = GridInvoice.Item(1, mFoundRow)
            ' FillDetails runs with the matched row current.
            FillDetails()
            GridInvoice.Focus()
        End If
    End Sub

    Private Sub txtFind_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFind.GotFocus
        ' Selecting the text lets new typing replace the previous search.
        txtFind.SelectAll()
    End Sub

End Class
