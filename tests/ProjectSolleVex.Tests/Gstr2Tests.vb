' SolleVex GSTR-2: the jobs of frmGSTR2 from MainScreen's GSTR2 menu, on the sample purchases of Dec 2026.
Public Class Gstr2Tests
    Inherits SolleVexTest

    ''' <summary>
    ''' As with GSTR-1, the menu is clicked only when no frmGSTR2 is open, so later calls reuse the
    ''' same form and its state.
    ''' </summary>
    Private Shared Sub OnGstr2(action As Action(Of frmGSTR2))
        OnUi(Sub()
                 If Not Application.OpenForms.OfType(Of frmGSTR2).Any() Then Forms.MainScreen.MenuItemGSTR2.PerformClick()
                 action(Forms.frmGSTR2)
             End Sub)
    End Sub

    <Fact>
    Public Sub ListsPendingPurchasesWithTotalsAndHSNLinesAndShowAll()
        ' Marking this purchase 'P' leaves two pending B2B purchases. Show-all brings it back, and
        ' 4 digits cut the HSN code to 3004.
        Exec("update SP1GstSumm set IDResult = 'P' where GSTVnoParty = 'PLS/1203'")
        OnGstr2(Sub(f)
                    f.rdB2BR.Checked = True
                    Assert.Equal({"GL/2627/889", "MDD/5501"}, Column(f.GridInvoice))
                    ' Here the IGST total comes from lblTotIgstTax. The two purchases total 39200
                    ' invoice amount, 1200 taxable, 1200 tax and 1800 IGST.
                    Assert.Equal("2/39200.00/1200.00/1200.00/1800.00", String.Join("/", f.lblTotalRec.Text, f.lblTotInvAmt.Text, f.lblTotTaxable.Text, f.lblTotTaxAmt.Text, f.lblTotIgstTax.Text))
                    Assert.Equal({"30049099"}, Column(f.GridInvoiceDet, "hsnsac"))
                    f.ChkShowAllSale.Checked = True : f.cmbHSN.SelectedItem = "4" : f.btnOk.PerformClick()
                    Assert.Equal({"GL/2627/889", "MDD/5501", "PLS/1203"}, Column(f.GridInvoice))
                    Assert.Equal({"3004"}, Column(f.GridInvoiceDet, "hsnsac"))
                    f.rdB2BUR.Checked = True
                    ' SAPI-7781 is listed both as unregistered and as an import, while November
                    ' has no registered purchases.
                    Assert.Equal({"45", "SAPI-7781"}, Column(f.GridInvoice))
                    f.rdCdnView.Checked = True
                    Assert.Equal({"PR/2627/0001", "MDD/CN/77"}, Column(f.GridInvoice))
                    f.rdIMPGView.Checked = True
                    Assert.Equal({"SAPI-7781"}, Column(f.GridInvoice))
                    f.cmbMonth.SelectedItem = "Nov" : f.rdB2BR.Checked = True
                    Assert.Empty(Column(f.GridInvoice))
                End Sub)
    End Sub

    <Fact>
    Public Sub AddsNamedInvoicesAndFindsWithF1()
        ' With everything marked 'P', purchases are added back by the supplier's invoice number.
        ' F1 then finds a name, moving to row 1, or reports " Not Found".
        Exec("update SP1GstSumm set IDResult = 'P'")
        OnGstr2(Sub(f)
                    f.rdB2BR.Checked = True
                    Assert.Empty(Column(f.GridInvoice))
                    f.txtAddInvoice.Text = "MDD/5501" : f.btnAddInvoice.PerformClick()
                    Assert.Equal({"MDD/5501"}, Column(f.GridInvoice))
                    f.txtAddInvoice.Text = "PLS/1203" : f.btnAddInvoice.PerformClick()
                    Assert.Equal({"MDD/5501", "PLS/1203"}, Column(f.GridInvoice))
                    Press(f.GridInvoice, Keys.F1)
                    f.txtFind.Text = "PUNE" : f.btnFindOk.PerformClick()
                    Assert.Equal(1, f.GridInvoice.CurrentRow.Index)
                    Press(f.GridInvoice, Keys.F1)
                    f.txtFind.Text = "NOBODY" : f.btnFindOk.PerformClick()
                End Sub)
        Assert.Equal({" Not Found"}, Messages)
    End Sub

    <Fact>
    Public Sub UploadsMarkingPWithTheTransidAndRejectionsFWithTheReason()
        ' Party 202's bad GSTIN makes its purchase fail. rdvdt dates the posted invoices by
        ' voucher date.
        Exec("update Acm set GSTNo = '24BADGSTIN' where code = 202")
        OnGstr2(Sub(f)
                    f.rdvdt.Checked = True
                    ' The three uploads take TransIds N, N+1 and N+2 in turn. A rejected row
                    ' shares its upload's id and is marked F with the reason.
                    For Each rd In {f.rdB2BR, f.rdB2BUR, f.rdCdnView}
                        rd.Checked = True
                        f.btnUpload.PerformClick()
                    Next
                End Sub)
        Dim b2br = TransId("MDD/5501")
        Assert.Equal("P|" & b2br & "|", Mark("PLS/1203"))
        Assert.Equal("F|" & b2br & "|supplierGSTIN is not a valid GSTIN", Mark("GL/2627/889"))
        Assert.Equal("P|" & b2br + 1 & "|", Mark("SAPI-7781"))
        Assert.Equal("P|" & b2br + 2 & "|", Mark("MDD/CN/77"))
        Assert.Equal("F|" & b2br + 2 & "|gstin is not a valid GSTIN", Mark("PR/2627/0001"))
        ' Dated by voucher date (03-Dec), not the supplier's bill date (02-Dec).
        Assert.Contains("""invoiceNo"":""MDD/5501"",""invoiceDate"":""03/12/2026""", Posted())
    End Sub

    <Fact>
    Public Sub StatusViewsShowTheReasonsAndReuploadTheTagged()
        ' The first uploads fail the purchase with id N and the purchase return with N+1. The
        ' GSTIN is then corrected.
        Exec("update Acm set GSTNo = '24BADGSTIN' where code = 202")
        OnGstr2(Sub(f)
                    f.rdB2BR.Checked = True : f.btnUpload.PerformClick()
                    f.rdCdnView.Checked = True : f.btnUpload.PerformClick()
                End Sub)
        Exec("update Acm set GSTNo = '24AABCG8765Q1ZW' where code = 202")
        Dim before = {TransId("GL/2627/889"), TransId("PR/2627/0001")}
        OnGstr2(Sub(f)
                    f.rdPurchaseStatus.Checked = True
                    Assert.Equal({"GL/2627/889"}, Column(f.grid_SaleInvoice))
                    Assert.Equal({"supplierGSTIN is not a valid GSTIN"}, Column(f.grid_SaleInvoice, "Reason"))
                    Assert.Equal("Customer Name", f.grid_SaleInvoice.Columns("customerName").HeaderText)
                    Assert.Equal({"30049099"}, Column(f.grid_InvalidSaleInvSummary, "hsnsac"))
                    ' Tag-all reuploads the failed purchase as N+2, and the tagged first note row
                    ' goes as N+3. Both become 'P' but keep their earlier reason in UploadMsg.
                    f.chkTagAll.Checked = True
                    f.btnInvoiceUpload.PerformClick()
                    f.rdCdnStatus.Checked = True
                    Assert.Equal({"gstin is not a valid GSTIN"}, Column(f.grid_SaleInvoice, "Reason"))
                    f.grid_SaleInvoice.Item("Tag", 0).Value = True
                    f.btnInvoiceUpload.PerformClick()
                    ' The exit button hides the status group box rather than the form.
                    f.btnExitgbSaleInvoice.PerformClick()
                    Assert.False(f.gbGetSaleInvoice.Visible)
                End Sub)
        Assert.Equal("P|" & before(0) + 2 & "|supplierGSTIN is not a valid GSTIN", Mark("GL/2627/889"))
        Assert.Equal("P|" & before(0) + 3 & "|gstin is not a valid GSTIN", Mark("PR/2627/0001"))
    End Sub

    <Fact>
    Public Sub WritesF1F2F3AndTheStatusGridToExcel()
        ' Two purchases are forced to F, so the status sheet has rows. Show-all keeps them in the
        ' B2B list so the three layouts include them.
        Exec("update SP1GstSumm set IDResult = 'F', UploadMsg = 'not filed' where GSTVnoParty in ('MDD/5501', 'GL/2627/889')")
        OnGstr2(Sub(f)
                    f.rdB2BR.Checked = True
                    f.ChkShowAllSale.Checked = True
                    For Each b In {f.btnCreateExcel, f.btnFormat2, f.btnFormat3}
                        b.PerformClick()
                    Next
                    f.rdPurchaseStatus.Checked = True
                    f.btnExcel.PerformClick()
                End Sub)
        ' Line ends are made uniform so the status rows can be matched across a line break.
        Dim sheets = ExcelText().Replace(vbCrLf, vbLf)
        Assert.Contains("27AAGCM4321P1Z5,MAHA DRUG DISTRIBUTORS,MDD/5501,PB/2627/0001,03-12-2026,22400,27,N,INTRA,30049099,200,PAC,20000", sheets)
        Assert.Contains("03-Dec-2026,PB/2627/0001,MAHA DRUG DISTRIBUTORS,22400,20000,1200,1200,0,27", sheets)
        Assert.Contains("03-Dec-2026,PB/2627/0001,MAHA DRUG DISTRIBUTORS,27AAGCM4321P1Z5,30049099,22400,20000,6,1200,6,1200,0,0", sheets)
        ' The status sheet puts the supplier altercode first and the reason last, and lists the
        ' two failed purchases in this order.
        Assert.Contains("S202,GUJARAT LIFESCIENCES,24,24AABCG8765Q1ZW,GL/2627/889,06-Dec-2026,16800,not filed" & vbLf & "S201,MAHA DRUG DISTRIBUTORS,27,27AAGCM4321P1Z5,MDD/5501,03-Dec-2026,22400,not filed", sheets)
    End Sub

    <Fact>
    Public Sub F3CorrectsTheSupplierInvoiceNumber()
        OnGstr2(Sub(f)
                    f.rdB2BR.Checked = True
                    ' The DataGridView indexer takes the column first, so this selects the first
                    ' cell of row 1, the second purchase.
                    f.GridInvoice.CurrentCell = f.GridInvoice(0, 1)
                    ' F3 opens the invoice frame, prefilled with the supplier invoice number of
                    ' the current row.
                    Press(f.GridInvoice, Keys.F3)
                    Assert.True(f.FraInvoice.Visible)
                    Assert.Equal("MDD/5501", f.TxtInvoice.Text)
                    f.TxtInvoice.Text = "MDD/5501A"
                    ' Saving updates both GST numbers in SP1GstSumm and pbillno in Salepurchase1,
                    ' reloads the list and hides the frame.
                    f.btnUpdateInv.PerformClick()
                    Assert.Equal({"GL/2627/889", "MDD/5501A", "PLS/1203"}, Column(f.GridInvoice))
                    Assert.False(f.FraInvoice.Visible)
                End Sub)
        Assert.Equal("MDD/5501A|MDD/5501A", Scalar("select GSTvno, GSTVnoParty from SP1GstSumm where vtype = 'PB' and vno = 1"))
        Assert.Equal("MDD/5501A", Scalar("select pbillno from Salepurchase1 where vtyp = 'PB' and vno = 1"))
    End Sub

    <Fact>
    Public Sub ExitSavesTheHSNDigitsAndCloses()
        OnGstr2(Sub(f)
                    ' As in GSTR-1, the first Exit leaves the form open. The choice of 2 is stored
                    ' as '1'.
                    f.cmbHSN.SelectedItem = "2"
                    f.btnExit.PerformClick()
                    Assert.True(f.Visible)
                    f.btnExit.PerformClick()
                    Assert.True(f.IsDisposed)
                End Sub)
        Assert.Equal("1", Scalar("select DValue from Defaults where FormName = 'frmGSTR2' and Taxt = 'cmbHSN'"))
    End Sub

    <Fact>
    Public Sub TheStatusChoiceKeepsRegisteredAndUnregisteredApart()
        ' Every PB purchase is forced to F. The registered status view lists two of them, and the
        ' unregistered choice lists only "45".
        Exec("update SP1GstSumm set IDResult = 'F', UploadMsg = 'x' where vtype = 'PB'")
        OnGstr2(Sub(f)
                    f.rdPurchaseStatus.Checked = True
                    Assert.Equal({"GL/2627/889", "MDD/5501"}, Column(f.grid_SaleInvoice))
                    f.rdStatusB2BUR.Checked = True
                    Assert.Equal({"45"}, Column(f.grid_SaleInvoice))
                End Sub)
    End Sub

    <Fact>
    Public Sub ANoteWithoutItsInvoiceIsMarkedFailed()
        ' Only purchase-side credit notes (slcd1 'PU') get the missing invoice reference, so only
        ' the supplier's note is marked F.
        Exec("update Salepurchase1 set mRefVno = 77 where vtyp = 'CN' and slcd1 = 'PU'")
        OnGstr2(Sub(f)
                    f.rdCdnView.Checked = True
                    f.btnUpload.PerformClick()
                End Sub)
        Assert.Equal("F|0|Invoice Reff Mandatory", Mark("MDD/CN/77"))
    End Sub
End Class
