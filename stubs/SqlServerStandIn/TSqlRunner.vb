' SQL Server stand-in: runs translated T-SQL batches, procedures and table types on one SQLite connection.

''' <summary>
''' What one statement gave: a result set (Names, Decls as SQLite declared types, Rows) and/or a
''' row count, with the TDS command code of the statement.
''' </summary>
Public Class TSqlOutcome
    Public Names As String()
    Public Decls As String()
    Public Rows As List(Of Object())
    Public Count As Long
    Public HasCount As Boolean
    Public Command As UShort
End Class

''' <summary>
''' Runs T-SQL on a SQLite connection. Procedures and table types live in the table tsql_objects
''' of the same database.
''' </summary>
Public Class TSqlRunner
    Private ReadOnly mCn As SqliteConnection
    Private ReadOnly mColumns As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
    Private Shared ReadOnly BuiltInTypes As String() = {"int", "bigint", "smallint", "tinyint", "bit", "decimal", "numeric", "float", "real",
        "money", "datetime", "date", "smalldatetime", "char", "nchar", "varchar", "nvarchar", "text", "ntext"}

    Public Sub New(cn As SqliteConnection)
        mCn = cn
        ' Procedures and table types are kept as rows of this ordinary table, which batches can
        ' read and change like any other table, unlike SQL Server's system catalog.
        Exec("CREATE TABLE IF NOT EXISTS tsql_objects (kind TEXT, name TEXT COLLATE NOCASE, definition TEXT)", Nothing)
    End Sub

    Public Sub Close()
        mCn.Close()
    End Sub

    ''' <summary>
    ''' Runs each statement of batch in turn and reports what it gave; the first error stops the
    ''' batch and is thrown as a TSqlException. binds are the @parameters' values; tables map
    ''' table-valued parameters to the tables that hold their rows.
    ''' </summary>
    Public Sub Run(batch As String, binds As IDictionary(Of String, Object), tables As IDictionary(Of String, String), report As Action(Of TSqlOutcome))
        Dim st As TSqlStatement = Nothing
        mColumns.Clear()
        ' The first failing statement ends the whole batch here, while SQL Server by default goes
        ' on to the next statement after most statement-level errors.
        Try
            For Each st In TSqlTranslator.Translate(batch, tables, AddressOf ColumnScale)
                Select Case st.Kind
                    Case "SELECT"
                        Dim o As TSqlOutcome = Query(st.Sql, binds)
                        o.Count = o.Rows.Count
                        o.HasCount = True
                        o.Command = &HC1
                        report(o)
                    Case "SELECTINTO"
                        report(New TSqlOutcome With {.Count = SelectInto(st.Sql, st.Target, binds), .HasCount = True, .Command = &HC3})
                    Case "INSERT", "UPDATE", "DELETE"
                        report(New TSqlOutcome With {.Count = Exec(st.Sql, binds), .HasCount = True,
                                                     .Command = If(st.Kind = "INSERT", &HC3US, If(st.Kind = "UPDATE", &HC5US, &HC4US))})
                    Case "CREATETYPE"
                        If Definition("T", st.Target) IsNot Nothing Then Throw New TSqlException(219, "The type '" & st.Target & "' already exists, or you do not have permission to create it.")
                        Keep("T", st.Target, st.Sql)
                        report(New TSqlOutcome)
                    Case "CREATEPROC"
                        If Definition("P", st.Target) IsNot Nothing Then Throw New TSqlException(2714, "There is already an object named '" & st.Target & "' in the database.")
                        Dim lBody As String = Nothing, k As Integer = 0
                        For Each p As String() In TSqlTranslator.ParseProcedure(st.Sql, lBody)
                            k += 1
                            Dim lType As String = p(1).Split("("c)(0)
                            ' Only the types in BuiltInTypes or kept table types pass, so a
                            ' parameter of uniqueidentifier, varbinary or datetime2 gets error
                            ' 2715 here, though SQL Server accepts it.
                            If Not BuiltInTypes.Contains(lType.ToLowerInvariant()) AndAlso Definition("T", lType) Is Nothing Then
                                Throw New TSqlException(2715, "Column, parameter, or variable #" & k & ": Cannot find data type " & lType & ".")
                            End If
                            If Definition("T", lType) IsNot Nothing AndAlso p(2) = "" Then Throw New TSqlException(352, "The table-valued parameter """ & p(0) & """ must be declared with the READONLY option.")
                        Next
                        Keep("P", st.Target, st.Sql)
                        report(New TSqlOutcome)
                    Case "DROPPROC"
                        If Exec("DELETE FROM tsql_objects WHERE kind = 'P' AND name = @n", New Dictionary(Of String, Object) From {{"@n", st.Target}}) = 0 Then
                            Throw New TSqlException(3701, "Cannot drop the procedure '" & st.Target & "', because it does not exist or you do not have permission.")
                        End If
                        report(New TSqlOutcome)
                    Case "DROPTYPE"
                        Using cmd As New SqliteCommand("SELECT name, definition FROM tsql_objects WHERE kind = 'P'", mCn), r As SqliteDataReader = cmd.ExecuteReader()
                            While r.Read()
                                ' A procedure whose text holds the type name as a whole word
                                ' anywhere, even in a comment or as a column name, blocks the
                                ' drop, while SQL Server counts only real references to the type.
                                If RegularExpressions.Regex.IsMatch(r.GetString(1), "\b" & RegularExpressions.Regex.Escape(st.Target) & "\b", RegularExpressions.RegexOptions.IgnoreCase) Then
                                    Throw New TSqlException(3732, "Cannot drop type '" & st.Target & "' because it is being referenced by object '" & r.GetString(0) & "'. There may be other objects that reference this type.")
                                End If
                            End While
                        End Using
                        If Exec("DELETE FROM tsql_objects WHERE kind = 'T' AND name = @n", New Dictionary(Of String, Object) From {{"@n", st.Target}}) = 0 Then
                            Throw New TSqlException(218, "Cannot find the type '" & st.Target & "', because it does not exist or you do not have permission.")
                        End If
                        report(New TSqlOutcome)
                    Case Else
                        Exec(st.Sql, binds)
                        report(New TSqlOutcome)
                End Select
            Next
        Catch ex As Exception
            Throw TSqlTranslator.ServerError(ex, st)
        End Try
    End Sub

    ''' <summary>
    ''' An RPC: sp_executesql runs its statement with the values after the declarations; any other
    ''' name runs that stored procedure, the rows of each table-valued parameter in a temporary
    ''' table that the body reads as @name.
    ''' </summary>
    Public Sub [Call](proc As String, params As List(Of KeyValuePair(Of String, Object)), report As Action(Of TSqlOutcome))
        Dim lBinds As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        If String.Equals(proc, "sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            ' The declarations string at index 1 is skipped, so values are bound by name without
            ' the type checks and conversions SQL Server applies from it.
            For Each p As KeyValuePair(Of String, Object) In params.Skip(2)
                lBinds(p.Key) = p.Value
            Next
            Run(CStr(params(0).Value), lBinds, Nothing, report)
            Exit Sub
        End If
        Dim lDef As String = Definition("P", proc)
        If lDef Is Nothing Then Throw New TSqlException(2812, "Could not find stored procedure '" & proc & "'.")
        Dim lBody As String = Nothing
        Dim lTables As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Try
            For Each p As String() In TSqlTranslator.ParseProcedure(lDef, lBody)
                Dim v As Object = params.FirstOrDefault(Function(x) String.Equals(x.Key, p(0), StringComparison.OrdinalIgnoreCase)).Value
                Dim lType As String = Definition("T", p(1))
                If lType Is Nothing Then
                    ' A parameter the caller did not send becomes NULL, where SQL Server raises
                    ' error 201 unless the procedure gives it a default.
                    lBinds(p(0)) = If(v, DBNull.Value)
                    Continue For
                End If
                Dim lTable As String = """tvp_" & p(0).TrimStart("@"c) & """"
                Exec("CREATE TEMP TABLE " & lTable & " " & lType, Nothing)
                lTables(p(0)) = "temp." & lTable
                Using tr As SqliteTransaction = mCn.BeginTransaction()
                    For Each lRow As Object() In If(TryCast(v, List(Of Object())), New List(Of Object()))
                        InsertRow("temp." & lTable, lRow)
                    Next
                    tr.Commit()
                End Using
            Next
            Run(lBody, lBinds, lTables, report)
        Finally
            For Each t As String In lTables.Values
                Exec("DROP TABLE " & t, Nothing)
            Next
        End Try
    End Sub

    ' The rows of a query, each column with its declared type or, when computed, the type of its values.
    Private Function Query(sql As String, binds As IDictionary(Of String, Object)) As TSqlOutcome
        Dim o As New TSqlOutcome With {.Rows = New List(Of Object())}
        Using cmd As SqliteCommand = Command(sql, binds), r As SqliteDataReader = cmd.ExecuteReader()
            Dim n As Integer = r.FieldCount
            ReDim o.Names(n - 1)
            ReDim o.Decls(n - 1)
            For i As Integer = 0 To n - 1
                ' SQL Server leaves a computed column without an alias unnamed.
                o.Names(i) = If(RegularExpressions.Regex.IsMatch(r.GetName(i), "^[\p{L}_#@$][\p{L}\p{N}_#@$ ]*$"), r.GetName(i), "")
                o.Decls(i) = r.GetDataTypeName(i)
            Next
            While r.Read()
                Dim v(n - 1) As Object
                r.GetValues(v)
                o.Rows.Add(v)
            End While
        End Using
        For i As Integer = 0 To o.Decls.Length - 1
            ' A computed column with only nulls keeps an empty type and is sent as nvarchar, while
            ' SQL Server types such a column from its expression, not from its values.
            If o.Decls(i) = "" Then o.Decls(i) = ValueType(o.Rows, i)
        Next
        Return o
    End Function

    ' INT, BIGINT, FLOAT, DATETIME or NVARCHAR from the values SQLite gave; "" when all are null.
    Private Shared Function ValueType(rows As List(Of Object()), i As Integer) As String
        Dim v As List(Of Object) = rows.Select(Function(r) r(i)).Where(Function(x) Not IsDBNull(x)).ToList()
        Dim d As DateTime
        If v.Count = 0 Then Return ""
        If v.All(Function(x) TypeOf x Is Long) Then Return If(v.All(Function(x) CLng(x) >= Integer.MinValue AndAlso CLng(x) <= Integer.MaxValue), "INT", "BIGINT")
        If v.All(Function(x) TypeOf x Is Long OrElse TypeOf x Is Double) Then Return "FLOAT"
        If v.All(Function(x) TSqlTranslator.AsDate(x, d)) Then Return "DATETIME"
        Return "NVARCHAR"
    End Function

    ' select … into table: a new table typed like the query's columns (text compares case-insensitively) holding its rows.
    Private Function SelectInto(sql As String, table As String, binds As IDictionary(Of String, Object)) As Integer
        Dim o As TSqlOutcome = Query(sql, binds)
        If o.Names.Contains("") Then Throw New TSqlException(1038, "An object or column name is missing or empty. For SELECT INTO statements, verify each column has a name.")
        Dim lCols As IEnumerable(Of String) = o.Names.Select(Function(n, i) """" & n & """ " & o.Decls(i) &
            If(o.Decls(i) = "" OrElse o.Decls(i).ToUpperInvariant().Contains("CHAR") OrElse o.Decls(i).ToUpperInvariant().Contains("TEXT"), " COLLATE NOCASE", "") &
            If(o.Decls(i).ToUpperInvariant().Contains("DATE"), " " & TSqlTranslator.DateCheck("""" & n & """"), ""))
        Exec("CREATE TABLE """ & table & """ (" & String.Join(", ", lCols) & ")", Nothing)
        Using tr As SqliteTransaction = mCn.BeginTransaction()
            For Each lRow As Object() In o.Rows
                InsertRow("""" & table & """", lRow)
            Next
            tr.Commit()
        End Using
        Return o.Rows.Count
    End Function

    Private Sub InsertRow(table As String, row As Object())
        Dim lBinds As New Dictionary(Of String, Object)
        For i As Integer = 0 To row.Length - 1
            lBinds("@v" & i) = row(i)
        Next
        Exec("INSERT INTO " & table & " VALUES (" & String.Join(", ", lBinds.Keys) & ")", lBinds)
    End Sub

    Private Function Exec(sql As String, binds As IDictionary(Of String, Object)) As Integer
        Using cmd As SqliteCommand = Command(sql, binds)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    ' A command with the parameters the statement names; dates go in their stored form.
    Private Function Command(sql As String, binds As IDictionary(Of String, Object)) As SqliteCommand
        Dim cmd As New SqliteCommand(sql, mCn)
        If binds IsNot Nothing Then
            For Each p As KeyValuePair(Of String, Object) In binds
                If sql.IndexOf(p.Key, StringComparison.OrdinalIgnoreCase) < 0 Then Continue For
                Dim v As Object = p.Value
                If TypeOf v Is DateTime Then v = CDate(v).ToString(TSqlTranslator.DbDate, Globalization.CultureInfo.InvariantCulture)
                ' Decimals are bound as doubles, so digits beyond a double's precision are lost,
                ' where SQL Server keeps decimal parameters exact.
                If TypeOf v Is Decimal Then v = CDbl(v)
                If TypeOf v Is Boolean Then v = If(CBool(v), 1L, 0L)
                cmd.Parameters.AddWithValue(p.Key, v)
            Next
        End If
        Return cmd
    End Function

    ' The decimals of column as a decimal(p,s) column of the tables among names, or -1.
    Private Function ColumnScale(names As ICollection(Of String), column As String) As Integer
        Dim s As Integer = -1
        For Each lName As String In names
            If Not mColumns.ContainsKey(lName) Then
                mColumns(lName) = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                Using cmd As New SqliteCommand("PRAGMA table_info(""" & lName.Replace("""", """""") & """)", mCn), r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        mColumns(lName)(r.GetString(1)) = r.GetString(2)
                    End While
                End Using
            End If
            Dim lDecl As String = Nothing
            If Not mColumns(lName).TryGetValue(column, lDecl) Then Continue For
            Dim m As RegularExpressions.Match = RegularExpressions.Regex.Match(lDecl, "^(?:decimal|numeric)\s*\(\s*\d+\s*,\s*(\d+)\s*\)", RegularExpressions.RegexOptions.IgnoreCase)
            If Not m.Success OrElse (s >= 0 AndAlso s <> CInt(m.Groups(1).Value)) Then Return -1
            s = CInt(m.Groups(1).Value)
        Next
        Return s
    End Function

    Private Function Definition(kind As String, name As String) As String
        Using cmd As New SqliteCommand("SELECT definition FROM tsql_objects WHERE kind = @k AND name = @n", mCn)
            cmd.Parameters.AddWithValue("@k", kind)
            cmd.Parameters.AddWithValue("@n", name)
            Return TryCast(cmd.ExecuteScalar(), String)
        End Using
    End Function

    Private Sub Keep(kind As String, name As String, definition As String)
        Exec("INSERT INTO tsql_objects VALUES (@k, @n, @d)", New Dictionary(Of String, Object) From {{"@k", kind}, {"@n", name}, {"@d", definition}})
    End Sub
End Class
