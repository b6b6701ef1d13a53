' Access stand-in helper: turns Access (Jet) SQL constructs into SQLite and runs them on an esdata.mdb kept as a SQLite file.

''' <summary>
''' An Access database kept in a SQLite file. Rows come back whole in a DataTable, so several
''' readers may stay open while other statements run, as Jet allows.
''' </summary>
Public Class AccessDatabase
    Private ReadOnly mCn As SqliteConnection

    ''' <summary>
    ''' Opens the file at path. A missing file is made from database\schema.sql and
    ''' database\sample-002.sql beside it; without the schema it is missing, as for Jet.
    ''' </summary>
    Public Sub New(path As String)
        AccessFunctions.Register()
        Dim lDir As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(path))
        Dim lSchema As String = IO.Path.Combine(lDir, "database", "schema.sql")
        Dim lSample As String = IO.Path.Combine(lDir, "database", "sample-002.sql")
        If IO.File.Exists(path) Then
            mCn = Store.Open(path)
            Exit Sub
        End If
        If Not IO.File.Exists(lSchema) Then Throw New IO.FileNotFoundException("Could not find file '" & path & "'.")
        mCn = Store.Open(path)
        Try
            RunScript(IO.File.ReadAllText(lSchema))
            If IO.File.Exists(lSample) Then RunScript(IO.File.ReadAllText(lSample))
        Catch
            Close()
            IO.File.Delete(path)
            Throw
        End Try
    End Sub

    Public Sub Close()
        mCn.Close()
    End Sub

    ''' <summary>
    ''' Runs one Access statement and returns its rows. params fill the ? marks in order.
    ''' </summary>
    Public Function Query(sql As String, Optional params As IList(Of Object) = Nothing) As DataTable
        Dim lInto As String = Nothing
        Dim lSql As String = AccessTranslator.Translate(sql, lInto)
        If lInto IsNot Nothing Then
            SelectInto(lSql, lInto, params)
            Return New DataTable
        End If
        Dim lNames As New List(Of String), lDecl As New List(Of String), lTypes As New List(Of Type)
        Dim lRows As List(Of Object()) = Run(lSql, params, lNames, lDecl, lTypes)
        Dim lTable As New DataTable
        For i As Integer = 0 To lNames.Count - 1
            Dim lName As String = lNames(i), n As Integer = 0
            While lTable.Columns.Contains(lName)
                n += 1
                lName = lNames(i) & n
            End While
            Dim lType As Type = If(lDecl(i) <> "", lTypes(i), ValueType(lRows, i))
            lTable.Columns.Add(lName, lType)
        Next
        For Each lRow As Object() In lRows
            Dim lValues(lRow.Length - 1) As Object
            For i As Integer = 0 To lRow.Length - 1
                lValues(i) = lRow(i)
                If lDecl(i) = "" AndAlso Not IsDBNull(lRow(i)) Then
                    If lTable.Columns(i).DataType Is GetType(Date) Then lValues(i) = AccessFunctions.StoredDate(lRow(i))
                    If lTable.Columns(i).DataType Is GetType(Double) Then lValues(i) = Convert.ToDouble(lRow(i))
                End If
            Next
            lTable.Rows.Add(lValues)
        Next
        lTable.AcceptChanges()
        Return lTable
    End Function

    ''' <summary>
    ''' Runs one Access statement that returns no rows and gives the number of rows it changed.
    ''' </summary>
    Public Function Execute(sql As String, Optional params As IList(Of Object) = Nothing) As Integer
        Dim lInto As String = Nothing
        Dim lSql As String = AccessTranslator.Translate(sql, lInto)
        If lInto IsNot Nothing Then Return SelectInto(lSql, lInto, params)
        Using cmd As New SqliteCommand(lSql, mCn)
            AddParams(cmd, params)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    ' Access statements separated by ; (lines starting with -- are notes, not SQL).
    Private Sub RunScript(script As String)
        Dim lLines = script.Split({vbLf}, StringSplitOptions.None).Where(Function(l) Not l.TrimStart.StartsWith("--"))
        Using tr = mCn.BeginTransaction()
            For Each lStatement As String In AccessTranslator.SplitStatements(String.Join(vbLf, lLines))
                Execute(lStatement)
            Next
            tr.Commit()
        End Using
    End Sub

    ' select … into T: T gets the result's columns (declared types where the source has them,
    ' otherwise the type of the values) and its rows.
    Private Function SelectInto(sql As String, table As String, params As IList(Of Object)) As Integer
        Dim lNames As New List(Of String), lDecl As New List(Of String), lTypes As New List(Of Type)
        Dim lRows As List(Of Object()) = Run(sql, params, lNames, lDecl, lTypes)
        Dim lCols As New List(Of String)
        For i As Integer = 0 To lNames.Count - 1
            Dim lType As String = lDecl(i)
            If lType = "" Then
                Dim t As Type = ValueType(lRows, i)
                lType = If(t Is GetType(Date), "DATETIME", If(t Is GetType(Long), "INTEGER", If(t Is GetType(Double), "DOUBLE", If(t Is GetType(String) AndAlso lRows.Count > 0, "TEXT", ""))))
            End If
            lCols.Add("""" & lNames(i) & """ " & lType & " COLLATE NOCASE")
        Next
        Using cmd As New SqliteCommand("CREATE TABLE " & table & " (" & String.Join(", ", lCols) & ")", mCn)
            cmd.ExecuteNonQuery()
        End Using
        Dim lMarks As String = String.Join(",", Enumerable.Repeat("?", lNames.Count))
        Using tr = mCn.BeginTransaction(), cmd As New SqliteCommand("INSERT INTO " & table & " VALUES (" & lMarks & ")", mCn)
            For Each lRow As Object() In lRows
                cmd.Parameters.Clear()
                AddParams(cmd, lRow.Select(Function(v) If(TypeOf v Is Date, CObj(CDate(v).ToString("yyyy-MM-dd HH:mm:ss")), v)).ToList())
                cmd.ExecuteNonQuery()
            Next
            tr.Commit()
        End Using
        Return lRows.Count
    End Function

    ' Reads every row at once, so the statement is finished before the caller sees the first row.
    Private Function Run(sql As String, params As IList(Of Object), names As List(Of String), decl As List(Of String), types As List(Of Type)) As List(Of Object())
        Dim lRows As New List(Of Object())
        Using cmd As New SqliteCommand(sql, mCn)
            AddParams(cmd, params)
            Using r As SqliteDataReader = cmd.ExecuteReader()
                For i As Integer = 0 To r.FieldCount - 1
                    names.Add(r.GetName(i))
                    decl.Add(r.GetDataTypeName(i))
                    types.Add(If(decl(i) <> "", r.GetFieldType(i), GetType(Object)))
                Next
                While r.Read()
                    Dim lValues(r.FieldCount - 1) As Object
                    r.GetValues(lValues)
                    lRows.Add(lValues)
                End While
            End Using
        End Using
        Return lRows
    End Function

    ' The type of an undeclared column from its values: 'yyyy-MM-dd HH:mm:ss' text is a date;
    ' whole and decimal numbers together are Double.
    Private Shared Function ValueType(rows As List(Of Object()), i As Integer) As Type
        Dim lTypes = rows.Select(Function(r) r(i)).Where(Function(v) Not IsDBNull(v)).Select(Function(v) If(TypeOf v Is String AndAlso AccessFunctions.IsStoredDate(v), GetType(Date), v.GetType())).Distinct().ToList()
        If lTypes.Count = 0 Then Return GetType(String)
        If lTypes.Count = 1 Then Return lTypes(0)
        If lTypes.All(Function(t) t Is GetType(Long) OrElse t Is GetType(Double)) Then Return GetType(Double)
        Return GetType(Object)
    End Function

    Private Shared Sub AddParams(cmd As SqliteCommand, params As IList(Of Object))
        If params Is Nothing Then Exit Sub
        For Each v As Object In params
            cmd.Parameters.Add(New SqliteParameter With {.Value = v})
        Next
    End Sub
End Class

''' <summary>
''' Rewrites the Access SQL constructs that SQLite lacks; everything else passes as written,
''' so a statement Jet would refuse fails here too.
''' </summary>
Public Module AccessTranslator

    Friend Enum TokKind
        Space
        Word
        Name
        Text
        Number
        DateLit
        Symbol
    End Enum

    Friend Class Tok
        Public Kind As TokKind
        Public Text As String
        Public Sub New(kind As TokKind, text As String)
            Me.Kind = kind
            Me.Text = text
        End Sub
        Public Function IsWord(ParamArray words() As String) As Boolean
            Return Kind = TokKind.Word AndAlso words.Any(Function(w) String.Equals(w, Text, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    ' Access functions and the SQLite functions that do their work (AccessFunctions.vb).
    Private ReadOnly FunctionNames As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"isnull", "acc_isnull"}, {"format", "acc_format"}, {"val", "acc_val"}, {"str", "acc_str"},
        {"left", "acc_left"}, {"cstr", "acc_cstr"}, {"last", "acc_last"}, {"mid", "substr"}}
    ' SQLite functions that Jet does not have.
    Private ReadOnly NotInJet As String() = {"cast", "coalesce", "ifnull", "substr", "length", "lower", "upper", "replace", "printf", "nullif"}
    ' Access column types and their SQLite types (Long and Integer keep Jet's 32 and 16 bits).
    Private ReadOnly ColumnTypes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"text", "TEXT"}, {"char", "CHAR"}, {"varchar", "VARCHAR"}, {"memo", "TEXT"}, {"long", "INT"}, {"integer", "SMALLINT"},
        {"double", "DOUBLE"}, {"currency", "CURRENCY"}, {"datetime", "DATETIME"}, {"date", "DATETIME"}}

    ''' <summary>
    ''' The SQLite form of one Access statement. For select … into T, into is set to T and the
    ''' plain select is returned.
    ''' </summary>
    Public Function Translate(sql As String, ByRef into As String) As String
        Dim t As List(Of Tok) = Tokenize(sql)
        Dim lEnd As Integer = t.FindIndex(Function(x) x.Kind = TokKind.Symbol AndAlso x.Text = ";")
        If lEnd >= 0 Then
            If t.Skip(lEnd + 1).Any(Function(x) x.Kind <> TokKind.Space) Then Throw New Exception("Characters found after end of SQL statement.")
            t.RemoveRange(lEnd, t.Count - lEnd)
        End If
        Dim lLimit As String = ""
        Dim i As Integer = 0
        While i < t.Count
            Dim x As Tok = t(i)
            Dim n As Integer = NextTok(t, i)
            If x.Kind = TokKind.Name Then
                x.Text = """" & x.Text.Substring(1, x.Text.Length - 2) & """"
            ElseIf x.Kind = TokKind.DateLit Then
                x.Kind = TokKind.Text
                x.Text = "'" & AccessFunctions.ParseDateLiteral(x.Text.Trim("#"c)).ToString("yyyy-MM-dd HH:mm:ss") & "'"
            ElseIf x.IsWord("case") Then
                Throw New Exception("Syntax error (missing operator) in query expression.")
            ElseIf x.Kind = TokKind.Word AndAlso n < t.Count AndAlso t(n).Text = "(" Then
                If NotInJet.Contains(x.Text.ToLowerInvariant()) Then Throw New Exception("Undefined function '" & x.Text & "' in expression.")
                If FunctionNames.ContainsKey(x.Text) Then x.Text = FunctionNames(x.Text)
            ElseIf x.IsWord("like") AndAlso n < t.Count AndAlso t(n).Kind = TokKind.Text Then
                ' GLOB takes character classes; letters become [xX] so the match ignores case.
                x.Text = "GLOB"
                t(n).Text = "'" & GlobPattern(TextValue(t(n))).Replace("'", "''") & "'"
            ElseIf x.IsWord("delete") AndAlso n < t.Count AndAlso t(n).Text = "*" Then
                t.RemoveAt(n)
            ElseIf x.IsWord("top") AndAlso n < t.Count AndAlso t(n).Kind = TokKind.Number AndAlso Depth(t, i) = 0 Then
                lLimit = " LIMIT " & t(n).Text
                t.RemoveRange(i, n - i + 1)
                Continue While
            End If
            i += 1
        End While

        into = Nothing
        Dim lFirst As Integer = NextTok(t, -1)
        If lFirst >= t.Count Then Return ""
        Dim lSecond As Integer = Math.Min(NextTok(t, lFirst), t.Count - 1)
        If t(lFirst).IsWord("select") Then
            Dim lInto As Integer = FindTop(t, lFirst, "into")
            If lInto >= 0 Then
                Dim lName As Integer = NextTok(t, lInto)
                into = t(lName).Text
                t.RemoveRange(lInto, lName - lInto + 1)
            End If
        ElseIf t(lFirst).IsWord("update") Then
            Dim lSet As Integer = FindTop(t, lFirst, "set")
            If t.Take(lSet).Any(Function(x) x.IsWord("join")) Then Return UpdateJoin(t, lFirst, lSet)
        ElseIf t(lFirst).IsWord("create") AndAlso t(lSecond).IsWord("table") Then
            Dim lOpen As Integer = t.FindIndex(Function(x) x.Text = "(")
            Dim lClose As Integer = t.FindLastIndex(Function(x) x.Text = ")")
            Dim lDefs As List(Of List(Of Tok)) = SplitTop(t.GetRange(lOpen + 1, lClose - lOpen - 1))
            Return Join(t.Take(lOpen + 1)) & String.Join(",", lDefs.Select(Function(d) ColumnDef(d, False))) & Join(t.Skip(lClose))
        ElseIf t(lFirst).IsWord("alter") AndAlso t(lSecond).IsWord("table") Then
            Dim lAdd As Integer = FindTop(t, lFirst, "add")
            Dim lCol As Integer = NextTok(t, lAdd)
            If t(lCol).IsWord("column") Then lCol = NextTok(t, lCol)
            Return Join(t.Take(lAdd)) & "ADD COLUMN " & ColumnDef(t.GetRange(lCol, t.Count - lCol), True)
        ElseIf t(lFirst).IsWord("drop") AndAlso t(lSecond).IsWord("procedure") Then
            ' Jet keeps procedures as stored queries; SQLite's nearest is a view.
            t(lSecond).Text = "VIEW"
        End If
        Return Join(t) & lLimit
    End Function

    ''' <summary>
    ''' A script's statements, split at the semicolons outside quotes.
    ''' </summary>
    Public Function SplitStatements(script As String) As List(Of String)
        Dim lList As New List(Of String), lCur As New Text.StringBuilder
        For Each x As Tok In Tokenize(script)
            If x.Kind = TokKind.Symbol AndAlso x.Text = ";" Then
                If lCur.ToString.Trim <> "" Then lList.Add(lCur.ToString)
                lCur.Clear()
            Else
                lCur.Append(x.Text)
            End If
        Next
        If lCur.ToString.Trim <> "" Then lList.Add(lCur.ToString)
        Return lList
    End Function

    ' update A a inner join B b on c set a.x = … where w  (also with the join in parentheses)
    ' becomes  UPDATE A AS a SET x = … FROM B AS b WHERE (c) AND (w).
    Private Function UpdateJoin(t As List(Of Tok), first As Integer, lSet As Integer) As String
        Dim lWhere As Integer = FindTop(t, lSet, "where")
        Dim lOn As Integer = t.FindIndex(first, Function(x) x.IsWord("on"))
        Dim lOnEnd As Integer = lSet
        If t(NextTok(t, first)).Text = "(" Then lOnEnd = t.FindLastIndex(lSet, Function(x) x.Text = ")")
        Dim lJoin As List(Of Tok) = t.GetRange(first + 1, lOn - first - 1).Where(Function(x) x.Kind <> TokKind.Space AndAlso x.Text <> "(").ToList()
        ' lJoin: A [as] [a] [inner] join B [as] [b]
        Dim lJoinAt As Integer = lJoin.FindIndex(Function(x) x.IsWord("join"))
        Dim lNames1 = lJoin.Take(lJoinAt).Where(Function(x) Not x.IsWord("as", "inner")).ToList()
        Dim lNames2 = lJoin.Skip(lJoinAt + 1).Where(Function(x) Not x.IsWord("as")).ToList()
        Dim lTable1 As String = lNames1(0).Text, lAlias1 As String = lNames1.Last.Text
        Dim lTable2 As String = lNames2(0).Text, lAlias2 As String = lNames2.Last.Text

        ' Each assignment loses its alias; an alias of the joined table makes that table the target.
        Dim lSets As New List(Of String), lTarget2 As Boolean = False
        For Each lCur As List(Of Tok) In SplitTop(t.GetRange(lSet + 1, If(lWhere < 0, t.Count, lWhere) - lSet - 1))
            Dim lCols As List(Of Tok) = lCur.Where(Function(c) c.Kind <> TokKind.Space).ToList()
            If lCols.Count > 2 AndAlso lCols(1).Text = "." Then
                lTarget2 = lTarget2 OrElse String.Equals(lCols(0).Text, lAlias2, StringComparison.OrdinalIgnoreCase)
                lCur.Remove(lCols(0))
                lCur.Remove(lCols(1))
            End If
            lSets.Add(Join(lCur).Trim)
        Next
        If lTarget2 Then
            Dim s As String = lTable1 : lTable1 = lTable2 : lTable2 = s
            s = lAlias1 : lAlias1 = lAlias2 : lAlias2 = s
        End If
        Dim lSql As String = "UPDATE " & lTable1 & " AS " & lAlias1 & " SET " & String.Join(", ", lSets) & " FROM " & lTable2 & " AS " & lAlias2 &
            " WHERE (" & Join(t.GetRange(lOn + 1, lOnEnd - lOn - 1)) & ")"
        If lWhere >= 0 Then lSql &= " AND (" & Join(t.GetRange(lWhere + 1, t.Count - lWhere - 1)) & ")"
        Return lSql
    End Function

    ' The parts of a list between its commas outside parentheses.
    Private Function SplitTop(t As List(Of Tok)) As List(Of List(Of Tok))
        Dim lParts As New List(Of List(Of Tok)) From {New List(Of Tok)}
        Dim lDepth As Integer = 0
        For Each x As Tok In t
            If x.Text = "(" Then lDepth += 1
            If x.Text = ")" Then lDepth -= 1
            If x.Text = "," AndAlso lDepth = 0 Then lParts.Add(New List(Of Tok)) Else lParts.Last.Add(x)
        Next
        Return lParts
    End Function

    ' A column of create table / alter table … add: its Access type becomes the SQLite type,
    ' text compares without case, and a not-null column added to a table that has rows gets an
    ' empty default there.
    Private Function ColumnDef(def As List(Of Tok), alter As Boolean) As String
        Dim lType As Integer = NextTok(def, NextTok(def, -1))
        Dim lText As Boolean = def(lType).IsWord("text", "char", "varchar", "memo")
        If ColumnTypes.ContainsKey(def(lType).Text) Then def(lType).Text = ColumnTypes(def(lType).Text)
        Dim lAfter As Integer = lType
        If NextTok(def, lType) < def.Count AndAlso def(NextTok(def, lType)).Text = "(" Then lAfter = def.FindIndex(lType, Function(x) x.Text = ")")
        If lText Then def.Insert(lAfter + 1, New Tok(TokKind.Word, " COLLATE NOCASE"))
        Dim lSql As String = Join(def)
        If alter AndAlso def.Any(Function(x) x.IsWord("not")) Then lSql &= If(lText, " DEFAULT ''", " DEFAULT 0")
        Return lSql
    End Function

    ' Access LIKE (as Jet runs it through OLE DB: % and _, [..] and [!..]) as a GLOB pattern;
    ' each letter also matches its other case.
    Private Function GlobPattern(pattern As String) As String
        Dim lOut As New Text.StringBuilder, lClass As Text.StringBuilder = Nothing
        For Each c As Char In pattern
            If lClass IsNot Nothing Then
                If c = "]"c Then
                    Dim lSet As String = lClass.ToString
                    Dim lNot As String = If(lSet.StartsWith("!"), "^", "")
                    lSet = lSet.Substring(lNot.Length)
                    lOut.Append("[" & lNot & lSet & lSet.ToUpperInvariant & lSet.ToLowerInvariant & "]")
                    lClass = Nothing
                Else
                    lClass.Append(c)
                End If
            ElseIf c = "["c Then
                lClass = New Text.StringBuilder
            ElseIf c = "%"c Then
                lOut.Append("*"c)
            ElseIf c = "_"c Then
                lOut.Append("?"c)
            ElseIf c = "*"c OrElse c = "?"c Then
                lOut.Append("[" & c & "]")
            ElseIf Char.IsLetter(c) Then
                lOut.Append("[" & Char.ToUpperInvariant(c) & Char.ToLowerInvariant(c) & "]")
            Else
                lOut.Append(c)
            End If
        Next
        Return lOut.ToString
    End Function

    Friend Function Tokenize(sql As String) As List(Of Tok)
        Dim t As New List(Of Tok)
        Dim i As Integer = 0
        While i < sql.Length
            Dim c As Char = sql(i), j As Integer = i + 1
            Dim lKind As TokKind
            If Char.IsWhiteSpace(c) Then
                lKind = TokKind.Space
                While j < sql.Length AndAlso Char.IsWhiteSpace(sql(j)) : j += 1 : End While
            ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                lKind = TokKind.Word
                While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c) : j += 1 : End While
            ElseIf Char.IsDigit(c) Then
                lKind = TokKind.Number
                While j < sql.Length AndAlso (Char.IsDigit(sql(j)) OrElse sql(j) = "."c) : j += 1 : End While
            ElseIf c = "'"c Then
                lKind = TokKind.Text
                While j < sql.Length AndAlso Not (sql(j) = "'"c AndAlso (j + 1 >= sql.Length OrElse sql(j + 1) <> "'"c))
                    j += If(sql(j) = "'"c, 2, 1)
                End While
                j += 1
            ElseIf c = "["c OrElse c = "#"c Then
                lKind = If(c = "["c, TokKind.Name, TokKind.DateLit)
                j = sql.IndexOf(If(c = "["c, "]"c, "#"c), i + 1) + 1
                If j = 0 Then Throw New Exception("Syntax error in query expression '" & sql.Substring(i) & "'.")
            Else
                lKind = TokKind.Symbol
                If j < sql.Length AndAlso {"<>", "<=", ">="}.Contains(sql.Substring(i, 2)) Then j += 1
            End If
            t.Add(New Tok(lKind, sql.Substring(i, Math.Min(j, sql.Length) - i)))
            i = j
        End While
        Return t
    End Function

    Private Function TextValue(x As Tok) As String
        Return x.Text.Substring(1, x.Text.Length - 2).Replace("''", "'")
    End Function

    ' The index of the next token after i that is not a space (t.Count when there is none).
    Private Function NextTok(t As List(Of Tok), i As Integer) As Integer
        Dim n As Integer = i + 1
        While n < t.Count AndAlso t(n).Kind = TokKind.Space : n += 1 : End While
        Return n
    End Function

    Private Function Depth(t As List(Of Tok), i As Integer) As Integer
        Return t.Take(i).Count(Function(x) x.Text = "(") - t.Take(i).Count(Function(x) x.Text = ")")
    End Function

    ' The first word after start outside parentheses, or -1.
    Private Function FindTop(t As List(Of Tok), start As Integer, word As String) As Integer
        Dim lDepth As Integer = 0
        For i As Integer = start + 1 To t.Count - 1
            If t(i).Text = "(" Then lDepth += 1
            If t(i).Text = ")" Then lDepth -= 1
            If lDepth = 0 AndAlso t(i).IsWord(word) Then Return i
        Next
        Return -1
    End Function

    Private Function Join(t As IEnumerable(Of Tok)) As String
        Return String.Concat(t.Select(Function(x) x.Text))
    End Function

End Module
