' Stand-in helper: opens a SQLite database file through Mono.Data.Sqlite (shared by the database stand-ins).
Public Module Store

    ' Opens (creating if missing) the SQLite file at path; dates are stored as ISO 8601 text (yyyy-MM-dd HH:mm:ss).
    Public Function Open(path As String) As SqliteConnection
        Dim cn As New SqliteConnection("Data Source=" & path & ";Version=3;DateTimeFormat=ISO8601;DateTimeKind=Unspecified")
        cn.Open()
        Return cn
    End Function

End Module
