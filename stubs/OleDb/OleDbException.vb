' Access stand-in: System.Data.OleDb.OleDbException for non-Windows builds; carries the message of a failed statement.
Namespace Global.System.Data.OleDb

    Public Class OleDbException
        Inherits Common.DbException

        ' SQLite's messages open with a line "SQLite error"; Jet's are the one line that follows.
        Friend Sub New(message As String)
            MyBase.New(message.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Last)
        End Sub
    End Class

End Namespace
