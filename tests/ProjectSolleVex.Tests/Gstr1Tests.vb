' SolleVex GSTR-1: the jobs of frmGSTR from MainScreen's GSTR1 menu, on the sample sales of Dec 2026.
Public Class Gstr1Tests
    Inherits SolleVexTest

    ' Opens GSTR-1 and runs the action on it on the UI thread.
    Private Shared Sub OnGstr1(action As Action(Of frmGSTR))
        ' The menu is clicked only when no frmGSTR is open. Later calls in one test therefore
        ' reuse the same form, keeping its checked view, month and options from the earlier calls.
        OnUi(Sub()
                 If Not Application.OpenForms.OfType(Of frmGSTR).Any() Then Forms.MainScreen.MenuItemGSTR1.PerformClick()
                 action(Forms.frmGSTR)
             End Sub)
    End Sub

    ''' <summary>
    ''' The five totals are joined with "/" so one assert covers them, in this order: record count,
    ''' invoice amount, taxable amount, tax amount, IGST.
    ''' </summary>
    Private Shared Function Totals(f As frmGSTR) As String
        Return String.Join("/", f.lblTotalRec.Text, f.lblTotInvAmt.Text, f.lblTotTaxable.Text, f.lblTotTaxAmt.Text, f.lblTotIgstAmt.Text)
    End Function

    <Fact>
    Public Sub ListsPendingInvoicesWithTotalsAndHSNLinesAndItsOptions()
        ' An ES sale, an expiry return (BE) and an amended invoice.
        Exec("insert into Salepurchase1 (vdt, vtyp, vno, trntype, acno, slcd, localcent, amt, GSTvno) values (#15-Dec-2026#, 'ES', 1, 'SB', 101, 'SL', 'L', 112, 'ES/1')")
        ' The ES sale and the BE return each get a summary row with an empty IDResult. Each also
        ' gets one HSN line with 50 taxable and CGST and SGST of 6% (3 each).
        Exec("insert into Salepurchase1 (vdt, vtyp, vno, trntype, acno, slcd, localcent, amt, GSTvno) values (#15-Dec-2026#, 'R2', 1, 'BE', 101, 'SL', 'L', 56, 'BE/1')")
        For Each v In {"ES", "R2"}
            Exec("insert into SP1GstSumm (vdt, vtype, vno, BillAmt, Rcm, IDResult, TransId) values (#15-Dec-2026#, '" & v & "', 1, 0, 'N', '', 0)")
            Exec("insert into SP1Gst (vdt, vtype, vno, HSNCode, GSTOn, CGSTPer, SGSTPer, IGSTPer, CGSTAmt, SGSTAmt, IGSTAmt) values (#15-Dec-2026#, '" & v & "', 1, '30049099', 50, 6, 6, 0, 3, 3, 0)")
        Next
        ' Marking this invoice 'A' keeps it out of the plain B2C list; it shows only with the
        ' amend or show-all options.
        Exec("update SP1GstSumm set IDResult = 'A' where GSTvno = 'SV/2627/0103'")
        OnGstr1(Sub(f)
                    ' By default the form covers 1 to 31 Dec 2026 and shows HSN codes with 8
                    ' digits.
                    Assert.Equal("01-12-2026 31-12-2026 8", Format(f.dtpFrom.Value, "dd-MM-yyyy") & " " & Format(f.dtpTo.Value, "dd-MM-yyyy") & " " & f.cmbHSN.Text)
                    ' Checking a view reloads the grid without pressing Ok.
                    f.rdB2B.Checked = True
                    Assert.Equal({"JV/2627/0001", "SV/2627/0102", "SV/2627/0101"}, Column(f.GridInvoice))
                    ' For the three B2B invoices the totals are 22400 invoice amount, 780 taxable,
                    ' 780 tax and 840 IGST.
                    Assert.Equal("3/22400.00/780.00/780.00/840.00", Totals(f))
                    Assert.Equal({"30049099"}, Column(f.GridInvoiceDet, "hsnsac"))
                    ' The taxable amount label reflects the HSN lines of the current invoice, not
                    ' the whole list.
                    Assert.Equal("3000.00", f.lblTaxableAmt.Text)
                    f.rdB2C.Checked = True
                    Assert.Equal({"SV/2627/0104"}, Column(f.GridInvoice))
                    f.rdCdnView.Checked = True
                    Assert.Equal({"SR/2627/0001", "CN/2627/0001", "DN/2627/0001"}, Column(f.GridInvoice))
                    ' The three notes total 336, with 48 taxable, 48 tax and 60 IGST.
                    Assert.Equal("3/336.00/48.00/48.00/60.00", Totals(f))
                    f.rdExportView.Checked = True
                    Assert.Equal({"EX/2627/0001"}, Column(f.GridInvoice))
                    f.rdB2B.Checked = True
                    ' With 4 digits chosen and ES added, Ok reloads. ES/1 joins the B2B list, and
                    ' 30049099 is shown cut to 3004.
                    f.cmbHSN.SelectedItem = "4"
                    f.ChkEsAdd.Checked = True : f.btnOk.PerformClick()
                    Assert.Contains("ES/1", Column(f.GridInvoice))
                    Assert.Equal({"3004"}, Column(f.GridInvoiceDet, "hsnsac"))
                    f.rdB2C.Checked = True
                    ' With amend only, just the 'A'-marked invoice is listed. Show-all then lists
                    ' it together with the pending B2C invoice.
                    f.ChkShowSaleAmend.Checked = True : f.btnOk.PerformClick()
                    Assert.Equal({"SV/2627/0103"}, Column(f.GridInvoice))
                    f.ChkShowSaleAmend.Checked = False : f.ChkShowAllSale.Checked = True : f.btnOk.PerformClick()
                    Assert.Equal({"SV/2627/0103", "SV/2627/0104"}, Column(f.GridInvoice))
                    f.rdCdnView.Checked = True
                    ' With the expiry option, the BE return joins the credit and debit note list.
                    f.ChkAddExpiry.Checked = True : f.btnOk.PerformClick()
                    Assert.Contains("BE/1", Column(f.GridInvoice))
                    ' Choosing Nov moves the period to November, so B2B lists that month's invoice
                    ' instead.
                    f.cmbMonth.SelectedItem = "Nov" : f.rdB2B.Checked = True
                    Assert.Equal({"SV/2627/0091"}, Column(f.GridInvoice))
                End Sub)
    End Sub

    <Fact>
    Public Sub AddsNamedInvoicesPartiesAndGSTINsAndFindsWithF1()
        ' Marking every summary 'P' empties the pending lists, so each row that appears later
        ' comes from the Add button.
        Exec("update SP1GstSumm set IDResult = 'P'")
        OnGstr1(Sub(f)
                    f.rdB2B.Checked = True
                    Assert.Empty(Column(f.GridInvoice))
                    ' Add accepts a GST invoice number, a party altercode or a GSTIN. Each adds
                    ' that party's matching invoices to the ones already listed.
                    f.txtAddInvoice.Text = "SV/2627/0101" : f.btnAddInvoice.PerformClick()
                    Assert.Equal({"SV/2627/0101"}, Column(f.GridInvoice))
                    f.txtAddInvoice.Text = "C102" : f.btnAddInvoice.PerformClick()
                    Assert.Equal({"SV/2627/0102", "SV/2627/0101"}, Column(f.GridInvoice))
                    f.txtAddInvoice.Text = "27AAACD2468H1ZP" : f.btnAddInvoice.PerformClick()
                    Assert.Equal({"JV/2627/0001", "SV/2627/0102", "SV/2627/0101"}, Column(f.GridInvoice))
                    ' F1 opens the find box. A match moves the current row to it, here index 2. A
                    ' name with no match raises " Not Found", with its leading space, which is
                    ' checked after the UI call.
                    Press(f.GridInvoice, Keys.F1)
                    f.txtFind.Text = "SHREE" : f.btnFindOk.PerformClick()
                    Assert.Equal(2, f.GridInvoice.CurrentRow.Index)
                    Press(f.GridInvoice, Keys.F1)
                    f.txtFind.Text = "NOBODY" : f.btnFindOk.PerformClick()
                End Sub)
        Assert.Equal({" Not Found"}, Messages)
    End Sub

    <Fact>
    Public Sub UploadsEachKindMarkingPWithTheTransidAndRejectionsFWithTheReason()
        ' A bad GSTIN on party 102 makes the service reject that party's invoice while its other
        ' rows pass.
        Exec("update Acm set GSTNo = '29BADGSTIN' where code = 102")
        OnGstr1(Sub(f)
                    ' Each view is uploaded once, and each upload gets the next TransId. With B2B
                    ' as N, the others get N+1 for B2C, N+2 for notes and N+3 for exports. Passed
                    ' rows are marked P with an empty message; rejected rows are marked F with the
                    ' service's reason.
                    For Each rd In {f.rdB2B, f.rdB2C, f.rdCdnView, f.rdExportView}
                        rd.Checked = True
                        f.btnUpload.PerformClick()
                    Next
                End Sub)
        Dim b2b = TransId("SV/2627/0101")
        Assert.Equal("P|" & b2b & "|", Mark("JV/2627/0001"))
        Assert.Equal("F|" & b2b & "|customergstin is not a valid GSTIN", Mark("SV/2627/0102"))
        Assert.Equal("P|" & b2b + 1 & "|", Mark("SV/2627/0104"))
        Assert.Equal("P|" & b2b + 2 & "|", Mark("CN/2627/0001"))
        Assert.Equal("F|" & b2b + 2 & "|gstin is not a valid GSTIN", Mark("SR/2627/0001"))
        Assert.Equal("P|" & b2b + 3 & "|", Mark("EX/2627/0001"))
        ' After the upload only the rejected invoice stays in the pending B2B list, shown with the
        ' status Failed.
        OnGstr1(Sub(f)
                    f.rdB2B.Checked = True
                    Assert.Equal({"SV/2627/0102"}, Column(f.GridInvoice))
                    Assert.Equal({"Failed"}, Column(f.GridInvoice, "Status"))
                End Sub)
    End Sub

    <Fact>
    Public Sub StatusViewsShowTheReasonsAndReuploadTheTagged()
        ' The first pass fails the bad-GSTIN invoice and the sales return. The export is then
        ' forced to F with its own reason, and the GSTIN is corrected so the reuploads can pass.
        Exec("update Acm set GSTNo = '29BADGSTIN' where code = 102")
        OnGstr1(Sub(f)
                    For Each rd In {f.rdB2B, f.rdCdnView, f.rdExportView}
                        rd.Checked = True
                        f.btnUpload.PerformClick()
                    Next
                End Sub)
        Exec("update Acm set GSTNo = '29AADCK5678L1ZS' where code = 102")
        Exec("update SP1GstSumm set IDResult = 'F', UploadMsg = 'shipping bill not found' where vtype = 'SE'")
        ' A second HSN line on each failed voucher: the status views list a voucher once.
        Exec("insert into SP1Gst select g.* from SP1GstSumm s inner join SP1Gst g on s.vdt = g.vdt and s.vtype = g.vtype and s.vno = g.vno where s.IDResult = 'F'")
        ' The old TransIds are kept to prove that each reupload got a new, higher one.
        Dim before = {TransId("SV/2627/0102"), TransId("SR/2627/0001"), TransId("EX/2627/0001")}
        OnGstr1(Sub(f)
                    For Each v In {New With {.rd = f.rdSaleStatus, .no = "SV/2627/0102", .why = "customergstin is not a valid GSTIN"},
                                   New With {.rd = f.rdCdnStatus, .no = "SR/2627/0001", .why = "gstin is not a valid GSTIN"},
                                   New With {.rd = f.rdExportStatus, .no = "EX/2627/0001", .why = "shipping bill not found"}}
                        f.rdB2B.Checked = True : f.rdB2B.Checked = False : v.rd.Checked = True
                        ' Assert.Single with a value requires exactly one matching item, so a
                        ' voucher with two HSN lines must still appear only once.
                        Assert.Single(Column(f.grid_SaleInvoice), v.no)
                        Assert.Equal("Customer Name", f.grid_SaleInvoice.Columns("customerName").HeaderText)
                        Assert.Contains(v.why, Column(f.grid_SaleInvoice, "Reason"))
                        ' Distinct is needed because the duplicated HSN lines show up twice in the
                        ' summary grid.
                        Assert.Equal({"30049099"}, Column(f.grid_InvalidSaleInvSummary, "hsnsac").Distinct())
                        ' The row to tag is found by the position of the voucher number in the
                        ' invoiceNo column.
                        f.grid_SaleInvoice.Rows(Array.IndexOf(Column(f.grid_SaleInvoice), v.no)).Cells("Tag").Value = True
                        f.btnInvoiceUpload.PerformClick()
                    Next
                End Sub)
        Assert.Equal({"P", "P", "P"}, {"SV/2627/0102", "SR/2627/0001", "EX/2627/0001"}.Select(Function(n) Mark(n).Split("|"c)(0)))
        Assert.True(TransId("SV/2627/0102") > before(0) AndAlso TransId("SR/2627/0001") > before(1) AndAlso TransId("EX/2627/0001") > before(2))
        ' The posted body of the reupload must carry the corrected GSTIN next to the invoice
        ' number.
        Assert.Contains("""customergstin"":""29AADCK5678L1ZS"",""invoiceno"":""SV/2627/0102""", Posted())
    End Sub

    <Fact>
    Public Sub WritesF1F2F3AndTheStatusGridToExcel()
        ' The bad GSTIN gives the status sheet one rejected row with a reason.
        Exec("update Acm set GSTNo = '29BADGSTIN' where code = 102")
        OnGstr1(Sub(f)
                    f.rdB2B.Checked = True
                    ' The three buttons write the B2B list in three sheet layouts. Upload, the
                    ' status view and the notes list then write further sheets to the same folder.
                    For Each b In {f.btnCreateExcel, f.btnFormat2, f.btnFormat3}
                        b.PerformClick()
                    Next
                    f.btnUpload.PerformClick()
                    f.rdSaleStatus.Checked = True
                    f.btnExcel.PerformClick()
                    f.rdCdnView.Checked = True
                    f.btnCreateExcel.PerformClick()
                End Sub)
        Dim sheets = ExcelText()
        Assert.Contains("29BADGSTIN,KARNATAKA PHARMA TRADERS,SV/2627/0102,04-12-2026,R,7840,29,29", sheets)
        Assert.Contains("04-12-2026,SV/2627/0102,KARNATAKA PHARMA TRADERS,7840,7000,0,0,840,29", sheets)
        Assert.Contains("04-Dec-2026,SV/2627/0102,KARNATAKA PHARMA TRADERS,29BADGSTIN,30039090,7840,2000,0,0,0,0,12,240", sheets)
        Assert.Contains("27AAPFS1234K1ZW,SHREE GANESH MEDICALS,Credit,CN/2627/0001,11-12-2026,1120,Change in POS,B2B,SV/2627/0091", sheets)
        ' Line ends are made uniform before matching. The status sheet lists both B2B invoices:
        ' the passed one with an empty reason, the rejected one with the service's reason.
        Assert.Contains("Altercode,Customer Name,State Code,GSTIN,Invoice,Date,Amount,Reason" & vbLf & "C101,SHREE GANESH MEDICALS,27,27AAPFS1234K1ZW,SV/2627/0101,02/12/2026,11200," & vbLf & "C102,KARNATAKA PHARMA TRADERS,29,29BADGSTIN,SV/2627/0102,04/12/2026,7840,customergstin is not a valid GSTIN", sheets.Replace(vbCrLf, vbLf))
        ' A list of one invoice goes to Excel too.
        Exec("update SP1GstSumm set IDResult = 'P' where GSTvno <> 'SV/2627/0104'")
        ' All invoices but one are marked 'P', so the B2C list holds a single invoice; it is still
        ' written to a sheet.
        OnGstr1(Sub(f)
                    f.rdB2C.Checked = True
                    f.btnCreateExcel.PerformClick()
                End Sub)
        Assert.Contains(",SV/2627/0104,", ExcelText())
    End Sub

    <Fact>
    Public Sub ExitSavesTheHSNDigitsAndCloses()
        ' The first Exit leaves the form open, and only the second disposes it. The choice of 4 is
        ' stored as '0' in Defaults, and a new form shows 4 again.
        OnGstr1(Sub(f)
                    f.cmbHSN.SelectedItem = "4"
                    f.btnExit.PerformClick()
                    Assert.True(f.Visible)
                    f.btnExit.PerformClick()
                    Assert.True(f.IsDisposed)
                End Sub)
        Assert.Equal("0", Scalar("select DValue from Defaults where FormName = 'frmGSTR' and Taxt = 'cmbHSN'"))
        OnGstr1(Sub(f) Assert.Equal("4", f.cmbHSN.Text))
    End Sub

    <Fact>
    Public Sub ANoteWithoutItsInvoiceIsMarkedFailed()
        ' Pointing the credit notes at invoice 77, which does not exist, makes the upload mark
        ' them F with TransId 0 and the reason shown. The debit note still passes.
        Exec("update Salepurchase1 set mRefVno = 77 where vtyp = 'CN'")
        OnGstr1(Sub(f)
                    f.rdCdnView.Checked = True
                    f.btnUpload.PerformClick()
                End Sub)
        Assert.Equal("F|0|Invoice Reff Mandatory", Mark("CN/2627/0001"))
        Assert.StartsWith("P|", Mark("DN/2627/0001"))
    End Sub

    <Fact>
    Public Sub UploadedExportsLeaveThePendingList()
        ' A passed export leaves the pending list after Ok. Show-all brings it back.
        OnGstr1(Sub(f)
                    f.rdExportView.Checked = True
                    f.btnUpload.PerformClick()
                    f.btnOk.PerformClick()
                    Assert.Empty(Column(f.GridInvoice))
                    f.cmdShowAllExp.Checked = True : f.btnOk.PerformClick()
                    Assert.Equal({"EX/2627/0001"}, Column(f.GridInvoice))
                End Sub)
    End Sub
End Class
