''' <summary>
''' Holds the connection, settings and small helpers that every form shares. Connect reads the
''' server details from a text file beside the exe and opens the one shared SqlConnection db.
''' PickDefaults, UpdateDefaults and RunSql each call Connect again whenever they find db closed, so
''' forms may close it freely between uses. GetUserIdPass fills the global credentials and batch
''' size from tpsettings, and until it runs those globals keep their initial values. Text files for
''' errors and details go into folders under the application directory, one file per name,
''' overwritten on each write.
''' </summary>
Module Module1
#Region "Declaration"

    ''' <summary>
    ''' Two-digit day, the culture's abbreviated month name and a four-digit year, separated by
    ''' dashes.
    ''' </summary>
    Public Const DateFormat As String = "dd-MMM-yyyy"

    ''' <summary>
    ''' Shared DataAccess instance through which this module and the forms run readers and update
    ''' statements.
    ''' </summary>
    Public gda As New DataAccess
    Public gServerName, gDBaseName, gServerUserID, gServerUserPWD, gBranchCode As String
    ''' <summary>
    ''' Starts at 2000 and is replaced by the Interval column of the tpsettings row when
    ''' GetUserIdPass finds that row.
    ''' </summary>
    Public gBatch As Integer = 2000
    Public gEWAYBatch As Integer = 2000
    ''' <summary>
    ''' The single connection opened by Connect and used by RunSql, PickDefaults and UpdateDefaults;
    ''' forms close it, and those helpers reopen it when they find it closed.
    ''' </summary>
    Public db As New SqlClient.SqlConnection

    Public gUserID, gPassword As String
    Public gToken, gOrgName As String
    Public gEWAYToken, gEWAYUserID, gEWAYPassword, gEWAYUrl, gDomain As String
    Public gGSTNo, gBranch As String
#End Region

    ''' <summary>
    ''' ServerDetail.txt beside the exe holds one value a line: server, database, user id, password.
    ''' </summary>
    Function Connect() As Boolean
        Try
            Dim lLines() As String = IO.File.ReadAllLines(Application.StartupPath & "\ServerDetail.txt")
            ' Growing the array to four entries lets a file with fewer lines still be read: the
            ' missing entries are Nothing, and Trim turns Nothing into empty text, while lines
            ' past the fourth are dropped.
            ReDim Preserve lLines(3)
            gServerName = Trim(lLines(0)) : gDBaseName = Trim(lLines(1))
            ' The password alone is not trimmed, so spaces at its ends are kept.
            gServerUserID = Trim(lLines(2)) : gServerUserPWD = lLines(3)
            db.ConnectionString = "Data Source=" & gServerName & ";Initial Catalog=" & gDBaseName & ";User ID=" & gServerUserID & ";Password=" & gServerUserPWD
            db.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Sub Showform(ByRef lForm As Form, ByRef lMDI As Form)
        lForm.MdiParent = lMDI
        ' The child is made 23 pixels narrower and 75 pixels shorter than its MDI parent.
        lForm.Width = lMDI.Width - 23
        lForm.Height = lMDI.Height - 75
        lForm.Show()
    End Sub
    Sub ShowHideMessage(Optional lShow As Boolean = False, Optional lMessage As String = "Generating Data Please wait...")
        If lShow = False Then
            MainScreen.stsMessage.Text = ""
        Else
            MainScreen.stsMessage.Text = lMessage
            MainScreen.stsMessage.ForeColor = Color.White
        End If
        ' DoEvents lets the status text repaint before the caller carries on with long work on the
        ' UI thread.
        Application.DoEvents()
    End Sub
    Sub GetUserIdPass()
        Dim Dr As SqlClient.SqlDataReader
        ' Only the first row for each tpsettings name is read; if there is none, the globals keep
        ' their earlier values.
        Dr = gda.GetRecords("select UserID,Pword,Token,group_org,WebSync,[Interval] from tpsettings where tpname='KARVY'")
        If Dr.HasRows Then
            Dr.Read()
            gUserID = Dr.Item("UserID").ToString
            gPassword = Dr.Item("Pword").ToString
            gToken = Dr.Item("Token").ToString
            gOrgName = Dr.Item("group_org").ToString
            gDomain = Dr.Item("WebSync").ToString
            gBatch = Dr.Item("Interval").ToString
        End If
        Dr.Close()
        Dr = gda.GetRecords("select UserID,Pword,Token,WebSync from tpsettings where tpname='EWAYBILL'")
        If Dr.HasRows Then
            Dr.Read()
            gEWAYUserID = Dr.Item("UserID").ToString
            gEWAYPassword = Dr.Item("Pword").ToString
            gEWAYToken = Dr.Item("Token").ToString
            gEWAYUrl = Dr.Item("WebSync").ToString
        End If
        Dr.Close()
    End Sub
    Sub RemoveDuplicateHSN()
        Dim rst As SqlClient.SqlDataReader
        Dim lDuplicate As Boolean
        ' Groups HC masters by the three tax rates, altercode and name; a group with more than one
        ' row is a duplicate set.
        rst = gda.GetRecords("select count(*),cgst,sgst,igst,altercode,name from master where slcd = 'HC' group by cgst,sgst,igst,altercode,name having count(*) > 1")
        lDuplicate = rst.HasRows
        rst.Close()
        ' The first code of each group stays; only its copies go.
        If lDuplicate Then
            ' For example, if codes 7, 12 and 30 share the same rates, altercode and name,
            ' min(code) keeps 7 and deletes 12 and 30.
            gda.InsertUpdateDeleteRecord("delete from master where slcd = 'HC' and code not in (select min(code) from master where slcd = 'HC' group by cgst,sgst,igst,altercode,name)")
        End If
    End Sub
    ''' <summary>Turns green the grid rows lFirst to lLast of a batch the service has taken; with lTaggedOnly, only the tagged ones.</summary>
    Sub MarkSent(ByVal lGrid As DataGridView, ByVal lFirst As Integer, ByVal lLast As Integer, Optional ByVal lTaggedOnly As Boolean = False)
        For lRow As Integer = lFirst To lLast
            ' OrElse leaves the Tag cell unread when lTaggedOnly is False, so grids without a Tag
            ' column can be marked then; lFirst and lLast are both included.
            If Not lTaggedOnly OrElse lGrid.Item("Tag", lRow).Value = True Then
                lGrid.Rows(lRow).DefaultCellStyle.ForeColor = Color.Green
                lGrid.Rows(lRow).DefaultCellStyle.SelectionForeColor = Color.Green
            End If
        Next
    End Sub
    ''' <summary>Quits an Excel that a failed export started and did not show, without asking to save.</summary>
    Sub QuitExcel(ByVal lExcel As Object)
        ' The Excel object is late-bound, so no Excel types are referenced here; Nothing means no
        ' Excel was started.
        If lExcel IsNot Nothing Then
            lExcel.DisplayAlerts = False
            lExcel.Quit()
        End If
    End Sub
    ' A date in the file name may hold slashes, which would name folders; they become dashes.
    Sub CreateTextFile(ByVal lFileName As String, ByVal lErrMessage As String, Optional lFlag As String = "ErrLog")
        ' lFlag names the subfolder under the application directory, which is created on first
        ' use; WriteAllText replaces the file, so only the last message for each name is kept.
        If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\" & lFlag) Then
            System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\" & lFlag)
        End If
        System.IO.File.WriteAllText(My.Application.Info.DirectoryPath & "\" & lFlag & "\" & lFileName.Replace("/", "-"), lErrMessage)
    End Sub
    Sub CreateTextFile1(ByVal lFileName As String, ByVal lErrMessage As String, Optional lFlag As String = "ErrLog")
        ' CreateDirectory returns quietly when the folder already exists, so no existence check is
        ' needed; the folder is always SaleDetails.
        System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\" & "SaleDetails")
        System.IO.File.WriteAllText(My.Application.Info.DirectoryPath & "\" & "SaleDetails" & "\" & lFileName.Replace("/", "-"), lErrMessage)
    End Sub
    Sub CreateTextFile2(ByVal lFileName As String, ByVal lErrMessage As String, Optional lFlag As String = "ErrLog")
        ' Same as CreateTextFile1, but the folder is always PurchaseDetails.
        System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\" & "PurchaseDetails")
        System.IO.File.WriteAllText(My.Application.Info.DirectoryPath & "\" & "PurchaseDetails" & "\" & lFileName.Replace("/", "-"), lErrMessage)
    End Sub

    ''' <summary>
    ''' Restores a control's saved value from Defaults, keyed by the form's name and the control's
    ''' name.
    ''' </summary>
    Sub PickDefaults(ByVal mFrm As Form, ByVal Txt As Object, Optional ByVal LField As String = "")
        On Error GoTo err1
        Dim rdoRecord As SqlClient.SqlDataReader
        If db.State = ConnectionState.Closed Then Connect()
        Dim cmd As New SqlClient.SqlCommand("select DValue from Defaults where FormName = @FormName and Taxt = @Taxt", db)
        cmd.Parameters.AddWithValue("@FormName", mFrm.Name)
        cmd.Parameters.AddWithValue("@Taxt", CStr(Txt.Name))
        rdoRecord = cmd.ExecuteReader
        If rdoRecord.HasRows = False Then
            rdoRecord.Close()
            ' With no stored row, LField is inserted as the default and the control keeps its
            ' current value, so the stored value takes effect from the next load.
            cmd.CommandText = "insert into Defaults(Formname,Taxt,DValue) values(@FormName,@Taxt,@DValue)"
            cmd.Parameters.AddWithValue("@DValue", LField)
            cmd.ExecuteNonQuery()
            Exit Sub
        Else
            While rdoRecord.Read
                ' The same DValue text becomes a CheckState for a checkbox, an index for a combo
                ' and Text for anything else, each converted by late binding.
                If TypeOf (Txt) Is CheckBox Then
                    Txt.checkstate = rdoRecord.Item("DValue")
                ElseIf TypeOf (Txt) Is ComboBox Then
                    Txt.SelectedIndex = rdoRecord.Item("DValue")
                Else
                    Txt.Text = rdoRecord.Item("DValue")
                End If
            End While
        End If
        rdoRecord.Close()
        Exit Sub
err1:
        ' Any error is shown in a message box and the sub returns without changing the control
        ' further.
        MsgBox(Err.Number & " " & Err.Description)
    End Sub
    ''' <summary>
    ''' Stores a value in the same form that PickDefaults reads back; it only updates, so the row
    ''' has to exist already, which the insert in PickDefaults provides.
    ''' </summary>
    Sub UpdateDefaults(ByVal mFrm As Form, ByVal Txt As Object, Optional ByVal LField As String = "")
        On Error GoTo err1
        If db.State = ConnectionState.Closed Then Connect()
        Dim cmd As New SqlClient.SqlCommand("update Defaults set DValue = @DValue where Formname = @FormName and Taxt = @Taxt", db)
        If TypeOf (Txt) Is ComboBox Then
            cmd.Parameters.AddWithValue("@DValue", CStr(Txt.SelectedIndex))
        Else
            ' CStr of a CheckState gives its number, for example "1" for Checked, which
            ' PickDefaults turns back into a CheckState.
            cmd.Parameters.AddWithValue("@DValue", CStr(If(TypeOf (Txt) Is CheckBox, Txt.checkstate, Txt.text)))
        End If
        cmd.Parameters.AddWithValue("@FormName", mFrm.Name)
        cmd.Parameters.AddWithValue("@Taxt", CStr(Txt.Name))
        cmd.ExecuteNonQuery()
        Exit Sub
err1:
        MsgBox(Err.Number & " " & Err.Description)
    End Sub
    Function CheckForInternetConnection() As Boolean
        Try
            Using client = New Net.WebClient()
                ' Success in opening a well-known public site counts as online; on any failure a
                ' ping to the same host decides instead.
                Using stream = client.OpenRead("http://www.google.com")
                    Return True
                End Using
            End Using
        Catch
            Return CheckInternetPing()
        End Try
    End Function
    Function CheckInternetPing() As Boolean
        Try
            Dim myPing As New System.Net.NetworkInformation.Ping
            Dim host As String = "google.com"
            ' A 32-byte payload (indexes 0 to 31) with a timeout of 1000 ms.
            Dim buffer(31) As Byte
            Dim timeout As Integer = 1000
            Dim pingOptions As New System.Net.NetworkInformation.PingOptions
            ' Send can throw, for example when the host name cannot be resolved; the Catch turns
            ' that into False.
            Dim reply As System.Net.NetworkInformation.PingReply = myPing.Send(host, timeout, buffer, pingOptions)
            Return (reply.Status = Net.NetworkInformation.IPStatus.Success)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs a drop statement; an object that is not there is no error.
    ''' </summary>
    Sub DropIfThere(ByVal lDropSql As String)
        Try
            gda.InsertUpdateDeleteRecord(lDropSql, 0)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs lSql on db with lValues bound in order as @p0, @p1, ...; a select fills the returned table.
    ''' </summary>
    Function RunSql(ByVal lSql As String, ByVal ParamArray lValues() As Object) As DataTable
        Dim dt As New DataTable
        ' Forms close db on exit and reset, so each call reconnects first when it is needed.
        If db.State = ConnectionState.Closed Then Connect()
        Using cmd As New SqlClient.SqlCommand(lSql, db)
            ' 600 seconds, well above the 30-second default of SqlCommand.
            cmd.CommandTimeout = 600
            ' For example, RunSql("... where vno1=@p0", 3) binds @p0 to 3; with five values the
            ' names run from @p0 to @p4.
            For i As Integer = 0 To lValues.Length - 1
                ' Nothing goes as empty text, as it did when such values were joined into the SQL.
                cmd.Parameters.AddWithValue("@p" & i, If(lValues(i), ""))
            Next
            Using da As New SqlClient.SqlDataAdapter(cmd)
                ' Fill runs the command even when it returns no result set, so inserts and
                ' select-into statements execute and leave dt empty.
                da.Fill(dt)
            End Using
        End Using
        Return dt
    End Function

End Module
