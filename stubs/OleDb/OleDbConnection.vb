' Access stand-in: System.Data.OleDb.OleDbConnection for non-Windows builds; opens the Jet Data Source as a SQLite file through SqliteEngine.AccessDatabase.
Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Public Property ConnectionString As String
        Friend Database As Global.SqliteEngine.AccessDatabase

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(Database Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        ''' <summary>
        ''' Opens the file named by Data Source (Windows \ separators allowed); the provider and
        ''' password keys have no use for a SQLite file.
        ''' </summary>
        Public Sub Open()
            Try
                Dim lPath As String = ConnectionString.Split(";"c).Select(Function(p) p.Split({"="c}, 2)).First(Function(kv) kv(0).Trim.Equals("Data Source", StringComparison.OrdinalIgnoreCase))(1).Trim
                Database = New Global.SqliteEngine.AccessDatabase(lPath.Replace("\"c, IO.Path.DirectorySeparatorChar))
            Catch ex As Exception
                Throw New OleDbException(ex.Message)
            End Try
        End Sub

        Public Sub Close()
            If Database IsNot Nothing Then Database.Close()
            Database = Nothing
        End Sub
    End Class

End Namespace
