' The start of DorreTra: the server dialog, MainScreen_Load on the SQL Server stand-in, and registration.
Public Class StartTests

    ''' <summary>Each test starts on a new database.</summary>
    Public Sub New()
        ' xUnit builds a new instance of the class for each test, so this call gives every test
        ' its own fresh database before anything else runs.
        NewDatabase()
    End Sub

    <Fact>
    Public Sub ServerDialogRefusesEmptyFieldsThenWritesTheFile()
        ' With the detail file gone, showing the main screen is expected to open the ServerDetails
        ' form, which the handler registered on the next line fills in.
        IO.File.Delete(DetailFile)
        ' The first Save has only the server filled and must be refused with the empty-fields
        ' message. The database, user and password are then set, and the second Save is expected
        ' to write all four lines.
        WhenOpen(Of ServerDetails)(Sub(f) f.BeginInvoke(New MethodInvoker(Sub()
                                                                                f.txtServer.Text = Server
                                                                                f.btnSave.PerformClick()
                                                                                f.txtDatabase.Text = Database : f.txtUserID.Text = "sa" : f.txtPassword.Text = "pw"
                                                                                f.btnSave.PerformClick()
                                                                            End Sub)))
        ' WhenOpen must be registered before this call, because the load of the main screen is
        ' what opens the dialog.
        OnUi(Sub() Forms.MainScreen.Show())
        Try
            Assert.Contains("Kindly enter the Server and the Database !!!", Messages)
            ' The file holds one value per line, in the order server, database, user ID, password.
            Assert.Equal({Server, Database, "sa", "pw"}, IO.File.ReadAllLines(DetailFile))
            Assert.Equal(ConnectionState.Open, db.State)
        Finally
            ' The close sits in Finally, so a failed assertion does not leave the main screen open
            ' for the next test.
            OnUi(Sub() Forms.MainScreen.Close())
        End Try
    End Sub

    <Fact>
    Public Sub StartAddsMissingColumnAndRemovesDuplicateHSN()
        ' The table is rebuilt without the Group_Org column, so the start must add that column
        ' itself; the count at the end checks that it did.
        Run("drop table tpsettings")
        Run("create table tpsettings (TPName nvarchar(50), UserID nvarchar(50), Pword nvarchar(50), Token nvarchar(max), WebSync nvarchar(250), [Interval] int)")
        ' Copying the HC row with code 1 as code 9 creates a second row with the same altercode.
        ' The start is expected to leave only one such row, and five HC rows in all.
        Run("insert into master (code, slcd, altercode, name, cgst, sgst, igst) select 9, slcd, altercode, name, cgst, sgst, igst from master where slcd = 'HC' and code = 1")
        ' The shared connection is closed, so the main screen's load has to open it again on the
        ' altered schema.
        db.Close()
        OnUi(Sub() Forms.MainScreen.Show())
        Try
            ' No message may appear: the missing column and the duplicate are handled without
            ' asking the user.
            Assert.Empty(Messages)
            Dim title As String = Nothing
            OnUi(Sub() title = Forms.MainScreen.Text)
            ' The title is expected to join the firm name with the start and end dates of the
            ' financial year read from the database.
            Assert.Equal("Dorre Demo Traders (Delhi)  -  Fin Year : 01-04-2026  To : 31-03-2027", title)
            Assert.Equal(1, CInt(Run("select count(*) from INFORMATION_SCHEMA.COLUMNS where table_name = 'tpsettings' and column_name = 'Group_Org'")))
            Assert.Equal(1, CInt(Run("select count(*) from master where slcd = 'HC' and altercode = '30049099'")))
            Assert.Equal(5, CInt(Run("select count(*) from master where slcd = 'HC'")))
        Finally
            OnUi(Sub() Forms.MainScreen.Close())
        End Try
    End Sub

    ''' <summary>
    ''' The handler is registered before the menu click that opens the form. It fills every field
    ''' and saves, and the asserts show that the typed batch becomes gBatch and the URL becomes
    ''' gEWAYUrl.
    ''' </summary>
    Private Shared Sub Register(lUser As String, lPassword As String)
        ' The clicks are posted, so that the message box a click opens is closed as usual.
        WhenOpen(Of frmGSTRRegistration)(Sub(f) f.BeginInvoke(New MethodInvoker(Sub()
                                                                                      f.txtUserID.Text = lUser : f.txtPassword.Text = lPassword : f.txtBatch.Text = "500"
                                                                                      f.txtEWAYUserID.Text = "ewayuser" : f.txtEWAYPassword.Text = "ewaypw" : f.txtEWAYUrl.Text = "https://ewb.example/api"
                                                                                      f.btnSave.PerformClick()
                                                                                      ' A refused Save leaves the form on screen, so Exit
                                                                                      ' closes it and the next Register call can open a
                                                                                      ' new one.
                                                                                      If f.Visible Then f.btnExit.PerformClick()
                                                                                  End Sub)))
        OnUi(Sub() Forms.MainScreen.REGISTRATIONToolStripMenuItem.PerformClick())
    End Sub

    <Fact>
    Public Sub RegisteringOpensTheGSTR1Menu()
        ' The settings table and the global credentials are cleared, so the program starts out
        ' unregistered.
        Run("delete from tpsettings")
        gUserID = "" : gPassword = ""
        OnUi(Sub() Forms.MainScreen.Show())
        Try
            ' The empty password makes the save fail with the first message, and nothing is
            ' written to tpsettings.
            Register("user@dorre.in", "")
            OnUi(Sub() Forms.MainScreen.MenuItemGSTR1.PerformClick())
            Assert.Equal({"Kindly enter the User ID and Password !!!", "Kindly do the Registraion to upload GSTR1 !!!"}, Messages)
            Assert.Equal(0, CInt(Run("select count(*) from tpsettings")))

            ' With a password the registration is stored, and the GSTR1 menu then opens frmGSTR
            ' instead of refusing.
            Register("user@dorre.in", "secret")
            Assert.Equal(500, gBatch)
            Assert.Equal("https://ewb.example/api", gEWAYUrl)
            Dim opened As Boolean
            ' Visible is read inside the same UI call as the click, so the form is checked right
            ' after the menu opens it.
            OnUi(Sub()
                     Forms.MainScreen.MenuItemGSTR1.PerformClick()
                     opened = Forms.frmGSTR.Visible
                 End Sub)
            Assert.True(opened)
        Finally
            OnUi(Sub() Forms.MainScreen.Close())
        End Try
    End Sub
End Class
