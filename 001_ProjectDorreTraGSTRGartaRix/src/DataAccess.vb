''' <summary>
''' Runs SQL text or stored procedures through ADO.NET SqlClient and returns the result as a
''' DataSet, DataTable, open reader, integer or success flag. Each method first calls Connect when
''' db reports a Closed state, then binds a new command to db and sets a timeout of 200 seconds, or
''' 600 for the write without a transaction. Commands and adapters are disposed after each call, but
''' db is never closed here, so every call shares its state. SQL strings are executed exactly as the
''' caller passes them.
''' </summary>
Public Class DataAccess

    Public Function ExecuteProcType(ByVal CommText As String, ByVal SqlParam As DataTable, ByVal lParam As String) As Boolean
        Dim dt As New DataTable
        Dim cmd As SqlClient.SqlCommand
        If db.State = ConnectionState.Closed Then Connect()
        cmd = New SqlClient.SqlCommand
        Try
            cmd.Connection = db
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = CommText
            ' The whole DataTable goes in as one parameter named by lParam, which SQL Server
            ' receives as a table-valued parameter. The method returns True whenever execution
            ' doesn't throw, and any exception propagates after the command is disposed.
            cmd.Parameters.AddWithValue(lParam, SqlParam)
            cmd.CommandTimeout = 200
            cmd.ExecuteNonQuery()
            Return True
        Finally
            If Not cmd Is Nothing Then cmd.Dispose()
        End Try


    End Function

    Public Function ExecuteProc(ByVal CommText As String, ByVal SqlParam() As SqlClient.SqlParameter) As DataSet
        Dim dt As DataTable
        Dim rs As DataSet
        If db.State = ConnectionState.Closed Then Connect()
        Dim Cmd As New SqlClient.SqlCommand()

        Try
            With Cmd
                .Connection = db
                .CommandType = CommandType.StoredProcedure
                .CommandText = CommText
                ' A SqlParameter can belong to only one command's collection, so each call needs
                ' parameter objects that aren't already attached to another command.
                .Parameters.AddRange(SqlParam)

                Dim da As New SqlClient.SqlDataAdapter(Cmd)

                Dim ds As DataSet = New DataSet
                ds.Clear()
                da.SelectCommand.CommandTimeout = 200
                ' Fill adds one table per result set the procedure returns, named Table, Table1
                ' and so on.
                da.Fill(ds)

                Return ds
            End With
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose()


        End Try
    End Function

    Public Function GetRecords(ByVal LstrSQL As String) As SqlClient.SqlDataReader
        If db.State = ConnectionState.Closed Then Connect()
        Dim cmdGetRecords As New SqlClient.SqlCommand(LstrSQL, db)

        cmdGetRecords.CommandTimeout = 200
        ' The reader is returned still open. The caller must close it, because db can't run
        ' another command while it is open unless multiple active result sets are enabled.
        Return cmdGetRecords.ExecuteReader
    End Function

    Public Function GetDataTable(ByVal str As String) As DataTable
        Dim dt As New DataTable
        If db.State = ConnectionState.Closed Then Connect()
        Using da = New SqlClient.SqlDataAdapter(str, db)
            da.SelectCommand.CommandTimeout = 200
            da.Fill(dt)
        End Using
        Return dt
    End Function

    Public Function GetDataSet(ByVal str As String) As DataSet
        Dim ds As New DataSet
        If db.State = ConnectionState.Closed Then Connect()
        Using Cmd = New SqlClient.SqlCommand(str, db)
            With Cmd
                .CommandType = CommandType.Text
                Using da As New SqlClient.SqlDataAdapter(Cmd)
                    ds = New DataSet
                    ds.Clear()
                    da.SelectCommand.CommandTimeout = 200
                    da.Fill(ds)
                End Using
            End With
        End Using
        Return ds
    End Function

    Public Function GetRecordsCount(ByVal str As String) As Integer
        If db.State = ConnectionState.Closed Then Connect()
        Dim intCount As Integer

        Using sqlCmd = New SqlClient.SqlCommand(str, db)
            sqlCmd.CommandTimeout = 200
            ' IIf evaluates both branches, so the query always runs twice. If no row comes back,
            ' ExecuteScalar gives Nothing, which isn't DBNull and converts to 0. A count of 5
            ' returns 5.
            intCount = IIf(IsDBNull(sqlCmd.ExecuteScalar), 0, sqlCmd.ExecuteScalar)
        End Using
        Return intCount
    End Function

    Public Function InsertUpdateDeleteRecord(ByVal lstr As String, Optional ByRef LRecordsAffected As Long = 0) As Boolean
        If db.State = ConnectionState.Closed Then Connect()

        Using cmd As New SqlClient.SqlCommand(lstr, db)
            cmd.CommandTimeout = 600
            ' A statement that affects no rows, or runs under SET NOCOUNT ON, gives 0 or -1, so
            ' the method returns False. An update of 3 rows returns True.
            LRecordsAffected = cmd.ExecuteNonQuery
            Return LRecordsAffected > 0
        End Using

    End Function
    Public Function InsertUpdateDeleteRecord(ByVal lstr As String, ByRef lTrn As SqlClient.SqlTransaction, Optional ByRef lRecordsAffected As Long = 0) As Boolean
        If db.State = ConnectionState.Closed Then Connect()
        ' lTrn must belong to db, otherwise the command throws when it runs.
        Using cmd As New SqlClient.SqlCommand(lstr, db, lTrn)
            cmd.CommandTimeout = 200
            lRecordsAffected = cmd.ExecuteNonQuery
            Return lRecordsAffected > 0
        End Using
    End Function

End Class
