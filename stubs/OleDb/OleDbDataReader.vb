' Access stand-in: System.Data.OleDb.OleDbDataReader for non-Windows builds; steps through rows already read, so several readers may stay open at once, as with Jet.
Namespace Global.System.Data.OleDb

    Public Class OleDbDataReader
        Implements IDisposable
        Private ReadOnly mRows As DataTable
        Private mRow As Integer = -1
        Private mClosed As Boolean

        Friend Sub New(rows As DataTable)
            mRows = rows
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return mRows.Rows.Count > 0
            End Get
        End Property

        Public Function Read() As Boolean
            mRow += 1
            Return mRow < mRows.Rows.Count
        End Function

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return mRows.Rows(mRow)(name)
            End Get
        End Property

        Public ReadOnly Property IsClosed As Boolean
            Get
                Return mClosed
            End Get
        End Property

        ' The rows were read whole when the command ran, so closing only marks the reader closed.
        Public Sub Close()
            mClosed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

End Namespace
