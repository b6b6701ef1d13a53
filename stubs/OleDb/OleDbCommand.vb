' Access stand-in: System.Data.OleDb.OleDbCommand for non-Windows builds; runs its Access SQL on the connection's SQLite file.
Namespace Global.System.Data.OleDb

    Public Class OleDbCommand
        Implements IDisposable

        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New(cmdText As String, connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Try
                Return Connection.Database.Execute(CommandText, Parameters)
            Catch ex As Exception
                Throw New OleDbException(ex.Message)
            End Try
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Query())
        End Function

        Friend Function Query() As DataTable
            Try
                Return Connection.Database.Query(CommandText, Parameters)
            Catch ex As Exception
                Throw New OleDbException(ex.Message)
            End Try
        End Function

        ' The rows are read whole, so nothing stays open to release.
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' OleDb parameters go by position: each value fills the next ? mark; the name is not used.
    ''' </summary>
    Public Class OleDbParameterCollection
        Inherits List(Of Object)

        Public Sub AddWithValue(parameterName As String, value As Object)
            Add(value)
        End Sub
    End Class

End Namespace
