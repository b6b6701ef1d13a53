''' <summary>
''' Runs SQL on the shared connection db, opening it first when it is closed. Errors are not
''' caught here, so callers see the OleDbException.
''' </summary>
Public Class DataAccess

    Public Function GetRecords(ByVal LstrSQL As String) As OleDb.OleDbDataReader
        If db.State = ConnectionState.Closed Then Connect()
        Dim cmdGetRecords As New OleDb.OleDbCommand(LstrSQL, db)

        ' The reader is left open for the caller, who closes it.
        Return cmdGetRecords.ExecuteReader
    End Function

    Public Function GetDataTable(ByVal str As String) As DataTable
        Dim dt As New DataTable
        If db.State = ConnectionState.Closed Then Connect()
        Using da = New OleDb.OleDbDataAdapter(str, db)
            da.Fill(dt)
        End Using
        Return dt
    End Function

    Public Function InsertUpdateDeleteRecord(ByVal lstr As String, Optional ByRef LRecordsAffected As Long = 0) As Boolean
        If db.State = ConnectionState.Closed Then Connect()

        Using cmd As New OleDb.OleDbCommand(lstr, db)
            LRecordsAffected = cmd.ExecuteNonQuery
            ' Returns False when no rows change.
            Return LRecordsAffected > 0
        End Using

    End Function

End Class
