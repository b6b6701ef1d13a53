' The e-way bill screen of DorreTra: its jobs from MainScreen's EWAY BILLS menu on the SQL Server and web stand-ins.
Public Class EWayBillTests

    ''' <summary>Each test starts on a new database with e-way credentials registered.</summary>
    Public Sub New()
        ' Each test starts from the database that NewDatabase builds, and then the EWAYBILL
        ' credentials row is added to tpsettings.
        NewDatabase()
        Run("insert into tpsettings (TPName, UserID, Pword, Token, WebSync) values ('EWAYBILL', 'ewayuser', 'ewaypw', 'ewaytoken', 'https://ewb.example/api')")
    End Sub

    ''' <summary>Opens the screen from the menu and lists November's outward invoices of any amount.</summary>
    Private Shared Function Open() As frmEWAYBILLS
        ' f is assigned inside the lambda, so returning it relies on OnUi having run the lambda to
        ' completion before it returns.
        Dim f As frmEWAYBILLS = Nothing
        OnUi(Sub()
                 Forms.MainScreen.Show()
                 Forms.MainScreen.MenuItemEWAYBills.PerformClick()
                 f = Forms.frmEWAYBILLS
                 ' The dates are set on the instance that the menu click opened through Forms. An
                 ' amount floor of "0" lets every invoice in the range qualify.
                 f.dtpFrom.Value = #11/1/2026# : f.dtpTo.Value = #11/30/2026# : f.txtBillAmt.Text = "0"
                 f.rdOutward.Checked = True
             End Sub)
        Return f
    End Function

    ''' <summary>
    ''' The invoice numbers come back in grid order. OfType(Of String) drops any row whose invoiceNo
    ''' cell is not a string, such as an empty value.
    ''' </summary>
    Private Shared Function Listed(f As frmEWAYBILLS) As String()
        Return f.GridInv.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("invoiceNo").Value).OfType(Of String).ToArray()
    End Function

    ''' <summary>Tags the listed invoices, opens the settings panel and saves it with a transporter (answering Yes).</summary>
    Private Shared Sub Save(f As frmEWAYBILLS, ParamArray invoices As String())
        OnUi(Sub()
                 For Each r As DataGridViewRow In f.GridInv.Rows
                     ' Every row is written, so listed invoices become True and all others False,
                     ' which clears earlier tags. A row with no invoice number gets False.
                     r.Cells("Tag").Value = invoices.Contains(TryCast(r.Cells("invoiceNo").Value, String))
                 Next
                 f.btnUpload.PerformClick()
                 ' The transporter is filled by setting mTransCode and the text boxes directly,
                 ' not through the code box's Enter handling.
                 f.mTransCode = 1 : f.txtTransCode.Text = "T01" : f.txtTransName.Text = "SPEED ROADWAYS"
                 f.txtTransId.Text = "07AAGCS1111B1Z4" : f.txtTransDocNo.Text = "5513" : f.txtVehicleNo.Text = "DL1LAB1234"
                 ' Yes is queued before the save click, so the confirmation asked during the save
                 ' receives it.
                 Answers.Enqueue(DialogResult.Yes)
                 f.btnSave.PerformClick()
             End Sub)
    End Sub

    <Fact>
    Public Sub ListsFindsAndTagsThePendingInvoices()
        Dim f = Open()
        Try
            ' The expected order is the grid's own order, not numeric order. DT/0002 never
            ' appears, and DT/0008 joins only once the range reaches December.
            Assert.Equal({"DT/0001", "DT/0005", "DT/0003", "DT/0004", "DT/0007", "DT/0006"}, Listed(f))
            OnUi(Sub()
                     ' Finding "C103" selects grid row 2, which is DT/0003. The second find,
                     ' "NOBODY", produces the single message " Not Found", leading space included.
                     f.gbFind.Visible = True : f.txtFind.Text = "C103" : f.btnFindOk.PerformClick()
                     Assert.Equal(2, f.GridInv.CurrentRow.Index)
                     f.gbFind.Visible = True : f.txtFind.Text = "NOBODY" : f.btnFindOk.PerformClick()
                     ' Tag All marks all six listed rows, which the count below confirms.
                     f.chkTagAll.Checked = True
                 End Sub)
            Assert.Equal({" Not Found"}, Messages)
            Assert.Equal(6, f.GridInv.Rows.Cast(Of DataGridViewRow).Count(Function(r) True.Equals(r.Cells("Tag").Value)))
            OnUi(Sub()
                     ' The "R" filter narrows the November list to DT/0001 and DT/0006.
                     f.txtRegUnreg.Text = "R"
                     f.btnOk.PerformClick()
                 End Sub)
            Assert.Equal({"DT/0001", "DT/0006"}, Listed(f))
            ' Voucher S1 number 1 is moved to 1 December in both the summary and the detail table.
            ' After To is widened to 31 December with "R" still set, it follows DT/0006 and is
            ' joined by DT/0008.
            Run("update SP1GstSumm set vdt = '01-Dec-2026' where vtype = 'S1' and vno = 1")
            Run("update Salepurchase1 set vdt = '01-Dec-2026' where vtyp = 'S1' and vno = 1")
            OnUi(Sub()
                     f.dtpTo.Value = #12/31/2026#
                     f.btnOk.PerformClick()
                 End Sub)
            Assert.Equal({"DT/0006", "DT/0001", "DT/0008"}, Listed(f))
        Finally
            ' MainScreen is closed even when an assertion fails, so the screen is not left open.
            OnUi(Sub() Forms.MainScreen.Close())
        End Try
    End Sub

    <Fact>
    Public Sub UploadFillsTheSettingsFromControlAndDirections()
        Dim f = Open()
        Try
            OnUi(Sub()
                     ' Only the first row, DT/0001, is tagged before the settings panel opens in
                     ' online mode.
                     f.GridInv.Rows(0).Cells("Tag").Value = True
                     f.rdOnline.Checked = True
                     f.btnUpload.PerformClick()
                 End Sub)
            Assert.True(f.gbEwaySettings.Visible)
            Assert.Equal({"Dorre Demo Traders", "07AABCD1234E1ZA", "Delhi", "Outward", "Road"}, {f.txtPartyName.Text, f.txtGSTIN.Text, f.cmbState.Text, f.cmbSupplyType.Text, f.cmbTransMode.Text})
            ' From the company's PIN 110024 to C101's 110005.
            Assert.Equal("7.6", f.txtDistance.Text)
            ' Enter in a box other than the transporter code moves on; it does not look up the code.
            OnUi(Sub()
                     f.txtTransCode.Text = "ZZ"
                     ' The private handler is called through reflection with txtPartyName as the
                     ' sender. The "ZZ" code is therefore not looked up, and no message is raised.
                     GetType(frmEWAYBILLS).GetMethod("txtTransCode_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.txtPartyName, New KeyEventArgs(Keys.Enter)})
                 End Sub)
            Assert.Empty(Messages)
        Finally
            OnUi(Sub() Forms.MainScreen.Close())
        End Try
    End Sub

    <Fact>
    Public Sub SaveOfflineWritesOneFilePerTaggedInvoice()
        ' A fresh GUID folder ensures that only this run's files are counted.
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "eway-json-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Dim f = Open()
        Try
            OnUi(Sub() f.txtFolderPath.Text = folder)
            Save(f, "DT/0001", "DT/0004")
            ' Each file holds its bill as the first element of billLists. Sorting by docNo makes
            ' the checks independent of the order in which files are listed.
            Dim bills = IO.Directory.GetFiles(folder).Select(Function(p) Newtonsoft.Json.Linq.JObject.Parse(IO.File.ReadAllText(p))("billLists")(0)).OrderBy(Function(b) CStr(b("docNo"))).ToList()
            Assert.Equal({"DT/0001", "DT/0004"}, bills.Select(Function(b) CStr(b("docNo"))))
            ' The HSN codes of DT/0001 are sorted descending, so the order of items in the file
            ' does not matter.
            Assert.Equal({"30069200", "30049099"}, bills(0)("itemList").Select(Function(i) CStr(i("hsnCode"))).OrderByDescending(Function(h) h))
            Assert.Equal("SPEED ROADWAYS", CStr(bills(1)("transporterName")))
        Finally
            OnUi(Sub() Forms.MainScreen.Close())
        End Try
    End Sub

    <Fact>
    Public Sub SaveOnlineStoresTheAnswersAndTheBillsLeaveTheList()
        Dim f = Open()
        Try
            OnUi(Sub() f.rdOnline.Checked = True)
            Save(f, "DT/0001", "DT/0007")
            ' DT/0001 is stored with IdResult "P", while DT/0007's result and message mention PIN.
            Assert.Equal("P", Run("select IdResult from eWayBillDet where DocNo = 'DT/0001'"))
            Assert.Contains("PIN", CStr(Run("select IdResult + ' ' + UploadMsg from eWayBillDet where DocNo = 'DT/0007'")))
            Assert.Equal("SPEED ROADWAYS", Run("select TransName from eWayBillSumm where TrnNo = 2"))
            ' After the reload, both saved invoices are gone and the other four keep their earlier
            ' order.
            OnUi(Sub() f.btnOk.PerformClick())
            Assert.Equal({"DT/0005", "DT/0003", "DT/0004", "DT/0006"}, Listed(f))
        Finally
            OnUi(Sub() Forms.MainScreen.Close())
        End Try
    End Sub

    <Fact>
    Public Sub ExcelExportsTheListAndExitSavesTheDefaults()
        ' The Excel folder is removed first, so Single() sees only the file this test creates.
        Dim excel = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Excel")
        If IO.Directory.Exists(excel) Then IO.Directory.Delete(excel, True)
        Dim f = Open()
        Try
            OnUi(Sub()
                     ' The "U" filter and a single-day range of 8 November make up the list that
                     ' is exported.
                     f.txtRegUnreg.Text = "U" : f.dtpFrom.Value = #11/8/2026# : f.dtpTo.Value = #11/8/2026# : f.btnOk.PerformClick()
                     f.btnCreateExcel.PerformClick()
                     ' Exit is clicked twice. After that the form is hidden, and txtRegUnreg's "U"
                     ' is stored in Defaults under frmEWAYBILLS.
                     f.btnExit.PerformClick()
                     f.btnExit.PerformClick()
                 End Sub)
            Assert.Contains("DT/0003", IO.File.ReadAllText(IO.Directory.GetFiles(excel).Single()))
            Assert.False(f.Visible)
            Assert.Equal("U", Run("select DValue from Defaults where FormName = 'frmEWAYBILLS' and Taxt = 'txtRegUnreg'"))
        Finally
            OnUi(Sub() Forms.MainScreen.Close())
        End Try
    End Sub
End Class
