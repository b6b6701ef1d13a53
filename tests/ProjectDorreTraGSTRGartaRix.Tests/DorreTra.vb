' Shared setup of the DorreTra tests: the SQL Server and web stand-ins for the whole run, and a new database made
' from the sample rows for each test.
Friend Module DorreTra

    Private sql As SqlServerStandIn.TdsServer
    Private dbNo As Integer
    Friend Server, Database As String

    ''' <summary>The default instances; they belong to the thread that uses them, so use them inside OnUi.</summary>
    Friend ReadOnly Property Forms As ProjectDorreTraGSTRGartaRix.My.MyProject.MyForms
        Get
            Return ProjectDorreTraGSTRGartaRix.My.MyProject.Forms
        End Get
    End Property

    Friend ReadOnly Property DetailFile As String
        Get
            Return IO.Path.Combine(Application.StartupPath, "ServerDetail.txt")
        End Get
    End Property

    ''' <summary>Points ServerDetail.txt at a new database and closes the connection the last test left open.</summary>
    Friend Sub NewDatabase()
        If sql Is Nothing Then
            Dim port = FreePort()
            sql = New SqlServerStandIn.TdsServer(port, IO.Path.Combine(IO.Path.GetTempPath(), "dorre-tests-" & port))
            sql.Start()
            StartWeb()
            Server = "127.0.0.1," & port
        End If
        dbNo += 1
        Database = "TEST" & dbNo
        IO.File.WriteAllLines(DetailFile, {Server, Database, "sa", "any"})
        If db.State = ConnectionState.Open Then db.Close()
        Messages.Clear()
        Answers.Clear()
    End Sub

    ''' <summary>The invoice numbers a grid lists.</summary>
    Friend Function Listed(g As DataGridView) As String()
        Return g.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("invoiceNo").Value).OfType(Of String).ToArray()
    End Function

    Friend Function Run(lSql As String) As Object
        If db.State = ConnectionState.Closed Then Connect()
        Using cmd As New SqlClient.SqlCommand(lSql, db)
            Return cmd.ExecuteScalar()
        End Using
    End Function

End Module
