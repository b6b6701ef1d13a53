' Exports a GST sales register from the selected date range to a new Excel workbook, and handles
' adding invoices and finding the next match in the grid. The export runs one of three Access SQL
' queries: credit and debit notes, exports, or general sales narrowed to B2B or B2C. It copies the
' rows into a 2-D array and pastes them into the sheet in one assignment through late-bound COM.
' The add-invoice handler extends the quoted, comma-separated list in mGSTvno and reruns
' btnOk_Click with mAddInvoice raised. Find-next raises mFindNext and calls SearchGrid.
Imports System.Data.OleDb
Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form

    Private mRowIndex As Integer
#Region "GET GRID"


    ''' <summary>
    ''' Picks a query from the radio buttons, reads every row into bGrid, and writes the title, the
    ''' date-range line, the headings and the data block to the first sheet before showing Excel.
    ''' </summary>
    Private Sub btnFormat3_Click(sender As Object, e As EventArgs) Handles btnFormat3.Click
        'Get Record and write into excel
        Dim bGrid(300000, 13) As Object
        Dim rsTmp As OleDbDataReader
        Dim tblSel As New DataTable
        Dim tblCustomer As New DataTable
        Dim mQry As String
        Dim mSaleType As String
        Dim lGstinFilter As String = ""
        Dim mWithoutSign As String = ""
        Dim mCrTrfAc As String = ""
        Dim mSField As String = ""
        Dim mDrCheck As String = ""
        Dim cntrow As Long

        Dim lLastCol As Object
        ' Thirteen headings fill columns A to M, which matches lLastCol and the 13 columns pasted
        ' from bGrid.
        Dim Heading(12) As String
        Heading(0) = "Date"
        Heading(1) = "Invoice"
        Heading(2) = "Party Name"
        Heading(3) = "GSTIN"
        Heading(4) = "HSN"
        Heading(5) = "Amount"
        Heading(6) = "Taxable"
        Heading(7) = "CGST Per"
        Heading(8) = "CGST Amt."
        Heading(9) = "SGST Per"
        Heading(10) = "SGST Amt."
        Heading(11) = "IGST Per"
        Heading(12) = "IGST Amt."
        Dim mHead() As String = Heading

        'Form Excel Header

        Dim xlapp As Object
        Dim xlWkBk As Object
        Dim xlSheet As Object
        mSaleType = ""
        Try
            ' Late binding through the ProgID throws when Excel is not registered, and the Catch
            ' then logs and reports it.
            xlapp = CreateObject("Excel.Application")
            xlWkBk = xlapp.Workbooks.Add
            xlSheet = xlapp.Sheets(1)

            lLastCol = "M"
            cntrow = 0
            If Me.rdB2C.Checked = True Then
                mSaleType = "B2C"
                ' A party counts as B2C when it has no GSTIN, or when the bill date falls before
                ' its acmextra appdt. The trailing " and " joins the filter to the general query's
                ' next condition.
                lGstinFilter = " (a.GSTno = '' or a.GSTno is null or (a.gstno <> '' and GS.vdt < ae.appdt)) and "
            ElseIf Me.rdB2B.Checked Then
                mSaleType = "B2B"
                ' A party with a GSTIN and a null appdt lands here, because the B2C test "vdt <
                ' appdt" is not true when appdt is null.
                lGstinFilter = " (a.GSTno <> '' and (GS.vdt >= ae.appdt or appdt is null)) and "
            End If

            ' This If is separate from the B2B/B2C one, so CDN or Export overrides mSaleType.
            ' lGstinFilter is only spliced into the general query. With no option checked the general
            ' query runs unfiltered and the title reads " INVOICES".
            If Me.rdCdnView.Checked = True Then
                mSaleType = "CDN"

                ' The Acm join picks the party this way: if TrfAc is null, empty or starts with
                ' '#', or localcent is 'C', it matches s1.acno and s1.slcd. Otherwise it matches
                ' TrfAc against str(a.code), and the slcd test reduces to a.slcd = a.slcd. Rows
                ' need a GST number and a status other than 'C'. Types CN and DN pass only when
                ' slcd1 is 'SA'.
                mQry = "select format(s1.vdt,'dd-mmm-yyyy') as [vdt],s1.gstvno as InvoiceNo,a.name,a.GSTNo,G.hsncode," &
                                         "iif(isnull(G.GSTOn),0,G.GSTOn) as taxable, " &
                                            " g.CGSTPer,iif(isnull(G.CGSTAmt),0,G.CGSTAmt) as [CGSTAmt],g.SGSTPer,iif(isnull(G.SGSTAmt),0,G.SGSTAmt) as [SGSTAmt]," &
                                            "G.IGSTPer,iif(isnull(G.IGSTAmt),0,G.IGSTAmt) as [IGSTAmt],iif(isnull(GS.BillAmt),0,GS.BillAmt) as Amount " &
                                              " from ((((SP1Gst G " &
                                              " inner join SP1GstSumm GS " &
                                              " on (G.Vdt =GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno) )" &
                                              " inner join Salepurchase1 s1 " &
                                              " on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno) ) " &
                                              " inner join Acm a " &
                                              " on iif(s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C', str(s1.acno),s1.TrfAc)" &
                                              " = str(a.code)  " &
                                              " and iif(s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C',s1.slcd,a.slcd)= a.slcd )" &
                                              " left join acmextra ae " &
                                              " on s1.acno=ae.code  )  where s1.GSTvno <> '' and (s1.status is null or s1.status <> 'C') and s1.trntype in ('SR','DN','CN') and" &
                                              " s1.vtyp  not in ('SC','RC') and (s1.slcd1='SA' or (s1.vtyp <>'CN' and s1.vtyp<>'DN'))" &
                                              " and GS.Rcm = 'N' and GS.vdt between #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "#" &
                                              " order by s1.vdt,s1.gstvno,a.name"


            ElseIf Me.rdExportView.Checked Then
                mSaleType = "EXPORT"
                ' Exports join Acm directly on acno and slcd and take only vtype 'SE'.
                ' lGstinFilter is not used, so the B2B/B2C choice has no effect here.
                mQry = "select format(s1.vdt,'dd-mmm-yyyy') as [vdt],s1.gstvno as InvoiceNo,a.name,a.GSTNo,G.hsncode," &
                                            "iif(isnull(G.GSTOn),0,G.GSTOn) as taxable, " &
                                             " g.CGSTPer,iif(isnull(G.CGSTAmt),0,G.CGSTAmt) as [CGSTAmt],g.SGSTPer,iif(isnull(G.SGSTAmt),0,G.SGSTAmt) as [SGSTAmt]," &
                                             "G.IGSTPer,  iif(isnull(G.IGSTAmt),0,G.IGSTAmt) as [IGSTAmt],iif(isnull(GS.BillAmt),0,GS.BillAmt) as Amount " &
                                             " from (((SP1Gst G " &
                                              " inner join SP1GstSumm GS " &
                                              " on (G.Vdt =GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno) )" &
                                              " inner join Salepurchase1 s1 " &
                                              " on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno) ) " &
                                              " inner join Acm a " &
                                              " on (a.code = s1.Acno and a.slcd = s1.slcd))" &
                                              " where GS.vtype in ('SE') and GS.Rcm = 'N'" &
                                              " and GS.vdt between #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "#" &
                                              " order by s1.vdt,s1.gstvno,a.name"
            Else
                ' Under Access LIKE, 'S[0-9B]' matches S followed by a digit or B, so 'S5' and
                ' 'SB' match but 'SA' does not. 'Z[1-9]' excludes 'Z0', and 'BT' passes only when
                ' Lorc is 'C'. The BETWEEN dates are inclusive at both ends.
                mQry = "select format(s1.vdt,'dd-mmm-yyyy') as [vdt],s1.gstvno as InvoiceNo,a.name,a.GSTNo,G.hsncode," &
                                          "iif(isnull(G.GSTOn),0,G.GSTOn) as taxable," &
                                            " g.CGSTPer,iif(isnull(G.CGSTAmt),0,G.CGSTAmt) as [CGSTAmt],g.SGSTPer,iif(isnull(G.SGSTAmt),0,G.SGSTAmt) as [SGSTAmt]," &
                                            "G.IGSTPer,iif(isnull(G.IGSTAmt),0,G.IGSTAmt) as [IGSTAmt],iif(isnull(GS.BillAmt),0,GS.BillAmt) as Amount " &
                                              " from ((((SP1Gst G " &
                                              " inner join SP1GstSumm GS " &
                                              " on (G.Vdt =GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno) ) " &
                                              " inner join Salepurchase1 s1 " &
                                              " on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno) )" &
                                              " inner join Acm a " &
                                              " on iif(s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C'," &
                                              " str(s1.acno), s1.TrfAc )" &
                                              "= str(a.code)  and iif(s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C',s1.slcd ,a.slcd )= a.slcd ) " &
                                              " left join acmextra ae " &
                                              " on s1.acno=ae.code ) " &
                                              " where" & lGstinFilter &
                                              " s1.GSTvno <> '' and (GS.Vtype like 'S[0-9B]' or GS.vtype like 'Z[1-9]' or GS.vtype like 'ES' or (GS.vtype like 'BT' and GS.Lorc = 'C'))" &
                                              " and GS.vdt between #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "#" &
                                              " order by s1.vdt,s1.gstvno,a.name"
            End If

            rsTmp = gda.GetRecords(mQry)

            While rsTmp.Read
                ' The leading apostrophe makes Excel store the formatted date as text instead of
                ' converting it. The sheet order differs from the query order: Amount is written
                ' to column 5, ahead of taxable.
                bGrid(cntrow, 0) = "'" & rsTmp.Item("vdt")
                bGrid(cntrow, 1) = rsTmp.Item("InvoiceNo")
                bGrid(cntrow, 2) = rsTmp.Item("name")
                bGrid(cntrow, 3) = rsTmp.Item("GSTNo")
                bGrid(cntrow, 4) = rsTmp.Item("hsncode")
                bGrid(cntrow, 5) = rsTmp.Item("Amount")
                bGrid(cntrow, 6) = rsTmp.Item("taxable")
                bGrid(cntrow, 7) = rsTmp.Item("CGSTPer")
                bGrid(cntrow, 8) = rsTmp.Item("CGSTAmt")
                bGrid(cntrow, 9) = rsTmp.Item("SGSTPer")
                bGrid(cntrow, 10) = rsTmp.Item("SGSTAmt")
                bGrid(cntrow, 11) = rsTmp.Item("IGSTPer")
                bGrid(cntrow, 12) = rsTmp.Item("IGSTAmt")
                ' The array holds at most 300,001 rows. One more raises an index error, which the
                ' Catch logs and shows.
                cntrow = cntrow + 1
            End While
            rsTmp.Close()

            ' With no rows the sheet gets no title or headings, yet Excel is still made visible
            ' below.
            If cntrow > 0 Then
                With xlSheet
                    .range("A1:" & lLastCol & "1").merge
                    .range("A2:" & lLastCol & "2").merge
                    ' -4108 is Excel's xlCenter constant, which centres the merged title across A
                    ' to M.
                    .range("A1:" & lLastCol & "1").HorizontalAlignment = -4108
                    .range("A1:" & lLastCol & "1").Font.ColorIndex = 9
                    .range("A1:" & lLastCol & "1").Font.Size = 12
                    .range("A1:" & lLastCol & "1").Value = mSaleType & " INVOICES"
                    .range("A1:" & lLastCol & "1").Font.Bold = True
                    .range("A1:" & lLastCol & "1").Font.Underline = True
                    .range("A2:" & lLastCol & "2").Value = "From : " & Me.dtpFrom.Value & "  To :" & Me.dtpTo.Value
                    .range("A2:" & lLastCol & "2").Font.Bold = True
                    .range("A2:" & lLastCol & "2").Font.Underline = True
                    ' Excel spreads a one-dimensional array across a single row, so the 13
                    ' headings land in A4:M4.
                    .range("A4:" & lLastCol & "4").Value = mHead
                    ' Resize takes cntrow + 1 rows from bGrid. For example, with cntrow = 3, rows
                    ' 5 to 8 are written, and row 8 comes from the unfilled bGrid row 3, so it
                    ' stays blank.
                    .range("A5").Resize(cntrow + 1, 13).Value = bGrid
                    ' Data starts at row 5, so the last filled row is cntrow + 4. For example, 10
                    ' rows end at row 14.
                    .range("A1:" & lLastCol & cntrow + 4).Font.Name = "Rockwell"
                    .range("A4:" & lLastCol & "4").Interior.Colorindex = 34
                    .range("A4:" & lLastCol & "4").Font.Color = 1
                    .range("A4:" & lLastCol & "4").Font.Bold = True
                    .range("A4:" & lLastCol & "4").Font.Size = 11
                    .Range("A:" & lLastCol).entirecolumn.autofit

                End With
            End If

            With xlapp
                ' The visible workbook is handed to the user. Only the local references are
                ' cleared afterwards.
                .visible = True
            End With

            xlWkBk = Nothing
            xlapp = Nothing
        Catch ex As Exception
            ' Errors are written to the log file and shown.
            CreateTextFile("GSTR1F3.txt", ex.Message, "ErrLog")
            ' rsTmp is still Nothing if the error came before GetRecords, so the check avoids
            ' calling Close on it.
            If rsTmp IsNot Nothing AndAlso Not rsTmp.IsClosed Then rsTmp.Close()
            QuitExcel(xlapp)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' One empty handler is bound to the CheckedChanged events of three controls, so toggling any
    ''' of them runs no code here.
    ''' </summary>
    Private Sub ChkShowAllSale_CheckedChanged(sender As Object, e As EventArgs) Handles ChkShowAllSale.CheckedChanged, cmdShowAllExp.CheckedChanged, cmdShowAllCDN.CheckedChanged

    End Sub

    Private Sub btnAddInvoice_Click(sender As Object, e As EventArgs) Handles btnAddInvoice.Click
        If Me.txtAddInvoice.Text <> "" Then
            Me.mAddInvoice = True
            ' Quotes inside the text are doubled, so X'1 becomes 'X''1'. For example, with mGSTvno
            ' empty, "A1" gives "'A1'," and the Left call trims it to "'A1'". Adding "B2" then
            ' gives "'A1','B2',", which is trimmed to "'A1','B2'".
            mGSTvno = mGSTvno & IIf(mGSTvno = "", "'", ",'") & Replace(Me.txtAddInvoice.Text, "'", "''") & "',"
            mGSTvno = Microsoft.VisualBasic.Left(mGSTvno, Len(mGSTvno) - 1)
            ' mAddInvoice is set before this call and cleared after it, so it reads True only
            ' while btnOk_Click runs from this path.
            btnOk_Click(Nothing, Nothing)
            Me.txtAddInvoice.Text = ""
            Me.mAddInvoice = False
        End If

    End Sub

    ''' <summary>
    ''' mFindNext is set to True before SearchGrid runs, and this handler never clears it.
    ''' </summary>
    Private Sub btnFindNext_Click(sender As Object, e As EventArgs) Handles btnFindNext.Click
        Me.mFindNext = True
        Me.SearchGrid()
    End Sub
#End Region
End Class
