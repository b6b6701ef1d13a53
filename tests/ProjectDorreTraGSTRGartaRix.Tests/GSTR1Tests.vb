' The GSTR-1 screen of DorreTra: its jobs from MainScreen's GSTR1 menu on the SQL Server and web stand-ins.
Public Class GSTR1Tests
    Implements IDisposable
    ''' <summary>
    ''' The frmGSTR default instance that the constructor takes on the UI thread; default instances
    ''' belong to the thread that made them, so every use of f stays inside OnUi.
    ''' </summary>
    Private f As frmGSTR
    ''' <summary>
    ''' Folder next to the test binaries where the Excel exports appear as files; Sheets reads it
    ''' and then deletes it.
    ''' </summary>
    Private Shared ReadOnly excelDir As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Excel")

    ''' <summary>Each test gets a new database from the sample, registered with batches of 2, the screen open on November 2026 (the sample's month).</summary>
    Public Sub New()
        ' NewDatabase must run first: it points the detail file at a new database and closes the
        ' last test's connection, so the Run below connects to this test's database.
        NewDatabase()
        ' The last value, 2, gives the batches of 2 that the upload tests use to predict which
        ' invoices share a TransId.
        Run("insert into tpsettings (TPName, UserID, Pword, Token, WebSync, [Interval]) values ('KARVY', 'user@dorre.in', 'secret', '', '', 2)")
        ' Leftover exports from an earlier test are removed, so the first Sheets call sees only
        ' files this test writes.
        If IO.Directory.Exists(excelDir) Then IO.Directory.Delete(excelDir, True)
        ' The screen is opened through MainScreen's menu, as a user would open it; the date
        ' pickers are set afterwards, so every test starts on the sample's month.
        OnUi(Sub()
                 Forms.MainScreen.Show()
                 Forms.MainScreen.MenuItemGSTR1.PerformClick()
                 f = Forms.frmGSTR
                 f.dtpFrom.Value = #11/1/2026# : f.dtpTo.Value = #11/30/2026#
             End Sub)
    End Sub

    ''' <summary>
    ''' Closing MainScreen on the UI thread ends the screen, so the next constructor's menu click
    ''' opens frmGSTR again.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        OnUi(Sub() Forms.MainScreen.Close())
    End Sub

    Private Sub Key(k As Keys)
        ' GridInvoice_KeyDown is private, so it is found by reflection and called with the grid as
        ' sender; the handler runs at once, with no focus or real keystroke needed.
        GetType(frmGSTR).GetMethod("GridInvoice_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.GridInvoice, New KeyEventArgs(k)})
    End Sub

    Private Shared Function Status(gstvno As String) As String
        ' IDResult, TransId and UploadMsg are joined with spaces; an invoice that was never sent
        ' gives " 0 " (empty result, zero id, empty message), which is what the untouched and
        ' deleted invoices are checked against.
        Return CStr(Run("select IDResult + ' ' + convert(varchar(10), TransId) + ' ' + UploadMsg from SP1GstSumm where GSTvno = '" & gstvno & "'"))
    End Function

    ''' <summary>The rows of the sheets Excel was shown with since the last call.</summary>
    Private Shared Function Sheets() As String()
        ' With no folder, nothing was exported since the last call, so an empty array is returned
        ' rather than letting GetFiles throw.
        If Not IO.Directory.Exists(excelDir) Then Return {}
        ' The files are read in name order and their lines joined into one array, so with one file
        ' written, index 0 is its header and index 1 its first data row.
        Dim lines = IO.Directory.GetFiles(excelDir).OrderBy(Function(n) n).SelectMany(Function(n) IO.File.ReadAllLines(n)).ToArray()
        ' The folder is deleted after reading, so each call returns only what was exported since
        ' the previous call.
        IO.Directory.Delete(excelDir, True)
        Return lines
    End Function

    <Fact>
    Public Sub PickingAMonthSetsItsDates()
        OnUi(Sub()
                 ' Year index 1 is expected to be last year; choosing Feb must then move the two
                 ' pickers to the first and last day of that February, 28 or 29 as DaysInMonth
                 ' says.
                 f.cmbYear.SelectedIndex = 1
                 f.cmbMonth.SelectedItem = "Feb"
                 Dim y = Now.Year - 1
                 Assert.Equal({New Date(y, 2, 1), New Date(y, 2, Date.DaysInMonth(y, 2))}, {f.dtpFrom.Value.Date, f.dtpTo.Value.Date})
             End Sub)
    End Sub

    <Fact>
    Public Sub ListsPendingInvoicesOfEachKindWithTotalsAndHsnLines()
        ' Marking DT/0001 as passed takes it out of the pending B2B list, so only DT/0002 and
        ' DT/0006 stay until Show All is used.
        Run("update SP1GstSumm set IDResult = 'P' where GSTvno = 'DT/0001'")
        OnUi(Sub()
                 ' With 4 HSN digits the detail grid shows 3004, the first four digits of the
                 ' 30049099 code that the status grid shows in full.
                 f.cmbHSN.SelectedItem = "4"
                 f.rdB2B.Checked = True
                 Assert.Equal({"DT/0002", "DT/0006"}, Listed(f.GridInvoice))
                 Assert.Equal({"2", "36960.00", "480.00", "3000.00"}, {f.lblTotalRec.Text, f.lblTotInvAmt.Text, f.lblTotTaxable.Text, f.lblTotIgstAmt.Text})
                 Assert.Equal({"3004", "25000.00"}, {f.GridInvoiceDet.Item("hsnsac", 0).Value, f.lblTaxableAmt.Text})
                 ' Show All plus Ok brings the passed DT/0001 back, listed after the pending
                 ' invoices.
                 f.ChkShowAllSale.Checked = True
                 f.btnOk.PerformClick()
                 Assert.Equal({"DT/0002", "DT/0006", "DT/0001"}, Listed(f.GridInvoice))
                 f.rdB2C.Checked = True
                 Assert.Equal({"DT/0003", "DT/0004", "DT/0005", "DT/0007"}, Listed(f.GridInvoice))
                 f.rdCdnView.Checked = True
                 ' The notes view totals to a negative amount, so some notes are subtracted from
                 ' the total rather than added.
                 Assert.Equal({"SR/0001", "DN/0001", "CN/0001"}, Listed(f.GridInvoice))
                 Assert.Equal("-1645.00", f.lblTotInvAmt.Text)
                 f.rdExportView.Checked = True
                 Assert.Equal({"EX/0001"}, Listed(f.GridInvoice))
             End Sub)
    End Sub

    <Fact>
    Public Sub AddsNamedInvoicesAndFindsWithF1()
        OnUi(Sub()
                 f.rdB2B.Checked = True
                 ' One invoice is added by its number and one by the party code C102; the list
                 ' still holds just the two invoices, so neither addition adds a row here.
                 f.txtAddInvoice.Text = "DT/0006" : f.btnAddInvoice.PerformClick()
                 f.txtAddInvoice.Text = "C102" : f.btnAddInvoice.PerformClick()
                 Assert.Equal({"DT/0002", "DT/0006"}, Listed(f.GridInvoice))
                 ' Switching to B2C and back reloads the B2B list before F1 opens the find panel.
                 f.rdB2C.Checked = True : f.rdB2B.Checked = True
                 Key(Keys.F1)
                 Assert.True(f.gbFind.Visible)
                 ' The search is by party name and must land on DT/0001; Find Next and the search
                 ' for NOBODY each find nothing and each open one " Not Found" box, which the
                 ' harness closes.
                 f.txtFind.Text = "Sharma" : f.btnFindOk.PerformClick()
                 Assert.Equal("DT/0001", f.GridInvoice.CurrentRow.Cells("invoiceNo").Value)
                 f.btnFindNext.PerformClick()
                 Key(Keys.F1)
                 f.txtFind.Text = "NOBODY" : f.btnFindOk.PerformClick()
             End Sub)
        ' Checked after OnUi returns; the harness timer has closed both boxes by then and kept
        ' their text.
        Assert.Equal({" Not Found", " Not Found"}, Messages)
    End Sub

    <Fact>
    Public Sub UploadsInBatchesAndMarksTheFailedWithTheReason()
        ' The malformed GSTIN on account 106 makes the upload reject DT/0006 with a reason, while
        ' DT/0002 in the same batch still passes.
        Run("update Acm set GSTNo = '07BADGSTIN' where code = 106")
        OnUi(Sub()
                 f.rdB2B.Checked = True
                 f.btnUpload.PerformClick()
             End Sub)
        ' Batches of 2 in list order: DT/0002 and DT/0006 go under one transid, DT/0001 under the next.
        Dim first = CLng(Run("select TransId from SP1GstSumm where GSTvno = 'DT/0002'"))
        ' Batch numbers are checked relative to first, read from DT/0002, the first invoice in
        ' list order; the second batch gets first + 1.
        Assert.Equal({"P " & first & " ", "F " & first & " customergstin is not a valid GSTIN", "P " & first + 1 & " "}, {Status("DT/0002"), Status("DT/0006"), Status("DT/0001")})
        ' DT/0003 is not a B2B invoice, so the B2B upload leaves it at the never-sent value.
        Assert.Equal(" 0 ", Status("DT/0003"))
    End Sub

    <Fact>
    Public Sub ReuploadBatchesTheTaggedAfterARunWithNoneTagged()
        ' Six failed B2B invoices; the first batch of two holds no tagged one, the next three are tagged.
        Run("update Acm set GSTNo = '07AAFCS5678K1ZQ' where code in (103, 104)")
        Run("update acmextra set appdt = '01-Jul-2017' where code = 106")
        ' Sale invoices 1 to 6 of types S1 and S2 are marked failed, so all six show in the status
        ' view without an upload.
        Run("update SP1GstSumm set IDResult = 'F' where vtype in ('S1', 'S2') and vno between 1 and 6")
        OnUi(Sub()
                 f.rdB2B.Checked = True : f.rdSaleStatus.Checked = True
                 ' The status grid is not in invoice-number order; rows 2 to 4 are DT/0005,
                 ' DT/0003 and DT/0004, the three rows tagged below.
                 Assert.Equal({"DT/0001", "DT/0002", "DT/0005", "DT/0003", "DT/0004", "DT/0006"}, Listed(f.grid_SaleInvoice))
                 For r = 2 To 4
                     f.grid_SaleInvoice.Item("Tag", r).Value = True
                 Next
                 ' Only tagged rows are sent, two per batch: DT/0005 and DT/0003 share one TransId
                 ' and DT/0004 gets the next.
                 f.btnInvoiceUpload.PerformClick()
             End Sub)
        ' first comes from DT/0005, the first tagged row, so DT/0003 must share it and DT/0004
        ' must have first + 1.
        Dim first = CLng(Run("select TransId from SP1GstSumm where GSTvno = 'DT/0005'"))
        Assert.Equal({"P " & first & " ", "P " & first + 1 & " "}, {Status("DT/0003"), Status("DT/0004")})
    End Sub

    <Fact>
    Public Sub StatusViewsGoToExcelReuploadTheTaggedAndDeleteTheValid()
        Run("update Acm set GSTNo = '07BADGSTIN' where code = 106")
        OnUi(Sub()
                 f.rdB2B.Checked = True
                 f.btnUpload.PerformClick()
                 f.rdSaleStatus.Checked = True
                 Assert.True(f.gbGetSaleInvoice.Visible)
                 Assert.Equal({"DT/0006"}, Listed(f.grid_SaleInvoice))
                 ' The Reason column shows the UploadMsg stored for the failed invoice.
                 Assert.Equal("customergstin is not a valid GSTIN", f.grid_SaleInvoice.Item("Reason", 0).Value)
                 Assert.Equal("30049099", f.grid_InvalidSaleInvSummary.Item("hsnsac", 0).Value)
                 f.btnExcel.PerformClick()
                 Assert.Equal("C106,New Life Pharmacy,07,07BADGSTIN,DT/0006,25/11/2026,8960.00,customergstin is not a valid GSTIN", Sheets()(1))
                 ' Nothing is tagged, so this click only raises the warning box asserted below.
                 f.btnInvoiceUpload.PerformClick()
             End Sub)
        Assert.Equal({"Please Tag Atleast One Invoice."}, Messages)
        ' Account 106 gets a GSTIN that is not rejected, so the reupload of DT/0006 that follows
        ' passes.
        Run("update Acm set GSTNo = '07AAGPN2468Q1Z1' where code = 106")
        OnUi(Sub()
                 f.rdB2C.Checked = True : f.rdSaleStatus.Checked = True
                 ' Tag All tags every row of the status grid, so the next click sends them all.
                 f.chkTagAll.Checked = True
                 f.btnInvoiceUpload.PerformClick()
                 ' The Valid view lists the passed invoices and shows the delete button.
                 f.RdValid.Checked = True
                 Assert.Equal({"DT/0001", "DT/0002", "DT/0006"}, Listed(f.grid_SaleInvoice))
                 Assert.True(f.btnInvoiceDel.Visible)
                 f.grid_SaleInvoice.Item("Tag", 0).Value = True
                 ' Deleting the tagged DT/0001 resets it to the never-sent value " 0 ", which is
                 ' checked below.
                 f.btnInvoiceDel.PerformClick()
             End Sub)
        Assert.Equal(" 0 ", Status("DT/0001"))
        Assert.StartsWith("P ", Status("DT/0002"))
        ' DT/0006 was sent again in a later run than DT/0002, so the two TransIds differ.
        Assert.NotEqual(Run("select TransId from SP1GstSumm where GSTvno = 'DT/0002'"), Run("select TransId from SP1GstSumm where GSTvno = 'DT/0006'"))
    End Sub

    <Fact>
    Public Sub WritesTheListsToExcel()
        OnUi(Sub()
                 f.rdB2C.Checked = True
                 f.btnCreateExcel.PerformClick()
                 Dim f1 = Sheets()
                 ' The B2C export writes one file of five lines: the header and the listed
                 ' invoices.
                 Assert.Equal(5, f1.Length)
                 Assert.StartsWith(",Anita Chemist,DT/0003,08-11-2026,,4200.00,07,07,0", f1(1))
                 f.btnFormat2.PerformClick()
                 Assert.Contains(Sheets(), Function(l) l.StartsWith("10-11-2026,DT/0004,City Care Clinic,336000"))
                 f.rdCdnView.Checked = True
                 f.btnCreateExcel.PerformClick()
                 Assert.StartsWith("06AACCG4321M1ZP,Gupta Pharma Distributors,Debit,DN/0001,22-11-2026,2240.00,Correction in Invoice,B2B,DT/0002", Sheets()(2))
                 f.btnFormat3.PerformClick()
                 ' Format 3 writes one line per HSN code with the quantity, taxable amount and the
                 ' rates and amounts of each tax.
                 Assert.Contains("24-11-2026,SR/0001,Anita Chemist,,30039090,525.00,500.00,2.50,12.50,2.50,12.50,0.00,0.00", Sheets())
             End Sub)
        ' Setting Status to 'C' must leave DT/0005 out of the Format 3 export, while DT/0003 stays
        ' in it.
        Run("update Salepurchase1 set Status = 'C' where GSTvno = 'DT/0005'")
        OnUi(Sub()
                 f.rdB2C.Checked = True
                 f.btnFormat3.PerformClick()
             End Sub)
        Dim f3 = Sheets()
        Assert.Contains(f3, Function(l) l.Contains(",DT/0003,"))
        Assert.DoesNotContain(f3, Function(l) l.Contains(",DT/0005,"))
    End Sub

    <Fact>
    Public Sub F3SetsTheOriginalInvoiceOfANote()
        OnUi(Sub()
                 f.rdCdnView.Checked = True
                 ' F3 on a note opens the reference panel and disables month input until the
                 ' reference is updated.
                 Key(Keys.F3)
                 Assert.True(f.FraUpdateRef.Visible)
                 Assert.False(f.gBMonthInput.Enabled)
                 f.TxtInvoiceRef.Text = "DT/0007"
                 f.DTFromRef.Value = #11/30/2026#
                 f.btnUpdateRef.PerformClick()
                 Assert.False(f.FraUpdateRef.Visible)
                 Assert.Equal("DT/0007", f.GridInvoice.Item("RefGstVno", 0).Value)
             End Sub)
        ' The update writes the referenced invoice's vtype and vno, S1 and 7 for DT/0007, into the
        ' note's mRef columns.
        Assert.Equal("S1 7", CStr(Run("select mRefVtype + ' ' + convert(varchar(10), mRefVno) from Salepurchase1 where GSTvno = 'SR/0001'")))
    End Sub

    <Fact>
    Public Sub ANoteWithoutItsOriginalInvoiceFails()
        ' With all three reference fields of CN/0001 cleared, the note fails without being sent,
        ' so its TransId stays 0.
        Run("update Salepurchase1 set mRefVdt = null, mRefVtype = '', mRefVno = 0 where GSTvno = 'CN/0001'")
        OnUi(Sub()
                 f.rdCdnView.Checked = True
                 f.btnUpload.PerformClick()
             End Sub)
        Assert.Equal("F 0 Invoice Reff Mandatory", Status("CN/0001"))
        ' DN/0001 still passes in the same upload, so one failing note does not stop the others.
        Assert.StartsWith("P ", Status("DN/0001"))
    End Sub

    <Fact>
    Public Sub ExitClosesThePanelFirstThenTheFormAndKeepsTheHsnDigits()
        OnUi(Sub()
                 f.cmbHSN.SelectedItem = "2"
                 f.rdCdnStatus.Checked = True
                 ' The first Exit only hides the status panel; the form stays open after the
                 ' second click and is hidden only by the third.
                 f.btnExit.PerformClick()
                 Assert.False(f.gbGetSaleInvoice.Visible)
                 f.btnExit.PerformClick()
                 Assert.True(f.Visible)
                 f.btnExit.PerformClick()
                 Assert.False(f.Visible)
             End Sub)
        ' The HSN choice is saved when the screen closes, and the stored value is "1", not the
        ' item text "2".
        Assert.Equal("1", CStr(Run("select DValue from Defaults where FormName = 'frmGSTR' and Taxt = 'cmbHSN'")))
    End Sub
End Class
