' Access stand-in: System.Data.OleDb.OleDbDataAdapter for non-Windows builds; fills a DataTable with the rows of an Access select.
Namespace Global.System.Data.OleDb

    Public Class OleDbDataAdapter
        Implements IDisposable

        Private ReadOnly mSelect As OleDbCommand

        Public Sub New(selectCommandText As String, selectConnection As OleDbConnection)
            mSelect = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        ''' <summary>
        ''' Adds the select's columns and rows to dataTable and returns the number of rows.
        ''' </summary>
        Public Function Fill(dataTable As DataTable) As Integer
            Dim lRows As DataTable = mSelect.Query()
            dataTable.Merge(lRows)
            Return lRows.Rows.Count
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mSelect.Dispose()
        End Sub
    End Class

End Namespace
