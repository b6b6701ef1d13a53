' The GSTR-2 screen of DorreTra: its jobs from MainScreen's GSTR2 menu on the SQL Server and web stand-ins.
Public Class GSTR2Tests
    Implements IDisposable
    ''' <summary>
    ''' The frmGSTR2 default instance taken on the UI thread; as in the GSTR-1 tests, it is used
    ''' only inside OnUi.
    ''' </summary>
    Private f As frmGSTR2

    ''' <summary>Each test gets a new database from the sample, registered, with the screen open on November 2026.</summary>
    Public Sub New()
        NewDatabase()
        ' Interval is 500 here, and no assertion in these tests depends on how invoices are split
        ' into batches.
        Run("insert into tpsettings (TPName, UserID, Pword, Token, WebSync, [Interval]) values ('KARVY', 'user@dorre.in', 'secret', '', '', 500)")
        OnUi(Sub()
                 Forms.MainScreen.Show()
                 Forms.MainScreen.MenuItemGSTR2.PerformClick()
                 f = Forms.frmGSTR2
                 f.dtpFrom.Value = #11/1/2026# : f.dtpTo.Value = #11/30/2026#
             End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        OnUi(Sub() Forms.MainScreen.Close())
    End Sub

    ''' <summary>A key pressed in the invoice grid.</summary>
    Private Sub Key(k As Keys)
        ' The private grid key handler is invoked by reflection, so F1 and F3 run at once, without
        ' focus.
        GetType(frmGSTR2).GetMethod("GridInvoice_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.GridInvoice, New KeyEventArgs(k)})
    End Sub

    Private Shared Function Status(vtype As String, vno As Integer) As String
        ' Only IDResult and UploadMsg are joined, so a passed invoice reads "P " with an empty
        ' message, and a failure reads "F " plus the rejection reason.
        Return CStr(Run("select IDResult + ' ' + UploadMsg from SP1GstSumm where vtype = '" & vtype & "' and vno = " & vno))
    End Function

    <Fact>
    Public Sub ListsPendingPurchasesOfEachKindWithTotalsAndHsnLines()
        ' Purchase PB 1 is marked passed, so it leaves the pending list until Show All is checked.
        Run("update SP1GstSumm set IDResult = 'P' where vtype = 'PB' and vno = 1")
        Run("update Salepurchase1 set GSTvno = 'PV/0002' where vtyp = 'PB' and vno = 2")
        OnUi(Sub()
                 f.cmbHSN.SelectedItem = "4"
                 f.rdB2BR.Checked = True
                 ' Purchases are listed by the supplier's own invoice number, not by the program's
                 ' voucher number.
                 Assert.Equal({"KP-2026-115", "SCS/221"}, Listed(f.GridInvoice))
                 Assert.Equal({"2", "23600.00", "450.00", "2700.00"}, {f.lblTotalRec.Text, f.lblTotInvAmt.Text, f.lblTotTaxable.Text, f.lblTotIgstTax.Text})
                 Assert.Equal("3006", f.GridInvoiceDet.Item("hsnsac", 0).Value)
                 f.ChkShowAllSale.Checked = True
                 f.btnOk.PerformClick()
                 Assert.Equal({"KP-2026-115", "MDH/778", "SCS/221"}, Listed(f.GridInvoice))
                 f.rdB2BUR.Checked = True
                 Assert.Equal({"RP-45"}, Listed(f.GridInvoice))
                 f.rdCdnView.Checked = True
                 Assert.Equal({"KP-DN-9", "MDH/CN/12"}, Listed(f.GridInvoice))
                 f.rdIMPGView.Checked = True
                 Assert.Equal({"OPG-INV-33"}, Listed(f.GridInvoice))
             End Sub)
    End Sub

    <Fact>
    Public Sub AddsNamedInvoicesAndFindsWithF1()
        OnUi(Sub()
                 f.rdB2BR.Checked = True
                 f.txtAddInvoice.Text = "SCS/221" : f.btnAddInvoice.PerformClick()
                 f.txtAddInvoice.Text = "S201" : f.btnAddInvoice.PerformClick()
                 Assert.Equal({"MDH/778", "SCS/221"}, Listed(f.GridInvoice))
                 Key(Keys.F1)
                 f.txtFind.Text = "SCS/221" : f.btnFindOk.PerformClick()
                 ' Find by invoice number moves the current row to SCS/221 at index 1.
                 Assert.Equal(1, f.GridInvoice.CurrentRow.Index)
                 Key(Keys.F1)
                 f.txtFind.Text = "NONE" : f.btnFindOk.PerformClick()
             End Sub)
        ' Only the NONE search finds nothing, so just one box is opened and kept.
        Assert.Equal({" Not Found"}, Messages)
    End Sub

    <Fact>
    Public Sub UploadMarksSentInvoicesAndStoresRejections()
        ' The bad GSTIN on supplier 202 makes PB 2 fail with the reason asserted below.
        Run("update Acm set GSTNo = '27BADGSTIN' where code = 202")
        ' With no reference voucher number, the credit note CN 2 fails as Invoice Reff Mandatory.
        Run("update Salepurchase1 set mRefVno = null where vtyp = 'CN' and vno = 2")
        OnUi(Sub()
                 f.rdB2BR.Checked = True : f.btnUpload.PerformClick()
                 f.rdCdnView.Checked = True : f.btnUpload.PerformClick()
             End Sub)
        Assert.Equal("P ", Status("PB", 1))
        ' A TransId above zero shows that PB 1 was actually sent, not just marked.
        Assert.True(CLng(Run("select TransId from SP1GstSumm where vtype = 'PB' and vno = 1")) > 0)
        Assert.Equal("F supplierGSTIN is not a valid GSTIN", Status("PB", 2))
        Assert.Equal("P ", Status("VP", 1))
        Assert.Equal("F Invoice Reff Mandatory", Status("CN", 2))
        Assert.Equal("F gstin is not a valid GSTIN", Status("PR", 1))
    End Sub

    <Fact>
    Public Sub UnregisteredRejectionsAreFetchedAndReuploadedFromTheirStatusView()
        ' Clearing the bill date makes the unregistered purchase PB 3 fail as invoicedate is
        ' missing.
        Run("update Salepurchase1 set PBillDt = null where vtyp = 'PB' and vno = 3")
        OnUi(Sub()
                 f.rdB2BUR.Checked = True : f.btnUpload.PerformClick()
                 Assert.Equal("F invoicedate is missing", Status("PB", 3))
                 f.rdPurchaseStatus.Checked = True : f.rdStatusB2BUR.Checked = True
                 Assert.Equal({"RP-45"}, Listed(f.grid_SaleInvoice))
                 Assert.Equal("invoicedate is missing", f.grid_SaleInvoice.Item("Reason", 0).Value)
                 Assert.Equal("48191010", f.grid_InvalidSaleInvSummary.Item("hsnsac", 0).Value)
                 f.rdvdt.Checked = True
                 f.grid_SaleInvoice.Item("Tag", 0).Value = True
                 ' Reuploading the tagged row from the status view must turn PB 3 into a pass.
                 f.btnInvoiceUpload.PerformClick()
             End Sub)
        Assert.StartsWith("P ", Status("PB", 3))
    End Sub

    <Fact>
    Public Sub ExportsThePendingListAndTheStatusGridToExcel()
        ' This screen's tests have no Sheets helper, so the export folder is cleared here by hand.
        Dim folder = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Excel")
        If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
        Run("update Acm set GSTNo = '27BADGSTIN' where code = 202")
        OnUi(Sub()
                 f.rdCdnView.Checked = True : f.btnCreateExcel.PerformClick()
                 f.rdB2BR.Checked = True : f.btnUpload.PerformClick()
                 f.rdPurchaseStatus.Checked = True : f.btnExcel.PerformClick()
             End Sub)
        ' Each file is kept as its own array in name order: books(0) is the notes export and
        ' books(1) the status export.
        Dim books = IO.Directory.GetFiles(folder).OrderBy(Function(p) p).Select(Function(p) IO.File.ReadAllLines(p)).ToArray()
        Assert.StartsWith("GSTIN of the supplier,Name of the supplier,Type,Note/Voucher No,", books(0)(0))
        Assert.Equal("07AAFFM2244D1ZP,Mehta Drug House,Credit,MDH/CN/12,16/11/2026,2240.00,Change in POS,MDH/778,03/11/2026,Taxable,30049099,40.000,PAC,2000.00,0.00,0.00,6.00,120.00,6.00,120.00,0.00,07AABCD1234E1ZA,,07", books(0)(2))
        ' The status export writes dates as dd-MMM-yyyy, unlike the notes export's dd/MM/yyyy.
        Assert.Equal("S202,Kumar Pharmaceuticals,27,27BADGSTIN,KP-2026-115,06-Nov-2026,17700.00,supplierGSTIN is not a valid GSTIN", books(1)(1))
    End Sub

    <Fact>
    Public Sub F3CorrectsTheSupplierInvoiceNumberAndSetsANotesInvoice()
        Run("update Salepurchase1 set mRefVno = null where vtyp = 'CN' and vno = 2")
        OnUi(Sub()
                 f.rdB2BR.Checked = True
                 ' Item(0, 1) is column 0 of row 1, the MDH/778 purchase, which F3 then opens for
                 ' editing.
                 f.GridInvoice.CurrentCell = f.GridInvoice.Item(0, 1)
                 Key(Keys.F3)
                 Assert.Equal("MDH/778", f.TxtInvoice.Text)
                 ' The corrected supplier invoice number goes to both SP1GstSumm.GSTVnoParty and
                 ' Salepurchase1.PBillNo, as the last assertions check.
                 f.TxtInvoice.Text = "MDH/778-A" : f.btnUpdateInv.PerformClick()
                 Assert.Equal({"KP-2026-115", "MDH/778-A", "SCS/221"}, Listed(f.GridInvoice))
                 Assert.True(f.gBMonthInput.Enabled And Not f.FraInvoice.Visible)

                 f.rdCdnView.Checked = True
                 f.GridInvoice.CurrentCell = f.GridInvoice.Item(0, 1)
                 Key(Keys.F3)
                 ' An unknown reference raises Invoice Not Found; the lower-case retry still
                 ' matches and is stored upper case.
                 f.TxtInvoiceRef.Text = "NO-SUCH" : f.btnUpdateRef.PerformClick()
                 f.TxtInvoiceRef.Text = "mdh/778-a" : f.btnUpdateRef.PerformClick()
                 Assert.True(f.gBMonthInput.Enabled And Not f.FraUpdateRef.Visible)
                 ' The reference is held in zzTmpUploadGSTR2 until the upload writes it to the
                 ' note.
                 Assert.Equal("MDH/778-A", Run("select RefGstVno from zzTmpUploadGSTR2 where vtyp = 'CN'"))
                 f.btnUpload.PerformClick()
             End Sub)
        Assert.Equal("P ", Status("CN", 2))
        Assert.Equal({"Invoice Not Found"}, Messages)
        Assert.Equal("MDH/778-A", Run("select GSTVnoParty from SP1GstSumm where vtype = 'PB' and vno = 1"))
        Assert.Equal("MDH/778-A", Run("select PBillNo from Salepurchase1 where vtyp = 'PB' and vno = 1"))
        ' The upload sets the note's mRefVtype and mRefVno to PB and 1, the purchase chosen by its
        ' corrected number.
        Assert.Equal("PB1", Run("select mRefVtype + convert(varchar, mRefVno) from Salepurchase1 where vtyp = 'CN' and vno = 2"))
    End Sub

    <Fact>
    Public Sub ExitClosesTheStatusPanelThenTheScreen()
        OnUi(Sub()
                 f.cmbHSN.SelectedItem = "2"
                 f.rdCdnStatus.Checked = True
                 f.btnExit.PerformClick()
                 Assert.False(f.gbGetSaleInvoice.Visible)
                 f.btnExit.PerformClick()
                 f.btnExit.PerformClick()
                 ' The third Exit disposes the screen rather than only hiding it; the HSN choice
                 ' "2" is stored as "1".
                 Assert.True(f.IsDisposed)
             End Sub)
        Assert.Equal("1", Run("select DValue from Defaults where FormName = 'frmGSTR2' and Taxt = 'cmbHSN'"))
    End Sub
End Class
