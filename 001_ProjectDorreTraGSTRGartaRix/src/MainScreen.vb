' The application's main window. On load it makes sure a server-details file exists, opens the
' shared db connection, shows the day and date in the status bar and titles the window from the
' control table. It then adds any missing columns to SP1GstSumm and tpsettings before
' GetUserIdPass and RemoveDuplicateHSN run. Menu handlers open the GSTR1, GSTR2 and e-way bill
' forms, but only when the matching global user ID and password are both non-empty. Closing the
' form closes db if it is open.
Imports System.Data.SqlClient
Public Class MainScreen

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' The Exit button's Me.Close also raises this event, so every close of this form goes through
    ''' this check.
    ''' </summary>
    Private Sub MainScreen_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If db.State = ConnectionState.Open Then
            db.Close()
        End If
    End Sub

    Private Sub MenuItemGSTR1_Click(sender As Object, e As EventArgs) Handles MenuItemGSTR1.Click
        ' If either the user ID or the password is empty, a warning is shown and GSTR1 does not
        ' open.
        If gUserID = "" Or gPassword = "" Then
            MessageBox.Show("Kindly do the Registraion to upload GSTR1 !!!", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        Showform(frmGSTR, Me)
    End Sub

    Private Sub MenuItemGSTR2_Click(sender As Object, e As EventArgs) Handles MenuItemGSTR2.Click
        If gUserID = "" Or gPassword = "" Then
            MessageBox.Show("Kindly do the Registraion to upload GSTR2 !!!", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        Showform(frmGSTR2, Me)
    End Sub

    Private Sub MainScreen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dr As SqlDataReader = Nothing
        Try
            If Not IO.File.Exists(Application.StartupPath & "\ServerDetail.txt") Then
                ' This loop shows the ServerDetails dialog again and again until the file exists,
                ' so loading cannot go on without it.
                Do While Not IO.File.Exists(Application.StartupPath & "\ServerDetail.txt")
                    ServerDetails.ShowDialog()
                Loop

            End If
            If db.State = ConnectionState.Closed Then
                ' If Connect fails, End stops the whole application at once, after the message.
                If Connect() = True Then
                Else
                    MessageBox.Show("No Database Connectivity !!! Try later !")
                    End
                End If
            End If

            'BOTTOM DISPLAY OF DATE/DAY/TIME PART
            stsDay.Text = WeekdayName(Weekday(Date.Now.Date), False, FirstDayOfWeek.Sunday)  'THIS WILL BRING DAY
            ' The date shows the full month name, a two-digit day and a four-digit year.
            stsDateTime.Text = Date.Now.ToString("MMMM dd, yyyy")

            dr = gda.GetRecords("select Compname1,fyearfrom,fyearto,branch from control")
            If dr.HasRows Then
                dr.Read()
                ' Only the first control row is used. For example, with branch empty the title is
                ' the company name followed by "  -  Fin Year : " and the years; with branch
                ' North, " (North)" follows the company name.
                Me.Text = dr("compname1") & IIf(dr("branch").ToString() = "", "", " (" & dr("branch") & ")") & "  -  Fin Year : " & dr("fyearfrom") & "  To : " & dr("fyearto")
            End If
            dr.Close()
            ' Each of these three checks asks INFORMATION_SCHEMA for one column. When no row comes
            ' back, the reader is closed and ALTER TABLE adds the column, with a default of '' so
            ' existing rows satisfy NOT NULL.
            dr = gda.GetRecords("SELECT column_name FROM INFORMATION_SCHEMA.COLUMNS WHERE table_name = 'SP1GstSumm' AND column_name in ('IDResult')")
            If dr.HasRows Then
            Else
                dr.Close()
                gda.InsertUpdateDeleteRecord("alter table SP1GstSumm add IDResult nvarchar(1) not null default ''", 0)
            End If
            dr.Close()
            dr = gda.GetRecords("SELECT column_name FROM INFORMATION_SCHEMA.COLUMNS WHERE table_name = 'SP1GstSumm' AND column_name in ('UploadMsg')")
            If dr.HasRows Then
            Else
                dr.Close()
                gda.InsertUpdateDeleteRecord("alter table SP1GstSumm add UploadMsg nvarchar(250) not null default ''", 0)
            End If
            dr.Close()

            dr = gda.GetRecords("SELECT column_name FROM INFORMATION_SCHEMA.COLUMNS WHERE table_name = 'tpsettings' AND column_name in ('group_org')")
            If dr.HasRows Then
            Else
                dr.Close()
                gda.InsertUpdateDeleteRecord("alter table tpsettings add Group_Org nvarchar(50) not null default ''", 0)
            End If
            dr.Close()


            '*********GSTR 1
            GetUserIdPass()
            RemoveDuplicateHSN()


        Catch ex As Exception
            ' On any failure the reader is closed and the error is shown, but the form stays open.
            If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub REGISTRATIONToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles REGISTRATIONToolStripMenuItem.Click
        frmGSTRRegistration.ShowDialog()
    End Sub

    Private Sub DownloadNewVersionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DownloadNewVersionToolStripMenuItem.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim lAppPath As String
            Dim lProcObj As Process
            lProcObj = New Process
            lAppPath = Application.StartupPath
            ' The updater is expected beside the application executable and gets this program's
            ' name as its argument; a start failure is reported and the cursor is reset either
            ' way.
            lProcObj.StartInfo.FileName = lAppPath & "\DorreTraDwdNewVer.exe"
            lProcObj.StartInfo.Arguments = "DorreTraGSTRGartaRix"
            lProcObj.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            lProcObj.Start()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Excelsior", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MenuItemEWAYBills_Click(sender As Object, e As EventArgs) Handles MenuItemEWAYBills.Click
        ' E-way bills are checked against their own credentials, not the GSTR ones.
        If gEWAYUserID = "" Or gEWAYPassword = "" Then
            MessageBox.Show("Kindly do the Registration to upload EWAYBILLS !!!", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        Else
            Showform(frmEWAYBILLS, Me)
        End If
    End Sub
End Class
