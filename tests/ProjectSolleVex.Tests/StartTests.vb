' SolleVex start: the main screen, registration and the updater.
Public Class StartTests
    Inherits SolleVexTest
    ''' <summary>
    ''' The base is built unregistered, so the GSTR1 menu starts out refusing to open until
    ''' registration happens.
    ''' </summary>
    Public Sub New()
        MyBase.New(registered:=False)
    End Sub

    <Fact>
    Public Sub StartShowsTheCompanyAndRemovesTheDuplicatedHSN()
        Assert.Empty(Messages)
        OnUi(Sub() Assert.Equal("SOLLEVEX PHARMA DISTRIBUTORS (PUNE)  -  Fin Year : 01-04-2026  To : 31-03-2027", Forms.MainScreen.Text))
        Assert.Equal("3", Scalar("select code from master where slcd = 'HC' and altercode = '30049099' and cgst = 6"))
        Assert.Equal("6", Scalar("select count(*) from master where slcd = 'HC'"))
        ' Clearing the branch and then reopening the main screen checks that the caption is
        ' rebuilt on each Show, dropping the parenthesised suffix.
        Exec("update control set branch = null")
        OnUi(Sub()
                 Forms.MainScreen.Close()
                 Forms.MainScreen.Show()
                 Assert.Equal("SOLLEVEX PHARMA DISTRIBUTORS  -  Fin Year : 01-04-2026  To : 31-03-2027", Forms.MainScreen.Text)
             End Sub)
        Assert.Empty(Messages)
    End Sub

    Private Sub Register(lPassword As String)
        ' The handler is set up before the menu click that opens the registration form. If Save
        ' refuses and leaves the form visible, Exit closes it so the test does not hang.
        WhenOpen(Of frmGSTRRegistration)(Sub(f)
                                             f.txtUserID.Text = "user@example.com" : f.txtPassword.Text = lPassword
                                             f.btnSave.PerformClick()
                                             If f.Visible Then f.btnExit.PerformClick()
                                         End Sub)
        OnUi(Sub() Forms.MainScreen.REGISTRATIONToolStripMenuItem.PerformClick())
        ' GSTR1 is clicked only after registration, so it shows whether the saved settings unlock
        ' it.
        OnUi(Sub() Forms.MainScreen.MenuItemGSTR1.PerformClick())
    End Sub

    <Fact>
    Public Sub RegisteringOpensTheGSTR1Menu()
        OnUi(Sub() Forms.MainScreen.MenuItemGSTR1.PerformClick())
        Assert.Equal({"Kindly do the Registraion to upload GSTR1 !!!"}, Messages)
        Register("secret")
        ' A successful registration adds no message, so only the earlier prompt remains.
        Assert.Single(Messages)
        ' Scalar joins the two selected columns with a bar.
        Assert.Equal("user@example.com|secret", Scalar("select UserID, Pword from tpsettings where TPName = 'KARVY'"))
        OnUi(Sub() Assert.True(Forms.frmGSTR.Visible))
    End Sub

    <Fact>
    Public Sub AnEmptyPasswordIsRefusedAndGSTR1StaysShut()
        Register("")
        ' The empty password is rejected first, and then GSTR1 still asks for registration.
        Assert.Equal({"Kindly enter the User ID and Password !!!", "Kindly do the Registraion to upload GSTR1 !!!"}, Messages)
        OnUi(Sub() Assert.Empty(Application.OpenForms.OfType(Of frmGSTR)))
    End Sub

    <Fact>
    Public Sub DownloadLatestVersionStartsTheUpdaterWithItsArgument()
        Dim log = IO.Path.Combine(Application.StartupPath, "DorreTraDwdNewVer.log")
        IO.File.Delete(log)
        OnUi(Sub() Forms.MainScreen.DownloadNewVersionToolStripMenuItem.PerformClick())
        Assert.Empty(Messages)
        ' The updater runs outside the test, so this polls up to 100 times at 100 ms, about ten
        ' seconds, for its log.
        For i = 1 To 100
            If IO.File.Exists(log) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.StartsWith("DorreTraGSTRGartaRix" & vbTab, IO.File.ReadAllText(log))
    End Sub
End Class
