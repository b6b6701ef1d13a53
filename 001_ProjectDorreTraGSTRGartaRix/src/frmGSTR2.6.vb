' Lists one period's purchase vouchers for a GSTR-2 return, lets the user correct them and builds
' the rows to export or upload. Each Fill method rebuilds the scratch table zzTmpUploadGSTR2 from
' the voucher tables for one kind of voucher. ShowPurList then reads that table into GridInvoice
' with totals, and FillDetails shows the tax lines of the selected row in GridInvoiceDet. The F3
' panels change an invoice number or link a note to its invoice, writing both the base tables and
' the scratch table so the list can be re-read without rebuilding it. The Excel exports and the
' upload-row builder read zzTmpUploadGSTR2, so a Fill must run before them. The handlers share the
' open db connection, gGSTNo, gBranch, iFocus and the named-invoice switch mAddInvoice with its
' list mGSTvno.
Partial Public Class frmGSTR2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Exit works in steps, driven by iFocus. At 0 it closes whichever panel is open, or otherwise
    ''' clears progress, closes the connection, moves to dtpFrom and sets iFocus to 1. Once iFocus
    ''' is not 0, the next press closes the form.
    ''' </summary>
    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        If iFocus = 0 Then
            If gbGetSaleInvoice.Visible = True Then
                gbGetSaleInvoice.Visible = False
                rdB2BUR.Checked = True
                ' Setting rdB2BUR when the invoice panel is hidden puts the purchase-kind radio
                ' back to a known state before focus returns to the list.
                GridInvoice.Focus()
            ElseIf gbFind.Visible = True Then
                gbFind.Visible = False
                GridInvoice.Focus()
            Else
                ProgressBar1.Value = 0
                ShowHideMessage(False, "Generating Data Please wait...")
                ' The connection is closed here and reopened by the next load or query code, so
                ' exiting to the date fields does not hold it open.
                If db.State = ConnectionState.Open Then db.Close()
                dtpFrom.Focus() : iFocus = 1
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub btnExitgbSaleInvoice_Click(sender As Object, e As EventArgs) Handles btnExitgbSaleInvoice.Click
        gbGetSaleInvoice.Visible = False
        GridInvoice.Focus()
    End Sub

    Private Sub frmGSTR2_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the HSN-length choice that PickDefaults restores in frmGSTR2_Load, so the two
        ' calls must stay paired on cmbHSN.
        UpdateDefaults(Me, cmbHSN, cmbHSN.SelectedIndex)
        If db.State = ConnectionState.Open Then db.Close()
    End Sub

    Private Sub frmGSTR2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A failed Connect is only logged; loading goes on, and the GSTIN read below then fails
        ' into its own log entry.
        If db.State = ConnectionState.Closed Then
            If Connect() = False Then
                CreateTextFile("Errlog_Connection.txt", "No Database Connectivity !!! Try later !", "ErrLog")
            End If
        End If

        Try
            Dim mdr As SqlClient.SqlDataReader
            ' Takes the company GSTIN from the first row of control. It fills processgstin in
            ' every scratch-table row and @p0 of the upload rows.
            mdr = gda.GetRecords("select gstno from control")
            If mdr.HasRows Then
                mdr.Read() : gGSTNo = mdr("gstno").ToString
            End If
            mdr.Close()
        Catch ex As Exception
            CreateTextFile("GSTR2Errlog_Connection.txt", "No Database Connectivity !!! Try later !", "ErrLog")
        End Try

        ' "8" is the fallback length of the HSN code. PickDefaults may then replace it with the
        ' value saved when the form last closed.
        cmbHSN.SelectedItem = "8"
        PickDefaults(Me, cmbHSN, cmbHSN.SelectedIndex)

        PickMonth()
        PickDate()

        ' These endpoint fields are set on each load and read by the upload code elsewhere in the
        ' class.
        mUrl_PurInvoice = "https://api.karvygst.com/Save/GSTR2PurchaseInvoice"
        mUrl_GetPurInvoice = "https://api.karvygst.com/GetData/PurchaseInvoice?transid="
        mUrl_PurDelete = "http://api2.karvygst.com/Delete/GSTR2DeletePurchaseInvoice"
        mUrl_PurInvoiceAmended = "http://api2.karvygst.com/Save/GSTR2PurchaseInvoiceAmended"
        mUrl_PurCdn = "https://api.karvygst.com/Save/GSTR2PurchaseCDN"
        mUrl_GetPurCdn = "https://api.karvygst.com/GetData/PurchaseCDN?transid="
        mUrl_PurCdnDelete = "http://api2.karvygst.com/Delete/GSTR1DeleteSalesCDN"
        mUrl_PurCdnAmended = "http://api2.karvygst.com/Delete/GSTR2DeletePurchaseCDN"

        GridInvoice.Focus()
    End Sub

    ''' <summary>
    ''' Builds zzTmpUploadGSTR2 for the chosen kind and lists it. Vno1 tells the kinds apart:
    ''' 1 B2BR, 2 B2BUR, 3 CDN, 4 IMPG.
    ''' </summary>
    Private Sub FillPUR_INVOICE(ByVal lFlag As String, Optional ByVal lSaleType As String = "", Optional ByVal lShowAll As Boolean = False)
        Try
            ' lFlag picks the Fill method and the list number that goes with it. For "INVOICE" the
            ' list is 1 when rdB2BR is checked and 2 otherwise, matching the vno1 that FillB2BR
            ' writes.
            If lFlag = "INVOICE" Then
                FillB2BR()
                ShowPurList(IIf(rdB2BR.Checked, 1, 2))
            ElseIf lFlag = "CDN" Then
                FillDNCN()
                ShowPurList(3)
            ElseIf lFlag = "IMPG" Then
                FillIMPG()
                ShowPurList(4)
            End If
        Catch ex As Exception
            ' The flag is part of the log file name, so a failure in the CDN path goes to
            ' GSTR2FillCDN_Errlog.txt.
            CreateTextFile("GSTR2Fill" & lFlag & "_Errlog.txt", ex.Message, "ErrLog")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the rows of one kind from zzTmpUploadGSTR2 into GridInvoice, fills the total labels,
    ''' and then shows the detail lines of the first row through FillDetails.
    ''' </summary>
    Private Sub ShowPurList(ByVal lVno1 As Integer)
        Dim lDT As DataTable
        Dim lDTSUM As DataTable
        ' The GROUP BY folds the several HSN lines of a voucher into one row per voucher. Status
        ' reads 'Failed' where an earlier upload marked IdResult 'F'.
        lDT = RunSql("select altercode,PartyName as customerName,statecode,GSTNo as customerGSTIN,GSTVNOParty as invoiceNo," &
                     "convert(varchar(10),vdt,103) as invoiceDate,Amt as invoiceValue,Vno,Vtyp as Vtype," &
                     "case when IdResult = 'F' then 'Failed' else '' end as Status from zzTmpUploadGSTR2 where vno1=@p0 " &
                     "group by altercode,PartyName,statecode,GSTNo,GSTvno,vdt,Amt,IdResult,Vno,Vtyp,GSTVNOParty,PBILLNO " &
                     "order by PartyName,vdt,Vtyp,vno", lVno1)
        ' Tax sums come from a separate query over all lines of the kind, because the grouped list
        ' above no longer holds line amounts.
        lDTSUM = RunSql("select sum(GSTOn) as taxable,sum(CGSTAmt) as Cgstamt,Sum(SGSTAmt) as Sgstamt,Sum(IGSTAmt) as Igstamt " &
                        "from zzTmpUploadGSTR2 where vno1=@p0", lVno1)
        lblTotalRec.Text = lDT.Rows.Count
        If lDT.Rows.Count > 0 Then
            ' Math.Abs makes the tax totals show as positive even when notes carry negative
            ' amounts.
            lblTotInvAmt.Text = Format(Convert.ToDouble(lDT.Compute("SUM(invoiceValue)", "")), "0.00")
            lblTotTaxable.Text = Format(Math.Abs(Convert.ToDouble(lDTSUM.Compute("SUM(Cgstamt)", ""))), "0.00")
            lblTotTaxAmt.Text = Format(Math.Abs(Convert.ToDouble(lDTSUM.Compute("SUM(Sgstamt)", ""))), "0.00")
            lblTotIgstTax.Text = Format(Math.Abs(Convert.ToDouble(lDTSUM.Compute("SUM(Igstamt)", ""))), "0.00")
        Else
            lblTotInvAmt.Text = "0.00"
            lblTotTaxable.Text = "0.00"
            lblTotTaxAmt.Text = "0.00"
            lblTotIgstTax.Text = "0.00"
        End If
        ' Pads the list with blank rows to 16 rows in all. With 10 rows, for example, the loop
        ' runs from 10 to 15 and adds 6. The blank rows have DBNull in Vno, which FillDetails
        ' checks for.
        If lDT.Rows.Count < 15 Then
            For MRowIndex As Integer = lDT.Rows.Count To 15
                lDT.Rows.Add(lDT.NewRow)
            Next
        End If

        GridInvoice.DataSource = lDT
        ' Selecting cell (0,0) before FillDetails makes CurrentRow the first row, which
        ' FillDetails reads.
        GridInvoice.CurrentCell = GridInvoice.Item(0, 0)
        ' Columns are looked up by the aliases in the query above, so an alias changed there must
        ' be changed in InitGridInvoice too.
        InitGridInvoice()
        FillDetails()
        GridInvoice.Focus()
    End Sub

    ''' <summary>
    ''' The condition that limits a list to pending vouchers, or with named invoices to those.
    ''' </summary>
    Private Function PendingCondition(ByVal lShowAll As Boolean, Optional ByVal lPending As String = "(sp1.IdResult = '' or sp1.IdResult = 'F')") As String
        ' A named-invoice request wins over the show-all box. mGSTvno is put straight into three
        ' IN lists, so it must already be a comma list of quoted values.
        If mAddInvoice = True Then
            Return " and (s.GSTvnoParty in (" & mGSTvno & ") or a.altercode in (" & mGSTvno & ") or a.GSTNo in (" & mGSTvno & "))"
        ElseIf lShowAll = False Then
            Return " and " & lPending
        End If
        ' Show-all with no named invoices adds no condition, so every voucher in the date range is
        ' listed.
        Return ""
    End Function

    Private Sub FillB2BR()
        Dim lSqlstr As String = ""
        Dim lSql2 As String = ""
        ' In the status view the B2BR / B2BUR choice is made with rdStatusB2BR / rdStatusB2BUR.
        Dim lB2BR As Boolean = rdB2BR.Checked Or (rdPurchaseStatus.Checked And rdStatusB2BR.Checked)
        Dim lB2BUR As Boolean = rdB2BUR.Checked Or (rdPurchaseStatus.Checked And rdStatusB2BUR.Checked)
        ' Val of the combo text gives the number of HSN digits kept. With 4, left('84713010',4)
        ' gives '8471'.
        Dim lHsnLen As Integer = CInt(Val(cmbHSN.Text))

        ' The scratch table is dropped first because SELECT INTO below creates it anew and fails
        ' if it already exists.
        DropIfThere("drop table zzTmpUploadGSTR2")
        Try
            lSql2 = PendingCondition(ChkShowAllSale.Checked)
            ' The values passed fill @p0 to @p4 in order: GSTIN, branch, HSN length, from date and
            ' to date. Rows come from PB purchases other than PX and from BR vouchers whose
            ' summary has Lorc 'C'. Every row starts with Vno1 0 until the updates below set it.
            lSqlstr = "select s.vdt,s.vtyp,s.vno as Vno,a.altercode as altercode,case when a.code=-1 then s.Narr1 else a.name end as PartyName,a.statecode,a.GSTNo," &
                "s.GSTvno as GstVno,s.amt,s.amt01,s.taxamt,sp1.IdResult,@p0 as processgstin,@p1 as branchcode,left(sg.hsncode,@p2) as HsnCode," &
                "sg.cgstper,sg.sgstper,sg.igstper,sg.gston,sg.cgstamt,sg.sgstamt,sg.igstamt,sg.gstcessper,sg.gstcessamt,sg.TotQty,0 as Vno1," &
                "s.mRefVdt,s.mRefvtype,s.mRefvno," &
                "case when s.GstVnoParty is null or s.GstVnoParty = '' then isnull(s.pbillno,'') else s.GstVnoParty end as GSTVnoParty," &
                "s.GSTVnoPartyDT,sp1.TransId,sp1.UploadMsg,s.Localcent,s.Pbillno,a.email,s.pbilldt " &
                "into zzTmpUploadGSTR2 " &
                "from salepurchase1 s left join sp1gst sg on sg.Vdt=s.Vdt and sg.Vtype=s.vtyp and sg.vno=s.vno " &
                "inner join acm a on s.acno=a.code and s.slcd=a.slcd inner join Sp1GstSumm sp1 on s.vdt=sp1.vdt and s.vtyp=sp1.vtype and s.vno=sp1.vno " &
                "where s.vdt >= @p3 and s.vdt <= @p4 and s.vno > 0 " &
                "and ((s.trntype = 'PB' and s.vtyp <> 'PX') or (s.trntype = 'BR' and sp1.Lorc = 'C')) " & lSql2
            ' The GSTIN test splits registered suppliers (B2BR) from unregistered ones (B2BUR). If
            ' neither applies, both kinds stay in the table and Vno1 stays 0.
            If lB2BR = True Then
                lSqlstr = lSqlstr & " and a.GSTno <> ''"
            ElseIf lB2BUR = True Then
                lSqlstr = lSqlstr & " and (a.GSTno = '' or a.GSTno is null)"
            End If
            RunSql(lSqlstr, gGSTNo, gBranch, lHsnLen, dtpFrom.Value.Date, dtpTo.Value.Date)

            If lB2BR = True Then
                ' Purchase vouchers entered as journals (VP) carry the supplier on trndet, not on acm.
                If mAddInvoice = True Then
                    lSql2 = " and (s.pbillno in (" & mGSTvno & ") or s.GSTNo in (" & mGSTvno & "))"
                End If
                ' Journal purchases (vtype VP) come from trndet with the supplier name and GSTIN
                ' held on that row. The tax column is the sum of CGST, SGST and IGST, and cess is
                ' written as 0.
                RunSql("insert into zzTmpUploadGSTR2(vdt,vtyp,vno,Altercode,PartyName,statecode,GSTNo,GstVno,amt,IdResult,processgstin,branchcode,hsncode," &
                       "cgstper,sgstper,igstper,gston,cgstamt,sgstamt,igstamt,taxamt,gstcessper,gstcessamt,TotQty,VNO1,TransId,UploadMsg,gstvnoparty,pbilldt) " &
                       "select s.vdt,s.vtype,s.vno,'',s.suppname,s.statecode,s.GSTNo,sp1.GSTvno,s.dramt,sp1.IdResult,@p0,@p1,left(sg.hsncode,@p2)," &
                       "sg.cgstper,sg.sgstper,sg.igstper,sg.gston,sg.cgstamt,sg.sgstamt,sg.igstamt,sg.cgstamt+sg.sgstamt+sg.igstamt,0,0,sg.TotQty,1,sp1.TransId,sp1.UploadMsg,s.pbillno,s.pbilldt " &
                       "from SP1GstSumm sp1 inner join trndet s on s.Vdt = sp1.Vdt and s.vtype = sp1.Vtype and s.Vno = sp1.vno " &
                       "inner join Sp1gst sg on s.Vdt = sg.Vdt and s.vtype = sg.Vtype and s.Vno = sg.vno " &
                       "where s.GSTno <> '' and s.vtype = 'VP' and s.vdt between @p3 and @p4" & lSql2,
                       gGSTNo, gBranch, lHsnLen, dtpFrom.Value.Date, dtpTo.Value.Date)
                ' Marks every row, those from salepurchase1 and the VP rows alike, as list 1 so
                ' that ShowPurList(1) shows them all.
                gda.InsertUpdateDeleteRecord("update zzTmpUploadGSTR2 set vno1=1", 0)
            ElseIf lB2BUR = True Then
                gda.InsertUpdateDeleteRecord("update zzTmpUploadGSTR2 set vno1=2", 0)
            End If
        Catch ex As Exception
            CreateTextFile("FillB2BR_Errlog.txt", ex.Message, "ErrLog")
        End Try
    End Sub

    Private Sub FillDNCN()
        DropIfThere("drop table zzTmpUploadGSTR2")
        Try
            ' Keeps purchase-side credit and debit notes (CN/DN with slcd1 'PU') and purchase
            ' returns marked rncn '*', leaving out status 'C'. The self-join on mRef* brings the
            ' linked invoice's party number and date as RefGstVno/RefGstvdt. Pbilldt falls back to
            ' the voucher date when it is empty.
            RunSql("select s.vdt,s.vtyp,s.vno as Vno,a.altercode as altercode,case when a.code=-1 then s.Narr1 else a.name end as PartyName," &
                   "a.statecode,a.GSTNo,s.GSTvno as GstVno,s.amt,s.amt01,s.taxamt,sp1.IdResult,@p0 as processgstin,@p1 as branchcode," &
                   "left(sg.hsncode,@p2) as HsnCode,sg.cgstper,sg.sgstper,sg.igstper,sg.gston,sg.cgstamt,sg.sgstamt,sg.igstamt,sg.gstcessper,sg.gstcessamt,sg.TotQty," &
                   "3 as Vno1,s.mRefVdt,s.mRefvtype,s.mRefvno," &
                   "case when s.GstVnoParty is null or s.GstVnoParty = '' then s.pbillno else s.GstVnoParty end as GSTVnoParty," &
                   "s.GSTVnoPartyDT,sp1.TransId,sp1.UploadMsg,s.Localcent,s.Pbillno,ae.appdt,s11.gstvnoparty as RefGstVno,s11.vdt as RefGstvdt," &
                   "isnull(s.Pbilldt,s.vdt) as Pbilldt " &
                   "into zzTmpUploadGSTR2 " &
                   "from Salepurchase1 s inner join Sp1Gst sg on s.vdt=sg.vdt and s.vtyp=sg.vtype and s.vno=sg.vno " &
                   "left join Salepurchase1 s11 on s.mrefvdt=s11.vdt and s.mrefvtype=s11.vtyp and s.mrefvno=s11.vno " &
                   "inner join Sp1GstSumm sp1 on s.vdt=sp1.vdt and s.vtyp=sp1.vtype and s.vno=sp1.vno " &
                   "inner join acm a on s.acno=a.code and s.slcd=a.slcd left join acmextra ae on a.code=ae.code and a.slcd=ae.slcd " &
                   "where s.vdt >= @p3 and s.vdt <= @p4 and (s.status is null or s.status <> 'C') " &
                   "and ((s.vtyp in ('CN','DN') and s.slcd1='PU') or (s.vtyp in ('PR') and s.rncn='*')) and s.vno > 0" & PendingCondition(chkShowAllCDN.Checked),
                   gGSTNo, gBranch, CInt(Val(cmbHSN.Text)), dtpFrom.Value.Date, dtpTo.Value.Date)
        Catch ex As Exception
            CreateTextFile("FillDNCN_Errlog.txt", ex.Message, "ErrLog")
        End Try
    End Sub

    Private Sub FillIMPG()
        DropIfThere("drop table zzTmpUploadGSTR2")
        Try
            ' Keeps PB vouchers with Lorc 'I' and Rcm 'N' that already have a GST voucher number.
            ' The invoice number falls back from GSTVnoParty to pbillno and then to GSTvno. Only
            ' IdResult '' counts as pending here, so failed imports are not listed again unless
            ' show-all is checked.
            RunSql("select s.vdt,s.vtyp,s.vno as Vno,isnull(a.altercode,'') as altercode,case when s.acno = -1 then s.Narr1 else a.Name end as PartyName," &
                   "a.statecode,a.GSTNo,isnull(s.GSTvno,'') as GstVno,s.amt,s.amt01,s.taxamt,sp1.IdResult,@p0 as processgstin,@p1 as branchcode," &
                   "left(sg.hsncode,@p2) as HsnCode,sg.cgstper,sg.sgstper,sg.igstper,sg.gston,sg.cgstamt,sg.sgstamt,sg.igstamt,sg.gstcessper,sg.gstcessamt,sg.TotQty," &
                   "4 as Vno1,s.mRefVdt,s.mRefvtype,s.mRefvno," &
                   "case when s.GSTVnoParty='' or s.GSTVnoParty is null then case when s.pbillno ='' or s.pbillno is null then s.gstvno else s.pbillno end else s.GSTVnoParty end as GSTVnoParty," &
                   "s.GSTVnoPartyDT,sp1.TransId,sp1.UploadMsg,s.Localcent,s.Pbillno,ae.appdt " &
                   "into zzTmpUploadGSTR2 " &
                   "from Salepurchase1 s inner join Sp1Gst sg on s.vdt=sg.vdt and s.vtyp=sg.vtype and s.vno=sg.vno " &
                   "inner join Sp1GstSumm sp1 on s.vdt=sp1.vdt and s.vtyp=sp1.vtype and s.vno=sp1.vno " &
                   "inner join Acm a on s.acno = a.code and s.slcd = a.slcd left join acmextra ae on a.code=ae.code and a.slcd=ae.slcd " &
                   "where s.vdt >= @p3 and s.vdt <= @p4 and (s.status is null or s.status <> 'C') and s.vtyp ='PB' and sp1.Rcm = 'N' and sp1.Lorc = 'I' and s.GSTvno <> ''" &
                   " and s.vno > 0" & PendingCondition(chkShowAllExp.Checked, "sp1.IdResult = ''"),
                   gGSTNo, gBranch, CInt(Val(cmbHSN.Text)), dtpFrom.Value.Date, dtpTo.Value.Date)
        Catch ex As Exception
            CreateTextFile("FillIMPG_Errlog.txt", ex.Message, "ErrLog")
        End Try
    End Sub

    Private Sub FillDetails()
        Dim lDtDetails As DataTable
        Dim mLocalVno As Integer
        Dim mLocalVnoType As String = ""
        Dim mVnoDt As Date = #1/1/2000#
        Try
            ' A padding row has DBNull in Vno, so the defaults declared above (Vno 0, empty type,
            ' 1 Jan 2000) go into the query instead of values from the grid.
            If IsDBNull(GridInvoice("Vno", GridInvoice.CurrentRow.Index).Value) = False Then
                mLocalVno = GridInvoice("Vno", GridInvoice.CurrentRow.Index).Value
                mLocalVnoType = GridInvoice("Vtype", GridInvoice.CurrentRow.Index).Value
                mVnoDt = CDate(GridInvoice("invoiceDate", GridInvoice.CurrentRow.Index).Value)
            End If
            ' Voucher date, type and number together pick the lines of one voucher, one row for
            ' each HSN line kept in the scratch table.
            lDtDetails = RunSql("select G.HSNCode as hsnsac,G.GSTOn as taxablevalue,G.IGSTPer as igstRate,G.IGSTAmt as igstAmount,G.CGSTPer as cgstRate," &
                    "G.CGSTAmt as cgstAmount,G.SGSTPer as sgstRate,G.SGSTAmt as sgstAmount,G.TotQty as quantity,G.GSTCessPer as cessRate,G.GSTCessAmt as cessAmount" &
                    " from zzTmpUploadGSTR2 G where G.vno=@p0 and G.vtyp=@p1 and G.vdt=@p2", mLocalVno, mLocalVnoType, mVnoDt)
            ' Pads to six rows: with 2 lines, the loop runs from 2 to 5 and adds 4.
            ' GetSaleInvTotal stops at the first of these blank rows.
            If lDtDetails.Rows.Count < 5 Then
                For Cnt As Integer = lDtDetails.Rows.Count To 5
                    lDtDetails.Rows.Add(lDtDetails.NewRow)
                Next
            End If
            GridInvoiceDet.DataSource = lDtDetails
            GridInvoiceDet.CurrentCell = GridInvoiceDet.Item(0, 0)
            ' Totals are worked out before InitGridInvoiceDet sets the widths, so the total labels
            ' take the column widths the grid has at that moment.
            Call GetSaleInvTotal()
            InitGridInvoiceDet(GridInvoiceDet)
        Catch ex As Exception
            CreateTextFile("GSTR2Filldetails_Errlog.txt", ex.Message, "ErrLog")
        Finally
            lDtDetails = Nothing
        End Try
    End Sub

    Private Sub InitGridInvoice()
        With GridInvoice
            .ColumnHeadersDefaultCellStyle.Font = New Font("Palatino Linotype", 11, FontStyle.Bold)
            .DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 9)

            ' Widths are fixed pixel values. GetSaleInvTotal copies several of them onto the total
            ' labels, so changing one moves its total as well.
            .Columns("altercode").Width = 80
            .Columns("customerName").Width = 340
            .Columns("statecode").Width = 90
            .Columns("customerGSTIN").Width = 120
            .Columns("invoiceNo").Width = 113
            .Columns("invoiceDate").Width = 85
            .Columns("invoiceValue").Width = 90
            .Columns("Status").Width = 60
            .Columns("Vno").Visible = False
            .Columns("Vtype").Visible = False
            .Columns("invoiceValue").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            .Columns("altercode").HeaderText = "Altercode"
            .Columns("customerName").HeaderText = "Customer Name"
            .Columns("statecode").HeaderText = "State Code"
            .Columns("customerGSTIN").HeaderText = "GSTIN"
            .Columns("invoiceNo").HeaderText = "Invoice"
            .Columns("invoiceDate").HeaderText = "Date"
            .Columns("invoiceValue").HeaderText = "Amount"

            .Columns("altercode").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("customerName").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("statecode").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("customerGSTIN").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("invoiceNo").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("invoiceDate").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("invoiceValue").SortMode = DataGridViewColumnSortMode.NotSortable
        End With
    End Sub

    Private Sub InitGridInvoiceDet(ByVal lgrid As DataGridView)
        With lgrid
            .ColumnHeadersDefaultCellStyle.Font = New Font("Palatino Linotype", 11, FontStyle.Bold)
            .DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 9)

            .Columns("hsnsac").Width = 188
            .Columns("taxablevalue").Width = 90
            .Columns("igstRate").Width = 60
            .Columns("igstAmount").Width = 100
            .Columns("cgstRate").Width = 60
            .Columns("cgstAmount").Width = 100
            .Columns("sgstRate").Width = 60
            .Columns("sgstAmount").Width = 100
            .Columns("quantity").Width = 60
            .Columns("cessRate").Width = 60
            .Columns("cessAmount").Width = 100

            ' The numeric columns are right-aligned and not sortable, so clicking a header cannot
            ' reorder them away from the blank padding rows.
            For Each lCol As String In {"taxablevalue", "igstRate", "igstAmount", "cgstRate", "cgstAmount", "sgstRate", "sgstAmount", "quantity", "cessRate", "cessAmount"}
                .Columns(lCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(lCol).SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            .Columns("hsnsac").HeaderText = "HSN Code"
            .Columns("taxablevalue").HeaderText = "Taxable"
            .Columns("igstRate").HeaderText = "IGST%"
            .Columns("igstAmount").HeaderText = "IGST Amt"
            .Columns("cgstRate").HeaderText = "CGST%"
            .Columns("cgstAmount").HeaderText = "CGST Amt"
            .Columns("sgstRate").HeaderText = "SGST%"
            .Columns("sgstAmount").HeaderText = "SGST Amt"
            .Columns("quantity").HeaderText = "Qty."
            .Columns("cessRate").HeaderText = "Cess%"
            .Columns("cessAmount").HeaderText = "Cess Amt"
        End With
    End Sub

    Private Sub GetSaleInvTotal()
        Dim lTaxable As Decimal, lIgstAmt As Decimal, lCgstAmt As Decimal, lSgstAmt As Decimal, lCessAmt As Decimal
        ' A grid with one row or fewer leaves the total labels as they were.
        If GridInvoiceDet.RowCount > 1 Then
            For lrow As Integer = 0 To GridInvoiceDet.RowCount - 1
                ' Summing stops at the first row with no HSN code, which includes the padding rows
                ' added by FillDetails. Any line after such a row is left out of the totals.
                If IsDBNull(GridInvoiceDet.Rows(lrow).Cells("hsnsac").Value) Then
                    Exit For
                End If
                lTaxable += GridInvoiceDet.Rows(lrow).Cells("taxablevalue").Value
                lIgstAmt += GridInvoiceDet.Rows(lrow).Cells("igstAmount").Value
                lCgstAmt += GridInvoiceDet.Rows(lrow).Cells("cgstAmount").Value
                lSgstAmt += GridInvoiceDet.Rows(lrow).Cells("sgstAmount").Value
                lCessAmt += GridInvoiceDet.Rows(lrow).Cells("cessAmount").Value
            Next

            lblTaxableAmt.Text = Format(lTaxable, "0.00")
            lblIgstAmt.Text = Format(lIgstAmt, "0.00")
            lblCgstAmt.Text = Format(lCgstAmt, "0.00")
            lblSgstAmt.Text = Format(lSgstAmt, "0.00")
            lblCessAmt.Text = Format(lCessAmt, "0.00")

            ' Each label takes its column's width, and the Left values below are fixed positions,
            ' so the totals sit under the matching columns.
            lblTaxableAmt.Width = GridInvoiceDet.Columns("taxablevalue").Width
            lblIgstAmt.Width = GridInvoiceDet.Columns("igstAmount").Width
            lblCgstAmt.Width = GridInvoiceDet.Columns("cgstAmount").Width
            lblSgstAmt.Width = GridInvoiceDet.Columns("sgstAmount").Width
            lblCessAmt.Width = GridInvoiceDet.Columns("cessAmount").Width

            lblTaxableAmt.Left = 185
            lblIgstAmt.Left = 345
            lblCgstAmt.Left = 505
            lblSgstAmt.Left = 665
            lblCessAmt.Left = 885
        End If
    End Sub

#Region "F3 panels"
    Private Sub btnUpdateInv_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdateInv.Click
        Dim lInv As String = TxtInvoice.Text.Trim
        ' The key of the voucher to change (number, type and date) comes from the selected list
        ' row.
        Dim VNo As Long = GridInvoice.Item("Vno", GridInvoice.CurrentRow.Index).Value
        Dim vType As String = GridInvoice.Item("Vtype", GridInvoice.CurrentRow.Index).Value
        Dim InvDate As Date = CDate(GridInvoice.Item("invoiceDate", GridInvoice.CurrentRow.Index).Value)

        ' zzTmpUploadGSTR2 and salepurchase1 name the type column vtyp, the other tables vtype.
        Const lWhere As String = " where vdt=@p1 and {0} =@p2 and vno=@p3"
        ' The scratch table is updated along with the base tables, so the list below shows the new
        ' number without running FillB2BR again.
        RunSql("update zzTmpUploadGSTR2 set pbillno=@p0,gstvno=@p0,gstvnoparty=@p0" & String.Format(lWhere, "vtyp"), lInv, InvDate, vType, VNo)
        RunSql("update salepurchase1 set pbillno=@p0,gstvno=@p0,gstvnoparty=@p0" & String.Format(lWhere, "vtyp"), lInv, InvDate, vType, VNo)
        RunSql("update sp1gstsumm set gstvno=@p0,gstvnoparty=@p0" & String.Format(lWhere, "vtype"), lInv, InvDate, vType, VNo)
        ' Each of these tables names the type column vtype and keeps the party bill number in
        ' pbillno, so one statement form fits all four.
        For Each lTable As String In {"salepurchase2", "fifo", "trndet", "billost"}
            RunSql("update " & lTable & " set pbillno=@p0" & String.Format(lWhere, "vtype"), lInv, InvDate, vType, VNo)
        Next

        TxtInvoice.Text = ""
        ' Re-reads list 1 from the scratch table whatever the current kind, then calls
        ' Button2_Click.
        ShowPurList(1)
        Call Button2_Click(Nothing, Nothing)
    End Sub

    Private Sub TxtInvoice_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TxtInvoice.KeyDown
        If (e.KeyCode = Keys.Enter) Then btnUpdateInv.Focus()
    End Sub

    Private Sub TxtInvoice_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TxtInvoice.KeyPress
        ' Upper case letters, digits, '/', '-' and Backspace only.
        e.KeyChar = UCase(e.KeyChar)
        ' The key is converted to upper case before the test, so a lower-case letter is kept as
        ' its capital.
        If System.Text.RegularExpressions.Regex.IsMatch(CStr(e.KeyChar), "[A-Z/0123456789-]") Or e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Back) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub BtnExitRef_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnExitRef.Click
        TxtInvoiceRef.Text = ""
        ' Restores btnExit as the form's CancelButton, so Esc once more follows the exit steps in
        ' btnExit_Click.
        Me.CancelButton = btnExit
        gBMonthInput.Enabled = True
        GBInvoiceDetails.Enabled = True
        FraUpdateRef.Visible = False
        GridInvoice.Focus()
    End Sub

    ''' <summary>
    ''' Links the purchase note on the current row to the supplier invoice typed in TxtInvoiceRef,
    ''' dated on or before DTFromRef and worth more than the note.
    ''' </summary>
    Private Sub btnUpdateRef_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdateRef.Click
        Dim dt As DataTable
        If TxtInvoiceRef.Text = "" Then
            MsgBox("Please Enter Valid Invoice No.", MsgBoxStyle.Information)
            TxtInvoiceRef.Focus()
            Exit Sub
        End If
        ' The note being linked is the selected row of the CDN list.
        Dim lVno As Long = GridInvoice("Vno", GridInvoice.CurrentRow.Index).Value
        Dim lVtype As String = GridInvoice("Vtype", GridInvoice.CurrentRow.Index).Value
        Dim lVdt As Date = CDate(GridInvoice("invoiceDate", GridInvoice.CurrentRow.Index).Value)
        ' TOP 1 with ORDER BY vdt DESC takes the latest match. For example, with invoices of the
        ' same number dated the 5th and the 20th and DTFromRef on the 25th, the 20th is chosen.
        dt = RunSql("select top 1 vdt,vtyp,vno,gstvnoparty from Salepurchase1 where gstvnoparty=@p0 and vdt<=@p1 and amt > @p2 order by vdt desc",
                    TxtInvoiceRef.Text.Trim, DTFromRef.Value.Date, GridInvoice("invoiceValue", GridInvoice.CurrentRow.Index).Value)
        If dt.Rows.Count = 0 Then
            MsgBox("Invoice Not Found", MsgBoxStyle.Information)
            TxtInvoiceRef.Focus()
            Exit Sub
        End If
        ' The mRef* columns are what FillDNCN joins on to fill RefGstVno, so the link stays when
        ' the table is rebuilt.
        RunSql("update salepurchase1 set mrefvdt=@p0,mrefvtype=@p1,mrefvno=@p2 where vdt=@p3 and vtyp=@p4 and vno=@p5",
               dt.Rows(0)("vdt"), dt.Rows(0)("vtyp"), dt.Rows(0)("vno"), lVdt, lVtype, lVno)
        ' The scratch row gets the link at once, so the CDN export and the CDN upload rows, which
        ' need RefGstVno to be set, see it without a new fill.
        RunSql("update zzTmpUploadGSTR2 set RefGstVno=@p0,RefGstVdt=@p1 where vdt=@p2 and vtyp=@p3 and vno=@p4",
               dt.Rows(0)("gstvnoparty"), dt.Rows(0)("vdt"), lVdt, lVtype, lVno)
        ShowPurList(3)
        BtnExitRef_Click(Nothing, Nothing)
    End Sub
#End Region

#Region "F-1 Excel"
    Private Sub ExcelB2BROrB2BUR()
        ' The selected columns are in the same order as the headers, because ExcelPending pairs
        ' them by position. Reverse charge is fixed at 'N', UQC at 'PAC', and Localcent 'C'
        ' becomes INTER.
        ExcelPending("select GSTNo,PartyName,GSTVnoParty,GstVno,convert(varchar(10),vdt,103),Amt,left(statecode,2),'N'," &
                     "case when Localcent = 'C' then 'INTER' else 'INTRA' end,HsnCode,TotQty,'PAC',GSTOn,IGSTPer,IGSTAmt,CGSTPer,CGSTAmt," &
                     "SGSTPer,SGSTAmt,GSTCessAmt,processgstin,branchcode from zzTmpUploadGSTR2 order by PartyName,vdt,vtyp,vno",
                     {"GSTIN of the supplier", "Name of the supplier", "Supplier invoice no", "Voucher no", "Invoice date", "Invoice value",
                      "Place of supply", "Reverse charge", "Supply type", "HSN/ SAC", "Quantity", "UQC", "Taxable value", "IGST rate",
                      "IGST amount", "CGST rate", "CGST amount", "SGST rate", "SGST amount", "Cess amount", "Company GSTIN", "Branch Code"},
                     "GSTR2B2BExcel.txt")
    End Sub

    Private Sub ExcelCDNR()
        ' The note type and reason come from vtyp: DN is 'Debit'; CN and any other type are
        ' 'Credit'. A line with all three GST rates at zero is marked 'Exempt'.
        ExcelPending("select GSTNo,PartyName,case when vtyp = 'DN' then 'Debit' else 'Credit' end,GSTVnoParty,convert(varchar(10),vdt,103),Amt," &
                     "case when vtyp = 'DN' then 'Correction in Invoice' when vtyp = 'CN' then 'Change in POS' else 'Sales Return' end," &
                     "RefGstVno,convert(varchar(10),RefGstVdt,103),case when cgstper+sgstper+igstper = 0 then 'Exempt' else 'Taxable' end," &
                     "HsnCode,TotQty,'PAC',GSTOn,IGSTPer,IGSTAmt,CGSTPer,CGSTAmt,SGSTPer,SGSTAmt,GSTCessAmt,processgstin,branchcode,left(statecode,2) " &
                     "from zzTmpUploadGSTR2 order by PartyName,vdt,vtyp,vno",
                     {"GSTIN of the supplier", "Name of the supplier", "Type", "Note/Voucher No", "Note/Voucher Date", "Total Value",
                      "Reason For Note", "Invoice No", "Invoice Date", "Indicate whether the supply is taxable/exempt/Non-GST", "HSN / SAC",
                      "Quantity", "UQC", "Taxable value", "IGST Rate", "IGST Amount", "CGST Rate", "CGST Amount", "SGST Rate", "SGST Amount",
                      "Cess Amount", "Company GSTIN", "Branch Code", "POS"},
                     "GSTR2CDNExcel.txt")
    End Sub

    ''' <summary>
    ''' Writes the rows of lSql to a new workbook under the headers, one heading a column. Text goes
    ''' with a leading apostrophe so that numbers such as GSTINs and POS keep their form.
    ''' </summary>
    Private Sub ExcelPending(ByVal lSql As String, ByVal headers() As String, ByVal lErrFile As String)
        Dim xlapp, wb, sheet As Object
        Dim dt As DataTable
        Try
            dt = RunSql(lSql)
            ' An empty result leaves without starting Excel, so no blank workbook appears.
            If dt.Rows.Count = 0 Then Exit Sub
            ' All the cells are put in one two-dimensional array so each block goes to the sheet
            ' in a single Range assignment. Columns past headers.Length in the query are not used.
            Dim dims(dt.Rows.Count - 1, headers.Length - 1) As Object
            For r As Integer = 0 To dt.Rows.Count - 1
                For c As Integer = 0 To headers.Length - 1
                    ' For example, a GSTIN string goes to the array with a leading apostrophe, and
                    ' Excel keeps it as text. Values that are not strings go in as they are.
                    dims(r, c) = IIf(TypeOf dt.Rows(r)(c) Is String, "'" & dt.Rows(r)(c).ToString, dt.Rows(r)(c))
                Next
            Next
            ' Excel is started through late binding, so no interop reference is needed but Excel
            ' must be installed.
            xlapp = CreateObject("Excel.Application")
            wb = xlapp.Workbooks.Add
            sheet = xlapp.Sheets(1)
            With sheet
                .range("A1").Resize(1, headers.Length).Value = headers
                .range("A1").Resize(1, headers.Length).Font.Bold = True
                .range("A2").Resize(dt.Rows.Count, headers.Length).Value = dims
            End With
            ' The workbook is made visible and the references are dropped, leaving Excel open for
            ' the user to save or close.
            xlapp.visible = True
            wb = Nothing : xlapp = Nothing
        Catch ex As Exception
            CreateTextFile(lErrFile, ex.Message, "ErrLog")
            ' On failure, QuitExcel is given whatever instance was started so that it does not
            ' stay running.
            QuitExcel(xlapp)
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region

#Region "Upload rows"
    ''' <summary>
    ''' Builds zzTmpUploadGSTR with the rows to send for the invoices in gstvno, a quoted list of
    ''' GSTVnoParty values. ldtype picks the voucher date (True) or the party bill date as the
    ''' invoice date. lHsn is not used: the HSN digits were cut when the list was built.
    ''' </summary>
    Public Function GSTR2InvoiceData_Karvy(ByVal dtfrom As String, ByVal dtto As String, ByVal gstvno As String, ByVal type As String, ByVal lHsn As String, ByVal ldtype As Boolean) As Boolean
        ' For example, ldtype False puts pbilldt in every date column below, giving
        ' "convert(varchar(10),s1.pbilldt,103)" for IMPG.
        Dim lDateCol As String = IIf(ldtype, "vdt", "pbilldt")
        Dim strSQLinv As String = ""
        ' Amounts go as text with two decimals.
        Dim lNum = Function(lCol As String, lName As String) "convert(varchar(20),convert(decimal(18,2)," & lCol & ")) as " & lName & ","
        ' Builds the shared quantity, tax and fixed ITC columns. The caller names the
        ' taxable-value column, and the last column carries no comma, so callers join to it with
        ' "," or " into".
        Dim lTaxes = Function(lTaxable As String) lNum("TotQty", "quantity") & lNum("GSTOn", lTaxable) &
                               lNum("IGSTPer", "igstrate") & lNum("IGSTAmt", "igstamount") & lNum("CGSTPer", "cgstrate") & lNum("CGSTAmt", "cgstamount") &
                               lNum("SGSTPer", "sgstrate") & lNum("SGSTAmt", "sgstamount") & lNum("GSTCessAmt", "cessamount") &
                               "'' as utgstrate,'' as utgstamount,'ip' as eligibilityforitc," &
                               "'' as itcigstRate,'' as itccgstRate,'' as itcsgstRate,'' as itcutgstRate,'' as itcCessRate,'NO' as cancelled"
        Try
            ' IMPG and EXPORT read SE vouchers from the base tables between @p2 and @p3, not from
            ' the scratch table. The branch code goes in as div.
            If type = "IMPG" Or type = "EXPORT" Then
                strSQLinv = "select case when s1.acno = -1 then s1.Narr1 else a.Name end as cname,a.email as cemail,s1.GSTvno as cdi," &
                      "case when s1.GSTVNOParty = '' or s1.GSTVNOParty is null then isnull(s1.Pbillno,'') else s1.GSTVNOParty end as sbnum," &
                      "convert(varchar(10),s1." & lDateCol & ",103) as sbdt,GS.BillAmt as val,'' as entry_dt," &
                      "'' as sbpcode,'WOPAY' as ex_tp,'N' as comptxp,@p1 as div," &
                      "case when s1.localcent='C' then 'INTER' else 'INTRA' end as sply_ty into zzTmpUploadGSTR " &
                      "from SP1GstSumm GS inner join Salepurchase1 s1 on s1.Vdt = GS.Vdt and s1.vtyp = GS.Vtype and s1.Vno = GS.vno " &
                      "inner join Acm a on s1.acno = a.code and s1.slcd = a.slcd left join acmextra ae on s1.acno=ae.code " &
                      "where GS.vtype in ('SE') and GS.vdt between @p2 and @p3 and s1.GSTvnoparty in (" & gstvno & ")"
            ElseIf type = "CDN" Then
                ' The GSTIN is left blank when the party's acmextra appdt is after the note date.
                ' totaldiffvalue is amt01 plus taxamt.
                strSQLinv = "select @p0 as processgstin,@p1 as branchcode,case when appdt > vdt then '' else GSTNo end as gstin," &
                       "case when vtyp = 'DN' then 'Debit' else 'Credit' end as typeofnote,PartyName as name,'No' as compositedealer," &
                       "GSTVNOParty as reviseddcnoteno,convert(varchar(10)," & lDateCol & ",103) as reviseddcnotedate," &
                       lNum("amt01+taxamt", "totaldiffvalue") &
                       "case when vtyp = 'DN' then 'Correction in Invoice' when vtyp = 'CN' then 'Change in POS' else 'Sales Return' end as reasonfornote," &
                       "case when vtyp = 'DN' then 'Correction in Invoice' when vtyp = 'CN' then 'Change in POS' else 'Sales Return' end as reasonfornotetxt,'' as totaltaxitc," &
                       "RefGstvno as originalinvno,convert(varchar(10),RefGstvdt,103) as originalinvdate," &
                       "left(statecode,2) as pos," & lNum("Amt", "invoiceValue") & "'Taxable' as isexempted," &
                       "HSNCode as hsnsac,'' as description,'PAC' as uqc," & lTaxes("diffvalue") &
                       " into zzTmpUploadGSTR from zzTmpUploadGSTR2 where GSTvnoParty in (" & gstvno & ") and RefGstVno <> ''"
            ElseIf type = "B2BR" Or type = "B2BUR" Then
                ' gstinInvoiceType is 'R' when the supplier has a GSTIN and blank otherwise. One
                ' output row is made for each HSN line of each named invoice.
                strSQLinv = "select @p0 as processgstin,@p1 as branchcode,Gstno as supplierGSTIN," &
                       "case when GSTNo = '' then '' else 'R' end as gstinInvoiceType,PartyName as supplierName," &
                       "GSTVnoParty as invoiceNo,convert(varchar(10)," & lDateCol & ",103) as invoiceDate," &
                       "'' as totaltaxablevalue," & lNum("Amt", "totalinvoicevalue") & "'' as totaltaxitc," &
                       "left(statecode,2) as pos,'NO' as reversecharge,'' as supplyreversecharge,'' as advancedocumentno,'' as advancedocumentdate,'Taxable' as isexmpted," &
                       "HSNCode as hsnsac,'' as description,'' as productcode,'Bdl' as uqc," & lTaxes("taxablevalue") & ",'NO' as compositedealer" &
                       " into zzTmpUploadGSTR from zzTmpUploadGSTR2 where GSTvnoParty in (" & gstvno & ")"
            End If
            ' The values passed fill @p0 to @p3 in order: GSTIN, branch, from date and to date.
            ' The CDN and B2B statements use only the first two.
            RunSql(strSQLinv, gGSTNo, gBranch, CDate(dtfrom), CDate(dtto))
            Return True
        Catch ex As Exception
            ' Any failure is shown to the user and returns False, so the caller can stop before
            ' reading zzTmpUploadGSTR.
            MsgBox(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The re-upload of failed invoices sends the same rows as the first upload.
    ''' </summary>
    Public Function GSTR2InvoiceData_Prisavo(ByVal dtfrom As String, ByVal dtto As String, ByVal gstvno As String, ByVal type As String, ByVal lHsn As String, ByVal ldtype As Boolean) As Boolean
        Return GSTR2InvoiceData_Karvy(dtfrom, dtto, gstvno, type, lHsn, ldtype)
    End Function
#End Region

End Class
