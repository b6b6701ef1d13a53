' Main window of the application. On load it opens the connection if needed, shows the date and a
' title from the control table, and adds a missing table or columns to the schema. It then calls
' GetUserIdPass and RemoveDuplicateHSN. The GSTR1 and GSTR2 menu items open their forms only when
' gUserID and gPassword are both non-empty. Closing the window calls DropProcedure before the
' connection is closed.
Imports System.Data.OleDb
Public Class MainScreen

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
    Private Sub MainScreen_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' DropProcedure is called before the state check and Close, so it runs while the
        ' connection may still be open.
        Call DropProcedure()
        If db.State = ConnectionState.Open Then
            db.Close()
        End If
    End Sub
    Private Sub MenuItemGSTR1_Click(sender As Object, e As EventArgs) Handles MenuItemGSTR1.Click

        ' Or evaluates both sides, and either empty value blocks the form. The user is pointed to
        ' the registration menu instead.
        If gUserID = "" Or gPassword = "" Then
            MessageBox.Show("Kindly do the Registraion to upload GSTR1 !!!", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        Call Showform(frmGSTR, Me)

    End Sub
    Private Sub MenuItemGSTR2_Click(sender As Object, e As EventArgs) Handles MenuItemGSTR2.Click

        If gUserID = "" Or gPassword = "" Then
            MessageBox.Show("Kindly do the Registraion to upload GSTR2 !!!", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        Call Showform(frmGSTR2, Me)

    End Sub
    Private Sub MainScreen_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim str As String = String.Empty
        Dim dr As OleDbDataReader = Nothing
        Dim dtdup As DataTable
        Try
            ' Connect is attempted only when the state is Closed. If it fails, End terminates the
            ' whole application after the message.
            If db.State = ConnectionState.Closed Then
                If Connect() Then

                Else
                    MessageBox.Show("No Database Connectivity !!! Try later !")
                    End
                End If
            End If
            stsDay.Text = WeekdayName(Microsoft.VisualBasic.Weekday(Date.Now.Date), False, FirstDayOfWeek.System)
            stsDateTime.Text = Date.Now.ToLongDateString

            ' Only the first control row is read. With branch empty the title is "X  -  Fin Year :
            ' a  To : b". A non-empty branch B gives "X (B)  -  Fin Year : a  To : b".
            dr = gda.GetRecords("select Compname1,fyearfrom,fyearto,branch from control")
            If dr.HasRows Then
                dr.Read()
                Me.Text = dr("compname1") & IIf(dr("branch").ToString() = "", "", " (" & dr("branch") & ")") & "  -  Fin Year : " & dr("fyearfrom") & "  To : " & dr("fyearto")
            End If
            dr.Close()

            ' Any error from CREATE TABLE, such as the table already existing, is swallowed so
            ' that loading continues.
            str = "CREATE TABLE TPSettings ( [TPName] Text(50), [StoreID] Text(50), [UserID] Text(50), [Pword] Text(50), [Interval] Integer, [Token] Text(50), [LiveOffline] CHAR(1), [Group_Org] Text(50), [MapBy] Text(10) ) "
            Try
                gda.InsertUpdateDeleteRecord(str)
            Catch ex As Exception

            End Try
            ' Each check adds a column only when Columns.Contains reports it missing, so repeated
            ' loads leave an already updated schema alone.
            dtdup = New DataTable
            dtdup = gda.GetDataTable("select top 1 * from SP1GstSumm ")
            If dtdup.Columns.Contains("IDResult") <> True Then
                gda.InsertUpdateDeleteRecord("alter table SP1GstSumm add IDResult text(1) not null")
            End If
            dtdup.Dispose()
            dtdup = gda.GetDataTable("select top 1 * from SP1GstSumm ")
            If dtdup.Columns.Contains("UploadMsg") <> True Then
                gda.InsertUpdateDeleteRecord("alter table SP1GstSumm add UploadMsg text(250) not null")
            End If
            dtdup.Dispose()
            dtdup = gda.GetDataTable("select * from tpsettings")
            If dtdup.Columns.Contains("Group_Org") <> True Then
                gda.InsertUpdateDeleteRecord("alter table tpsettings add Group_Org text(50) not null")
            End If
            dtdup.Dispose()

            ' These two calls are reached only if every earlier step succeeded; any exception
            ' jumps to the Catch.
            GetUserIdPass()
            RemoveDuplicateHSN()
        Catch ex As Exception
            If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
            MessageBox.Show(ex.Message)
        End Try

    End Sub


    Private Sub REGISTRATIONToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles REGISTRATIONToolStripMenuItem.Click
        frmGSTRRegistration.ShowDialog()
    End Sub

    Private Sub DownloadNewVersionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DownloadNewVersionToolStripMenuItem.Click
        ' The cursor is reset after the Try/Catch, so it is restored whether or not the launch
        ' fails.
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim Controlpath As String
            Dim Newvar As Process
            Newvar = New System.Diagnostics.Process
            Controlpath = System.Windows.Forms.Application.StartupPath
            ' The launcher must sit in the startup folder. The fixed argument string is passed to
            ' it unchanged.
            Newvar.StartInfo.FileName = Controlpath & "\DorreTraDwdNewVer.exe"
            Newvar.StartInfo.Arguments = "DorreTraGSTRGartaRix"
            Newvar.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            Newvar.Start()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Excelsior", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Me.Cursor = Cursors.Default
    End Sub
End Class
