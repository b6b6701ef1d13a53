' SQL Server stand-in helper: turns the T-SQL constructs DorreTra sends into SQLite, with the functions SQLite lacks.

''' <summary>
''' One statement of a T-SQL batch in SQLite form. Kind is SELECT, SELECTINTO, INSERT, UPDATE,
''' DELETE, DDL, DROPTABLE, CREATETYPE, CREATEPROC, DROPTYPE or DROPPROC; Target names the table,
''' type or procedure the statement makes or drops.
''' </summary>
Public Class TSqlStatement
    Public Kind As String
    Public Sql As String
    Public Target As String
End Class

''' <summary>
''' An error as SQL Server reports it: its number and message.
''' </summary>
Public Class TSqlException
    Inherits Exception
    Public ReadOnly Number As Integer
    Public Sub New(number As Integer, message As String)
        MyBase.New(message)
        Me.Number = number
    End Sub
End Class

''' <summary>
''' Translates T-SQL construct by construct (table hints, bracketed names, isnull, convert, cast,
''' top, like with character classes, + on text, select … into, update … from, date literals,
''' INFORMATION_SCHEMA.COLUMNS, case-insensitive text columns); the rest passes as it is, so
''' SQLite refuses what it does not know.
''' </summary>
Public Class TSqlTranslator
    Public Const DbDate As String = "yyyy-MM-dd HH:mm:ss"
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private Shared mRegistered As Boolean

    Private Class Tok
        Public Kind As Char ' W word, Q quoted name, S string, N number, P @parameter, O symbol, X translated text
        Public Text As String
        Public Pos As Integer
        Public Sub New(kind As Char, text As String, Optional pos As Integer = -1)
            Me.Kind = kind
            Me.Text = text
            Me.Pos = pos
        End Sub
        Public Function Is_(ParamArray words() As String) As Boolean
            Return (Kind = "W"c OrElse Kind = "O"c) AndAlso words.Any(Function(w) String.Equals(w, Text, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    ' Words that end an operand when scanning an expression.
    Private Shared ReadOnly Keywords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "SELECT", "DISTINCT", "TOP", "FROM", "WHERE", "AND", "OR", "NOT", "ON", "JOIN", "INNER", "LEFT", "RIGHT", "OUTER",
        "CROSS", "FULL", "WHEN", "THEN", "ELSE", "CASE", "SET", "BY", "AS", "LIKE", "REGEXP", "IN", "BETWEEN", "IS",
        "VALUES", "INTO", "HAVING", "ORDER", "GROUP", "UNION", "EXISTS", "ALL", "ANY", "SOME", "ASC", "DESC", "LIMIT"}
    ' SQLite functions that SQL Server does not have.
    Private Shared ReadOnly NotInTSql As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "ifnull", "instr", "substr", "group_concat", "printf", "typeof", "julianday", "strftime", "date", "time",
        "datetime", "total", "hex", "quote", "glob", "regexp", "length", "changes", "last_insert_rowid", "sqlite_version"}
    Private Shared ReadOnly CharTypes As String() = {"char", "nchar", "varchar", "nvarchar", "text", "ntext"}
    Private Shared ReadOnly TypeNames As String() = {"int", "bigint", "smallint", "tinyint", "bit", "decimal", "numeric", "float", "real",
        "money", "datetime", "date", "smalldatetime", "char", "nchar", "varchar", "nvarchar", "text", "ntext"}
    Private Shared ReadOnly DateForms As String() = {"d-MMM-yyyy", "d-MMM-yyyy HH:mm:ss", "d MMM yyyy", "yyyy-MM-dd"}

    ''' <summary>
    ''' Binds the functions below to every SQLite connection opened afterwards.
    ''' </summary>
    Public Shared Sub RegisterFunctions()
        SyncLock Inv
            If mRegistered Then Exit Sub
            For Each t As Type In {GetType(TSqlAddFunction), GetType(TSqlConvertFunction), GetType(TSqlLeftFunction),
                                   GetType(TSqlLikePatternFunction), GetType(TSqlRegexpFunction)}
                SqliteFunction.RegisterFunction(t)
            Next
            mRegistered = True
        End SyncLock
    End Sub

    ''' <summary>
    ''' The statements of a batch (split at ;) in SQLite form. tables maps table-valued parameters
    ''' (@name) to the tables that hold their rows. scales(names, column) gives the decimals of a
    ''' decimal(p,s) column of the tables among names, or -1, so that convert(varchar, column)
    ''' writes them as SQL Server does. CREATE PROCEDURE takes the whole batch, as on SQL Server;
    ''' its Sql is the T-SQL text, translated when the procedure runs.
    ''' </summary>
    Public Shared Function Translate(batch As String, Optional tables As IDictionary(Of String, String) = Nothing,
                                     Optional scales As Func(Of ICollection(Of String), String, Integer) = Nothing) As List(Of TSqlStatement)
        Dim lAll As List(Of Tok) = Tokenize(batch)
        Dim lOut As New List(Of TSqlStatement)
        If lAll.Count > 2 AndAlso lAll(0).Is_("CREATE") AndAlso lAll(1).Is_("PROC", "PROCEDURE") Then
            lOut.Add(New TSqlStatement With {.Kind = "CREATEPROC", .Target = NameAt(lAll, 2), .Sql = batch})
            Return lOut
        End If
        Dim lCur As New List(Of Tok), d As Integer = 0
        For Each t As Tok In lAll
            If t.Is_(";") AndAlso d = 0 Then
                If lCur.Count > 0 Then lOut.Add(Statement(lCur, tables, scales))
                lCur = New List(Of Tok)
                Continue For
            End If
            If t.Is_("(") Then d += 1
            If t.Is_(")") Then d -= 1
            lCur.Add(t)
        Next
        If lCur.Count > 0 Then lOut.Add(Statement(lCur, tables, scales))
        Return lOut
    End Function

    ''' <summary>
    ''' The parameters (name, type, readonly) and the body of a CREATE PROCEDURE text; an outer
    ''' BEGIN … END around the body is dropped.
    ''' </summary>
    Public Shared Function ParseProcedure(definition As String, ByRef body As String) As List(Of String())
        Dim l As List(Of Tok) = Tokenize(definition)
        Dim lParams As New List(Of String())
        Dim i As Integer = 2
        NameAt(l, i)
        i += 1
        While i < l.Count AndAlso Not l(i).Is_("AS")
            If l(i).Kind = "P"c Then
                Dim j As Integer = i + 1, lType As String = ""
                While j < l.Count AndAlso Not l(j).Is_(",", "AS", "READONLY", "=")
                    lType &= l(j).Text
                    j += 1
                End While
                ' Each parameter keeps only its name, its type and READONLY. A default value after
                ' = is skipped, so the procedure loses it. SQL Server lets a caller omit a
                ' parameter that has a default.
                lParams.Add({l(i).Text, Regex.Replace(lType, "^dbo\.", "", RegexOptions.IgnoreCase), If(j < l.Count AndAlso l(j).Is_("READONLY"), "READONLY", "")})
                i = j
            Else
                i += 1
            End If
        End While
        If i + 1 >= l.Count Then Throw New TSqlException(102, "Incorrect syntax near 'AS'.")
        Dim lFirst As Tok = l(i + 1), lLast As Tok = l(l.Count - 1)
        If lFirst.Is_("BEGIN") AndAlso lLast.Is_("END") Then
            body = definition.Substring(lFirst.Pos + 5, lLast.Pos - lFirst.Pos - 5)
        Else
            body = definition.Substring(lFirst.Pos)
        End If
        Return lParams
    End Function

    ''' <summary>
    ''' The SQL Server form of an error SQLite or a conversion raised while running st.
    ''' </summary>
    Public Shared Function ServerError(ex As Exception, st As TSqlStatement) As TSqlException
        If TypeOf ex Is TSqlException Then Return DirectCast(ex, TSqlException)
        If TypeOf ex Is FormatException Then Return New TSqlException(241, "Conversion failed when converting date and/or time from character string.")
        Dim lMsg As String = ex.Message.Trim()
        lMsg = lMsg.Substring(lMsg.LastIndexOf(vbLf) + 1).Trim()
        Dim m As Match = Regex.Match(lMsg, "^no such table: (?:\w+\.)?(.+)$")
        If m.Success AndAlso st IsNot Nothing AndAlso st.Kind = "DROPTABLE" Then Return New TSqlException(3701, "Cannot drop the table '" & m.Groups(1).Value & "', because it does not exist or you do not have permission.")
        If m.Success Then Return New TSqlException(208, "Invalid object name '" & m.Groups(1).Value & "'.")
        m = Regex.Match(lMsg, "^no such column: (.+)$")
        If m.Success AndAlso m.Groups(1).Value.Contains(".") Then Return New TSqlException(4104, "The multi-part identifier """ & m.Groups(1).Value & """ could not be bound.")
        If m.Success Then Return New TSqlException(207, "Invalid column name '" & m.Groups(1).Value & "'.")
        m = Regex.Match(lMsg, "^(?:table|index) ""?(.+?)""? already exists$")
        If m.Success Then Return New TSqlException(2714, "There is already an object named '" & m.Groups(1).Value & "' in the database.")
        m = Regex.Match(lMsg, "^ambiguous column name: (.+)$")
        If m.Success Then Return New TSqlException(209, "Ambiguous column name '" & m.Groups(1).Value & "'.")
        m = Regex.Match(lMsg, "^no such function: (.+)$")
        If m.Success Then Return New TSqlException(195, "'" & m.Groups(1).Value & "' is not a recognized built-in function name.")
        ' Every failed CHECK becomes error 241, whatever the constraint is. SQL Server reports a
        ' CHECK violation as error 547.
        If lMsg.StartsWith("CHECK constraint failed") Then Return New TSqlException(241, "Conversion failed when converting date and/or time from character string.")
        m = Regex.Match(lMsg, "^near ""(.*)"": syntax error$")
        If m.Success Then Return New TSqlException(102, "Incorrect syntax near '" & m.Groups(1).Value & "'.")
        ' Any other SQLite error keeps SQLite's own message under number 50000. SQL Server would
        ' raise its own numbered error for the same fault.
        Return New TSqlException(50000, lMsg)
    End Function

    Private Shared Function Statement(l As List(Of Tok), tables As IDictionary(Of String, String), scales As Func(Of ICollection(Of String), String, Integer)) As TSqlStatement
        Dim st As New TSqlStatement With {.Kind = "DDL"}
        Dim lFirst As String = l(0).Text.ToUpperInvariant()
        If lFirst = "DROP" AndAlso l.Count > 2 AndAlso l(1).Is_("PROC", "PROCEDURE", "TYPE", "TABLE") Then
            st.Kind = "DROP" & If(l(1).Is_("TYPE"), "TYPE", If(l(1).Is_("TABLE"), "TABLE", "PROC"))
            st.Target = NameAt(l, 2)
        ElseIf lFirst = "CREATE" AndAlso l.Count > 4 AndAlso l(1).Is_("TYPE") Then
            ' CREATE TYPE X AS TABLE (columns): Sql keeps the column list for the tables of its values.
            st.Kind = "CREATETYPE"
            st.Target = NameAt(l, 2)
            Dim lCols As Integer = l.FindIndex(Function(t) t.Is_("("))
            If lCols < 0 Then Throw New TSqlException(102, "Incorrect syntax near '" & st.Target & "'.")
            Dim lDef As List(Of Tok) = l.GetRange(lCols, l.Count - lCols)
            Collate(lDef)
            st.Sql = Render(lDef)
            Return st
        End If
        If (lFirst = "CREATE" OrElse lFirst = "ALTER") AndAlso l.Count > 1 AndAlso l(1).Is_("TABLE") Then Collate(l)
        ' The check runs only on a statement that starts with SELECT, and only on its outer select
        ' list. A grouped subquery, or a SELECT inside INSERT, passes unchecked here. SQL Server
        ' raises 8120 in each of those.
        If lFirst = "SELECT" Then CheckGroupBy(l)
        Dim lNames As New HashSet(Of String)(l.Where(Function(t) t.Kind = "W"c OrElse t.Kind = "Q"c).Select(Function(t) t.Text), StringComparer.OrdinalIgnoreCase)
        Rewrite(l, tables, Function(c) If(scales Is Nothing, -1, scales(lNames, c)))
        Select Case lFirst
            Case "SELECT"
                st.Kind = "SELECT"
                Dim d As Integer = 0
                For k As Integer = 0 To l.Count - 2
                    If l(k).Is_("(") Then d += 1
                    If l(k).Is_(")") Then d -= 1
                    If d = 0 AndAlso l(k).Is_("FROM") Then Exit For
                    If d = 0 AndAlso l(k).Is_("INTO") Then
                        st.Kind = "SELECTINTO"
                        st.Target = l(k + 1).Text
                        l.RemoveRange(k, 2)
                        Exit For
                    End If
                Next
            Case "INSERT"
                st.Kind = "INSERT"
                If Not l(1).Is_("INTO") Then l.Insert(1, New Tok("W"c, "INTO"))
            Case "DELETE"
                st.Kind = "DELETE"
                If Not l(1).Is_("FROM") Then l.Insert(1, New Tok("W"c, "FROM"))
            Case "UPDATE"
                st.Kind = "UPDATE"
                st.Sql = UpdateFrom(l)
                Return st
        End Select
        st.Sql = Render(l)
        Return st
    End Function

    ' SQL Server refuses a grouped select whose list names a column outside the aggregates and the
    ' GROUP BY list (checked for the outer select).
    Private Shared Sub CheckGroupBy(l As List(Of Tok))
        Dim lGroup As Integer = FindTop(l, 0, "GROUP")
        If lGroup < 0 OrElse lGroup + 1 >= l.Count OrElse Not l(lGroup + 1).Is_("BY") Then Exit Sub
        Dim lGrouped As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For k As Integer = lGroup + 2 To l.Count - 1
            If l(k).Is_("HAVING", "ORDER") Then Exit For
            If l(k).Kind = "W"c OrElse l(k).Kind = "Q"c Then lGrouped.Add(l(k).Text)
        Next
        Dim lFrom As Integer = FindTop(l, 0, "FROM"), lInto As Integer = FindTop(l, 0, "INTO")
        If lInto > 0 AndAlso lInto < lFrom Then lFrom = lInto
        Dim i As Integer = 1
        While i < lFrom
            Dim t As Tok = l(i)
            If t.Is_("COUNT", "SUM", "MIN", "MAX", "AVG") AndAlso l(i + 1).Is_("(") Then
                i = Pair(l, i + 1)
            ElseIf t.Is_("CONVERT") AndAlso l(i + 1).Is_("(") Then
                i += 2
                While Not (l(i).Is_(",") AndAlso Depth(l, i - 1, i) = 0)
                    i += 1
                End While
            ElseIf t.Is_("AS", "TOP") Then
                i += 1
            ElseIf t.Is_("*") AndAlso l(i - 1).Is_("SELECT", ",", ".") Then
                Throw New TSqlException(8120, "Column '*' is invalid in the select list because it is not contained in either an aggregate function or the GROUP BY clause.")
            ElseIf (t.Kind = "W"c OrElse t.Kind = "Q"c) AndAlso Not l(i + 1).Is_("(", ".") AndAlso Not EndsOperand(l(i - 1)) AndAlso
                   Not (t.Kind = "W"c AndAlso (Keywords.Contains(t.Text) OrElse t.Is_("END", "NULL"))) AndAlso Not lGrouped.Contains(t.Text) Then
                Throw New TSqlException(8120, "Column '" & If(l(i - 1).Is_("."), l(i - 2).Text & ".", "") & t.Text &
                                        "' is invalid in the select list because it is not contained in either an aggregate function or the GROUP BY clause.")
            End If
            i += 1
        End While
    End Sub

    ' The name at l(i), past a dbo. prefix.
    Private Shared Function NameAt(l As List(Of Tok), ByRef i As Integer) As String
        If i + 2 < l.Count AndAlso l(i).Text.ToLowerInvariant() = "dbo" AndAlso l(i + 1).Is_(".") Then i += 2
        Return l(i).Text
    End Function

    ' Adds COLLATE NOCASE after each text column type of a CREATE/ALTER TABLE or a table type, and
    ' to each date column a check that it holds a date, so text that is none fails as on SQL Server.
    Private Shared Sub Collate(l As List(Of Tok))
        For k As Integer = l.Count - 1 To 1 Step -1
            If (l(k).Kind = "W"c OrElse l(k).Kind = "Q"c) AndAlso (l(k - 1).Kind = "W"c OrElse l(k - 1).Kind = "Q"c) AndAlso
               TypeNames.Contains(l(k).Text.ToLowerInvariant()) Then
                l(k).Kind = "W"c
                If l(k).Text.ToLowerInvariant().Contains("date") Then l.Insert(k + 1, New Tok("X"c, DateCheck(Render({l(k - 1)}))))
                If Not CharTypes.Contains(l(k).Text.ToLowerInvariant()) Then Continue For
                Dim e As Integer = k
                If k + 1 < l.Count AndAlso l(k + 1).Is_("(") Then
                    e = Pair(l, k + 1)
                    If l(k + 2).Is_("MAX") Then
                        l.RemoveRange(k + 1, 3)
                        e = k
                    End If
                End If
                ' COLLATE NOCASE in SQLite folds only ASCII letters. Text that differs in the case
                ' of other letters therefore compares unequal here. SQL Server's case-insensitive
                ' collations treat such text as equal.
                l.Insert(e + 1, New Tok("X"c, "COLLATE NOCASE"))
            End If
        Next
    End Sub

    Public Shared Function DateCheck(column As String) As String
        Return "CHECK (" & column & " IS NULL OR " & column & " GLOB '[0-9][0-9][0-9][0-9]-[01][0-9]-[0-3][0-9] [0-2][0-9]:[0-5][0-9]:[0-5][0-9]')"
    End Function

    ' The expression-level constructs, in place.
    Private Shared Sub Rewrite(l As List(Of Tok), tables As IDictionary(Of String, String), scale As Func(Of String, Integer))
        Dim i As Integer = 0
        While i < l.Count
            Dim t As Tok = l(i)
            Dim lNext As Tok = If(i + 1 < l.Count, l(i + 1), New Tok("O"c, ""))
            If t.Is_("WITH") AndAlso lNext.Is_("(") AndAlso i + 3 < l.Count AndAlso l(i + 2).Is_("NOLOCK") AndAlso l(i + 3).Is_(")") Then
                l.RemoveRange(i, 4)
                Continue While
            End If
            If (t.Kind = "W"c OrElse t.Kind = "Q"c) AndAlso t.Text.ToLowerInvariant() = "dbo" AndAlso lNext.Is_(".") Then
                l.RemoveRange(i, 2)
                Continue While
            End If
            If t.Is_("INFORMATION_SCHEMA") AndAlso lNext.Is_(".") AndAlso i + 2 < l.Count AndAlso l(i + 2).Is_("COLUMNS") Then
                l.RemoveRange(i, 3)
                l.Insert(i, New Tok("X"c, "(select m.name collate nocase as table_name, p.name collate nocase as column_name, p.cid + 1 as ordinal_position " &
                                         "from sqlite_master m join pragma_table_info(m.name) p where m.type = 'table' and m.name <> 'tsql_objects')"))
            ElseIf t.Is_("LIKE") Then
                ' x like 'S[0-9B]' -> x regexp '<the same pattern as a regular expression>'
                t.Text = "REGEXP"
                If lNext.Kind = "S"c Then
                    lNext.Text = LikeRegex(lNext.Text)
                Else
                    Dim e As Integer = RightEnd(l, i + 1, True)
                    l.Insert(e + 1, New Tok("O"c, ")"))
                    l.InsertRange(i + 1, {New Tok("W"c, "tsql_likepattern"), New Tok("O"c, "(")})
                    i += 2
                End If
            ElseIf t.Kind = "S"c Then
                ' Every string literal shaped like one of DateForms is rewritten, wherever it
                ' stands. So select '15-Nov-2026' yields '2026-11-15 00:00:00' here, where SQL
                ' Server returns the text unchanged.
                t.Text = DateLiteral(t.Text)
            ElseIf t.Kind = "P"c AndAlso tables IsNot Nothing AndAlso tables.ContainsKey(t.Text) Then
                l(i) = New Tok("X"c, tables(t.Text))
            ElseIf t.Kind = "W"c AndAlso lNext.Is_("(") Then
                Select Case t.Text.ToLowerInvariant()
                    Case "isnull"
                        t.Text = "ifnull"
                    Case "left"
                        t.Text = "tsql_left"
                    Case "substring"
                        t.Text = "substr"
                    Case "convert"
                        ' convert(type, x[, style]) -> tsql_convert('type', x[, style])
                        Dim j As Integer = i + 2, lType As String = ""
                        While j < l.Count AndAlso Not (l(j).Is_(",") AndAlso Depth(l, i + 2, j) = 0)
                            lType &= l(j).Text
                            j += 1
                        End While
                        If j < l.Count Then lType &= Decimals(lType, l, j + 1, Pair(l, i + 1), scale)
                        l.RemoveRange(i + 2, j - i - 2)
                        l.Insert(i + 2, New Tok("S"c, lType))
                        t.Text = "tsql_convert"
                    Case "cast"
                        ' cast(x as type) -> tsql_convert('type', x)
                        Dim e As Integer = Pair(l, i + 1), a As Integer = e - 1
                        While a > i + 1 AndAlso Not l(a).Is_("AS")
                            a -= 1
                        End While
                        Dim lType As String = String.Concat(l.GetRange(a + 1, e - a - 1).Select(Function(x) x.Text))
                        lType &= Decimals(lType, l, i + 2, a, scale)
                        l.RemoveRange(a, e - a)
                        l.InsertRange(i + 2, {New Tok("S"c, lType), New Tok("O"c, ",")})
                        t.Text = "tsql_convert"
                    Case Else
                        If NotInTSql.Contains(t.Text) OrElse t.Text.StartsWith("tsql_", StringComparison.OrdinalIgnoreCase) Then
                            Throw New TSqlException(195, "'" & t.Text & "' is not a recognized built-in function name.")
                        End If
                End Select
            End If
            i += 1
        End While
        Top(l)
        Plus(l)
    End Sub

    ' "#s" when a number converted to text type typ keeps s decimals, as SQL Server writes a
    ' decimal(p,s): the number l(a) up to the value's end (a , or ) at depth 0 before b) is a
    ' convert(decimal(p,s), …) or adds up decimal columns.
    Private Shared Function Decimals(typ As String, l As List(Of Tok), a As Integer, b As Integer, scale As Func(Of String, Integer)) As String
        If Not CharTypes.Contains(Regex.Replace(typ, "\(.*", "").ToLowerInvariant()) Then Return ""
        If a + 6 < b AndAlso l(a).Is_("CONVERT", "CAST") AndAlso l(a + 2).Is_("DECIMAL", "NUMERIC") AndAlso l(a + 5).Is_(",") Then Return "#" & l(a + 6).Text
        Dim s As Integer = -1, d As Integer = 0
        For k As Integer = a To b - 1
            Dim t As Tok = l(k)
            If t.Is_("(") Then d += 1
            If t.Is_(")") Then d -= 1
            If d = 0 AndAlso t.Is_(",") Then Exit For
            If t.Kind = "W"c AndAlso l(k + 1).Is_("(") Then
                If Not t.Is_("SUM", "ISNULL", "MAX", "MIN", "ABS") Then Return ""
            ElseIf (t.Kind = "W"c OrElse t.Kind = "Q"c) AndAlso Not l(k + 1).Is_(".") Then
                If scale(t.Text) < 0 Then Return ""
                s = Math.Max(s, scale(t.Text))
            ElseIf Not (t.Is_("(", ")", ",", "+", "-", ".") OrElse (t.Kind = "N"c AndAlso Not t.Text.Contains("."))) Then
                Return ""
            End If
        Next
        Return If(s < 0, "", "#" & s)
    End Function

    ' select top n … -> select … limit n
    Private Shared Sub Top(l As List(Of Tok))
        For i As Integer = 0 To l.Count - 2
            If i >= l.Count OrElse Not l(i).Is_("SELECT") Then Continue For
            Dim j As Integer = i + 1
            If j < l.Count AndAlso l(j).Is_("DISTINCT", "ALL") Then j += 1
            If j + 1 >= l.Count OrElse Not l(j).Is_("TOP") Then Continue For
            Dim n As String, lCount As Integer = 2
            If l(j + 1).Is_("(") Then
                Dim e As Integer = Pair(l, j + 1)
                n = Render(l.GetRange(j + 2, e - j - 2))
                lCount = e - j + 1
            Else
                n = l(j + 1).Text
            End If
            l.RemoveRange(j, lCount)
            Dim k As Integer = i, d As Integer = 0
            While k < l.Count
                If l(k).Is_("(") Then d += 1
                If l(k).Is_(")") Then
                    If d = 0 Then Exit While
                    d -= 1
                End If
                k += 1
            End While
            l.Insert(k, New Tok("X"c, "LIMIT " & n))
        Next
    End Sub

    ' a + b -> tsql_add(a, b), which adds numbers and joins text as SQL Server does.
    Private Shared Sub Plus(l As List(Of Tok))
        Dim i As Integer = 1
        While i < l.Count
            If l(i).Is_("+") AndAlso EndsOperand(l(i - 1)) Then
                Dim s As Integer = LeftStart(l, i - 1), e As Integer = RightEnd(l, i + 1, False)
                Dim r As List(Of Tok) = l.GetRange(i + 1, e - i)
                Plus(r)
                Dim x As New Tok("X"c, "tsql_add(" & Render(l.GetRange(s, i - s)) & ", " & Render(r) & ")")
                l.RemoveRange(s, e - s + 1)
                l.Insert(s, x)
                i = s
            End If
            i += 1
        End While
    End Sub

    Private Shared Function EndsOperand(t As Tok) As Boolean
        If t.Kind = "O"c Then Return t.Text = ")"
        Return t.Kind <> "W"c OrElse t.Is_("END") OrElse Not Keywords.Contains(t.Text)
    End Function

    ' The first token of the operand left of a + at l(j + 1): + and - bind left to right, * / % tighter.
    Private Shared Function LeftStart(l As List(Of Tok), j As Integer) As Integer
        Dim s As Integer = j + 1, k As Integer = j
        While k >= 0
            Dim t As Tok = l(k)
            If t.Is_(")") OrElse t.Is_("END") Then
                k = PairBack(l, k)
            ElseIf Not (t.Is_(".", "*", "/", "%", "-", "+", "~") OrElse (t.Kind <> "O"c AndAlso EndsOperand(t))) Then
                Exit While
            End If
            s = k
            k -= 1
        End While
        Return s
    End Function

    ' The last token of the operand that starts at l(j): one term (signs, a value, name, call, group
    ' or case, and * / % terms), or with additive, a chain of such terms joined by + and -.
    Private Shared Function RightEnd(l As List(Of Tok), j As Integer, additive As Boolean) As Integer
        Dim k As Integer = j
        Do
            While k < l.Count - 1 AndAlso l(k).Is_("-", "+", "~")
                k += 1
            End While
            If k >= l.Count Then Throw New TSqlException(102, "Incorrect syntax near '+'.")
            If l(k).Is_("(") OrElse l(k).Is_("CASE") Then
                k = Pair(l, k)
            Else
                While k + 2 < l.Count AndAlso l(k + 1).Is_(".")
                    k += 2
                End While
                If k + 1 < l.Count AndAlso l(k).Kind = "W"c AndAlso l(k + 1).Is_("(") Then k = Pair(l, k + 1)
                If k + 2 < l.Count AndAlso l(k + 1).Is_("OVER") AndAlso l(k + 2).Is_("(") Then k = Pair(l, k + 2)
            End If
            If k + 2 < l.Count AndAlso (l(k + 1).Is_("*", "/", "%") OrElse (additive AndAlso l(k + 1).Is_("+", "-"))) Then
                k += 2
            Else
                Return k
            End If
        Loop
    End Function

    ' The index of the ) or END that closes the ( or CASE at l(i).
    Private Shared Function Pair(l As List(Of Tok), i As Integer) As Integer
        Dim lOpen As String = If(l(i).Is_("("), "(", "CASE"), lClose As String = If(lOpen = "(", ")", "END"), d As Integer = 0
        For k As Integer = i To l.Count - 1
            If l(k).Is_(lOpen) Then d += 1
            If l(k).Is_(lClose) Then d -= 1
            If d = 0 Then Return k
        Next
        Throw New TSqlException(102, "Incorrect syntax near '" & l(l.Count - 1).Text & "'.")
    End Function

    ' The index of the ( or CASE that opens the ) or END at l(i).
    Private Shared Function PairBack(l As List(Of Tok), i As Integer) As Integer
        Dim lClose As String = If(l(i).Is_(")"), ")", "END"), lOpen As String = If(lClose = ")", "(", "CASE"), d As Integer = 0
        For k As Integer = i To 0 Step -1
            If l(k).Is_(lClose) Then d += 1
            If l(k).Is_(lOpen) Then d -= 1
            If d = 0 Then Return k
        Next
        Throw New TSqlException(102, "Incorrect syntax near '" & l(i).Text & "'.")
    End Function

    ' update A set A.x = … from T A inner join Z z on (c) where w
    '   -> update T as A set x = … from Z z where (c) and (w)
    Private Shared Function UpdateFrom(l As List(Of Tok)) As String
        Dim lSet As Integer = FindTop(l, 0, "SET"), lFrom As Integer = FindTop(l, lSet, "FROM")
        Dim lWhere As Integer = FindTop(l, lSet, "WHERE")
        If lSet < 0 Then Throw New TSqlException(102, "Incorrect syntax near '" & l(l.Count - 1).Text & "'.")
        Dim lEnd As Integer = If(lFrom > 0, lFrom, If(lWhere > 0, lWhere, l.Count))
        Dim lSets As New List(Of String), lPart As New List(Of Tok)
        For k As Integer = lSet + 1 To lEnd
            If k = lEnd OrElse (l(k).Is_(",") AndAlso Depth(l, lSet, k) = 0) Then
                If lPart.Count > 2 AndAlso lPart(1).Is_(".") Then lPart.RemoveRange(0, 2)
                lSets.Add(Render(lPart))
                lPart.Clear()
            Else
                lPart.Add(l(k))
            End If
        Next
        Dim lTarget As String = Render(l.GetRange(1, lSet - 1))
        Dim lCond As String = Nothing, lRest As New List(Of Tok)
        If lFrom > 0 Then
            Dim lFromList As List(Of Tok) = l.GetRange(lFrom + 1, If(lWhere > 0, lWhere, l.Count) - lFrom - 1)
            Dim lTable As String = Render(lFromList.GetRange(0, 1)), k As Integer = 1
            If k < lFromList.Count AndAlso lFromList(k).Is_("AS") Then k += 1
            Dim lAlias As String = lTable
            If k < lFromList.Count AndAlso lFromList(k).Kind <> "O"c AndAlso Not Keywords.Contains(lFromList(k).Text) Then
                lAlias = lFromList(k).Text
                k += 1
            End If
            If Not String.Equals(lTarget.Trim(""""c), lAlias.Trim(""""c), StringComparison.OrdinalIgnoreCase) Then
                Throw New TSqlException(50000, "The stand-in updates only the first table of FROM (" & lAlias & "), not " & lTarget & ".")
            End If
            lTarget = lTable & " AS " & lAlias
            lRest = lFromList.GetRange(k, lFromList.Count - k)
            If lRest.Count > 0 AndAlso lRest(0).Is_(",") Then
                lRest.RemoveAt(0)
            ElseIf lRest.Count > 0 Then
                Dim j As Integer = If(lRest(0).Is_("INNER"), 1, 0)
                If Not lRest(j).Is_("JOIN") Then Throw New TSqlException(50000, "The stand-in updates through inner joins only.")
                Dim lOn As Integer = FindTop(lRest, j, "ON"), e As Integer = lOn + 1
                While e < lRest.Count AndAlso Not ((lRest(e).Is_("INNER", "LEFT", "RIGHT", "JOIN", "CROSS", "FULL", ",")) AndAlso Depth(lRest, lOn, e) = 0)
                    e += 1
                End While
                lCond = Render(lRest.GetRange(lOn + 1, e - lOn - 1))
                Dim lJoined As List(Of Tok) = lRest.GetRange(j + 1, lOn - j - 1)
                lJoined.AddRange(lRest.GetRange(e, lRest.Count - e))
                lRest = lJoined
            End If
        End If
        Dim lSql As String = "UPDATE " & lTarget & " SET " & String.Join(", ", lSets)
        If lRest.Count > 0 Then lSql &= " FROM " & Render(lRest)
        Dim lWhereText As String = If(lWhere > 0, Render(l.GetRange(lWhere + 1, l.Count - lWhere - 1)), Nothing)
        If lCond IsNot Nothing AndAlso lWhereText IsNot Nothing Then
            lSql &= " WHERE (" & lCond & ") AND (" & lWhereText & ")"
        ElseIf lCond IsNot Nothing OrElse lWhereText IsNot Nothing Then
            lSql &= " WHERE " & If(lCond, lWhereText)
        End If
        Return lSql
    End Function

    ' The index of the first word after start outside parentheses, or -1.
    Private Shared Function FindTop(l As List(Of Tok), start As Integer, word As String) As Integer
        For k As Integer = Math.Max(start, 0) To l.Count - 1
            If l(k).Is_(word) AndAlso Depth(l, Math.Max(start, 0), k) = 0 Then Return k
        Next
        Return -1
    End Function

    Private Shared Function Depth(l As List(Of Tok), start As Integer, k As Integer) As Integer
        Dim d As Integer = 0
        For j As Integer = start To k - 1
            If l(j).Is_("(") Then d += 1
            If l(j).Is_(")") Then d -= 1
        Next
        Return d
    End Function

    Private Shared Function Render(l As IEnumerable(Of Tok)) As String
        Return String.Join(" ", l.Select(Function(t)
                                              Select Case t.Kind
                                                  Case "S"c : Return "'" & t.Text.Replace("'", "''") & "'"
                                                  Case "Q"c : Return """" & t.Text.Replace("""", """""") & """"
                                                  Case Else : Return t.Text
                                              End Select
                                          End Function))
    End Function

    Private Shared Function Tokenize(sql As String) As List(Of Tok)
        Dim l As New List(Of Tok), i As Integer = 0, n As Integer = sql.Length
        While i < n
            Dim c As Char = sql(i), s As Integer = i
            If Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf c = "-"c AndAlso i + 1 < n AndAlso sql(i + 1) = "-"c Then
                While i < n AndAlso sql(i) <> vbLf
                    i += 1
                End While
            ElseIf c = "/"c AndAlso i + 1 < n AndAlso sql(i + 1) = "*"c Then
                Dim e As Integer = sql.IndexOf("*/", i + 2)
                i = If(e < 0, n, e + 2)
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso sql(i + 1) = "'"c) Then
                If c <> "'"c Then i += 1
                Dim sb As New StringBuilder
                i += 1
                Do
                    If i >= n Then Throw New TSqlException(105, "Unclosed quotation mark after the character string '" & sb.ToString() & "'.")
                    If sql(i) = "'"c AndAlso i + 1 < n AndAlso sql(i + 1) = "'"c Then
                        sb.Append("'"c)
                        i += 2
                    ElseIf sql(i) = "'"c Then
                        i += 1
                        Exit Do
                    Else
                        sb.Append(sql(i))
                        i += 1
                    End If
                Loop
                l.Add(New Tok("S"c, sb.ToString(), s))
            ElseIf c = "["c OrElse c = """"c Then
                Dim lClose As Char = If(c = "["c, "]"c, """"c), sb As New StringBuilder
                i += 1
                While i < n AndAlso Not (sql(i) = lClose AndAlso Not (i + 1 < n AndAlso sql(i + 1) = lClose))
                    If sql(i) = lClose Then i += 1
                    sb.Append(sql(i))
                    i += 1
                End While
                i += 1
                l.Add(New Tok("Q"c, sb.ToString(), s))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(sql(i + 1))) Then
                While i < n AndAlso (Char.IsDigit(sql(i)) OrElse sql(i) = "."c)
                    i += 1
                End While
                If i + 1 < n AndAlso (sql(i) = "e"c OrElse sql(i) = "E"c) AndAlso (Char.IsDigit(sql(i + 1)) OrElse sql(i + 1) = "-"c OrElse sql(i + 1) = "+"c) Then
                    i += 2
                    While i < n AndAlso Char.IsDigit(sql(i))
                        i += 1
                    End While
                End If
                l.Add(New Tok("N"c, sql.Substring(s, i - s), s))
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c OrElse c = "@"c Then
                i += 1
                While i < n AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse "_#@$".IndexOf(sql(i)) >= 0)
                    i += 1
                End While
                l.Add(New Tok(If(c = "@"c, "P"c, "W"c), sql.Substring(s, i - s), s))
            Else
                Dim lTwo As String = If(i + 1 < n, sql.Substring(i, 2), "")
                If {"<>", "!=", ">=", "<=", "!<", "!>"}.Contains(lTwo) Then
                    l.Add(New Tok("O"c, lTwo, s))
                    i += 2
                Else
                    l.Add(New Tok("O"c, c.ToString(), s))
                    i += 1
                End If
            End If
        End While
        Return l
    End Function

    ' '15-Nov-2026' (as the code formats dd-MMM-yyyy) -> '2026-11-15 00:00:00', the stored form of a date.
    Private Shared Function DateLiteral(s As String) As String
        Dim d As DateTime
        If s.Length >= 9 AndAlso s.Length <= 20 AndAlso DateTime.TryParseExact(s, DateForms, Inv, DateTimeStyles.None, d) Then Return d.ToString(DbDate, Inv)
        Return s
    End Function

    ' A like pattern (% _ [set] [^set]) as a case-insensitive regular expression.
    Friend Shared Function LikeRegex(p As String) As String
        ' (?is) makes every pattern case-insensitive, whatever the column's collation. SQL
        ' Server's LIKE follows the collation of the operands.
        Dim sb As New StringBuilder("(?is)\A"), i As Integer = 0
        While i < p.Length
            Dim c As Char = p(i), e As Integer = If(c = "["c, p.IndexOf("]"c, i + 1), -1)
            If c = "%"c Then
                sb.Append(".*")
            ElseIf c = "_"c Then
                sb.Append("."c)
            ElseIf e > i + 1 Then
                sb.Append("[" & p.Substring(i + 1, e - i - 1).Replace("\", "\\") & "]")
                i = e
            Else
                sb.Append(Regex.Escape(c.ToString()))
            End If
            i += 1
        End While
        Return sb.Append("\z").ToString()
    End Function

#Region "Values as SQL Server treats them"

    ' A stored date ('yyyy-MM-dd HH:mm:ss' text).
    Public Shared Function AsDate(v As Object, ByRef d As DateTime) As Boolean
        Return TypeOf v Is String AndAlso CStr(v).Length = 19 AndAlso DateTime.TryParseExact(CStr(v), DbDate, Inv, DateTimeStyles.None, d)
    End Function

    Public Shared Function TextOf(v As Object) As String
        ' A Double prints with up to ten decimals, so 1.23456789 stays '1.23456789'. SQL Server's
        ' convert of a float with style 0 keeps at most six significant digits, giving '1.23457'.
        If TypeOf v Is Double Then Return CDbl(v).ToString("0.##########", Inv)
        Return Convert.ToString(v, Inv)
    End Function

    Private Shared Function Failed(v As Object, typ As String) As TSqlException
        Return New TSqlException(245, "Conversion failed when converting the nvarchar value '" & TextOf(v) & "' to data type " & typ & ".")
    End Function

    ' Number + number adds, text + text joins, date + number adds days, text + number converts the text.
    Friend Shared Function Add(a As Object, b As Object) As Object
        If IsDBNull(a) OrElse IsDBNull(b) Then Return DBNull.Value
        Dim d As DateTime
        If TypeOf a Is String AndAlso TypeOf b Is String Then Return CStr(a) & CStr(b)
        If AsDate(a, d) Then Return d.AddDays(CDbl(b)).ToString(DbDate, Inv)
        If AsDate(b, d) Then Return d.AddDays(CDbl(a)).ToString(DbDate, Inv)
        a = Number(a)
        b = Number(b)
        If TypeOf a Is Long AndAlso TypeOf b Is Long Then Return CLng(a) + CLng(b)
        Return CDbl(a) + CDbl(b)
    End Function

    Private Shared Function Number(v As Object) As Object
        If Not TypeOf v Is String Then Return v
        Dim lLong As Long, lDouble As Double
        If Long.TryParse(CStr(v).Trim(), NumberStyles.AllowLeadingSign, Inv, lLong) Then Return lLong
        ' Text that parses only as a decimal is accepted here, so '1.5' + 1 gives 2.5. SQL Server
        ' converts that text to int and raises error 245.
        If Double.TryParse(CStr(v).Trim(), NumberStyles.Float, Inv, lDouble) Then Return lDouble
        Throw Failed(v, "int")
    End Function

    ' convert(type, v[, style]) for the types the code converts to.
    Friend Shared Function ConvertTo(typ As String, v As Object, style As Integer) As Object
        If v Is Nothing OrElse IsDBNull(v) Then Return DBNull.Value
        Dim m As Match = Regex.Match(typ.ToLowerInvariant(), "^(\w+)(?:\((\w+)(?:,(\d+))?\))?(?:#(\d+))?$")
        Dim lBase As String = m.Groups(1).Value, a1 As String = m.Groups(2).Value, a2 As String = m.Groups(3).Value
        Dim d As DateTime, lIsDate As Boolean = AsDate(v, d), s As String = If(TypeOf v Is String, CStr(v).Trim(), "")
        Select Case lBase
            Case "varchar", "nvarchar", "char", "nchar", "text", "ntext"
                Dim lText As String = If(lIsDate, DateText(d, style), TextOf(v))
                If m.Groups(4).Success AndAlso Not TypeOf v Is String Then lText = Convert.ToDecimal(v, Inv).ToString("F" & m.Groups(4).Value, Inv)
                Dim n As Integer = If(a1 = "", 30, If(a1 = "max", Integer.MaxValue, CInt(a1)))
                ' Text too long for n is cut, so convert(varchar(2), 123) gives '12' here. SQL
                ' Server returns '*' for an integer and raises an overflow error for a decimal.
                Return If(lText.Length > n, lText.Substring(0, n), lText)
            Case "int", "bigint", "smallint", "tinyint"
                Dim x As Decimal, lLong As Long
                If TypeOf v Is String Then
                    If s <> "" AndAlso Not Long.TryParse(s, NumberStyles.AllowLeadingSign, Inv, lLong) Then Throw Failed(v, lBase)
                    x = lLong
                Else
                    x = Decimal.Truncate(Convert.ToDecimal(v, Inv))
                End If
                Dim lMax As Decimal = If(lBase = "bigint", Long.MaxValue, If(lBase = "int", Integer.MaxValue, If(lBase = "smallint", Short.MaxValue, 255)))
                If x > lMax OrElse x < If(lBase = "tinyint", 0, -lMax - 1) Then Throw New TSqlException(8115, "Arithmetic overflow error converting expression to data type " & lBase & ".")
                Return CLng(x)
            Case "decimal", "numeric", "money"
                Dim p As Integer = If(lBase = "money", 19, If(a1 = "", 18, CInt(a1))), sc As Integer = If(lBase = "money", 4, If(a2 = "", 0, CInt(a2)))
                Dim x As Decimal
                If TypeOf v Is String Then
                    If Not Decimal.TryParse(s, NumberStyles.Float, Inv, x) Then Throw New TSqlException(8114, "Error converting data type nvarchar to numeric.")
                Else
                    x = Convert.ToDecimal(v, Inv)
                End If
                x = Math.Round(x, sc, MidpointRounding.AwayFromZero)
                If p - sc < 29 AndAlso Math.Abs(x) >= CDec(10 ^ (p - sc)) Then Throw New TSqlException(8115, "Arithmetic overflow error converting numeric to data type numeric.")
                ' A decimal with a scale comes back as a Double, so its value is binary floating
                ' point rather than SQL Server's exact decimal. A scale of 0 gives a Long.
                Return If(sc = 0, CObj(CLng(x)), CObj(CDbl(x)))
            Case "float", "real"
                Dim x As Double
                If TypeOf v Is String Then
                    If Not Double.TryParse(s, NumberStyles.Float, Inv, x) Then Throw New TSqlException(8114, "Error converting data type nvarchar to float.")
                    Return x
                End If
                Return Convert.ToDouble(v, Inv)
            Case "bit"
                ' Text that is not true, false or a number fails here with error 245 naming int,
                ' not bit.
                If TypeOf v Is String Then Return If(s.ToLowerInvariant() = "true", 1L, If(s.ToLowerInvariant() = "false", 0L, If(CDbl(Number(v)) <> 0, 1L, 0L)))
                Return If(Convert.ToDouble(v, Inv) <> 0, 1L, 0L)
            Case "datetime", "date", "smalldatetime", "datetime2"
                If Not lIsDate Then
                    Dim lForms As String() = If(style = 103, {"d/M/yyyy", "d/M/yyyy HH:mm:ss"}, If(style = 105, {"d-M-yyyy", "d-M-yyyy HH:mm:ss"},
                        {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss", "d-MMM-yyyy", "d MMM yyyy", "MMM d yyyy", "M/d/yyyy", "M/d/yyyy HH:mm:ss", "M-d-yyyy", "yyyyMMdd"}))
                    ' Only the listed forms parse, and none of them has fractions of a second.
                    ' Text such as '2026-11-15 10:20:30.500' therefore fails here with 241, while
                    ' SQL Server's datetime accepts it.
                    If Not TypeOf v Is String OrElse Not DateTime.TryParseExact(s, lForms, Inv, DateTimeStyles.AllowWhiteSpaces, d) Then
                        Throw New TSqlException(241, "Conversion failed when converting date and/or time from character string.")
                    End If
                End If
                ' A date keeps ' 00:00:00' in its stored form, so a later text conversion writes
                ' it as a datetime: style 0 gives 'Nov 15 2026 12:00AM'. SQL Server's date type
                ' writes '2026-11-15'.
                Return If(lBase = "date", d.Date, d).ToString(DbDate, Inv)
        End Select
        Throw New TSqlException(243, "Type " & lBase & " is not a defined system type.")
    End Function

    ' A date as convert(varchar, d, style) writes it.
    Private Shared Function DateText(d As DateTime, style As Integer) As String
        Select Case style
            Case 101 : Return d.ToString("MM/dd/yyyy", Inv)
            Case 103 : Return d.ToString("dd/MM/yyyy", Inv)
            Case 104 : Return d.ToString("dd.MM.yyyy", Inv)
            Case 105 : Return d.ToString("dd-MM-yyyy", Inv)
            Case 106 : Return d.ToString("dd MMM yyyy", Inv)
            Case 112 : Return d.ToString("yyyyMMdd", Inv)
            Case 23 : Return d.ToString("yyyy-MM-dd", Inv)
            Case 120 : Return d.ToString(DbDate, Inv)
            ' Stored dates hold whole seconds only, so style 121 always ends in .000 here. SQL
            ' Server's datetime keeps milliseconds.
            Case 121 : Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
            Case Else : Return d.ToString("MMM ", Inv) & d.Day.ToString(Inv).PadLeft(2) & d.ToString(" yyyy ", Inv) & d.ToString("h:mmtt", Inv).PadLeft(7)
        End Select
    End Function

    Friend Shared Function Left(v As Object, n As Object) As Object
        If IsDBNull(v) OrElse IsDBNull(n) Then Return DBNull.Value
        Dim k As Long = Convert.ToInt64(n, Inv)
        If k < 0 Then Throw New TSqlException(536, "Invalid length parameter passed to the left function.")
        Return TextOf(v).Substring(0, CInt(Math.Min(k, TextOf(v).Length)))
    End Function

#End Region

End Class

#Region "SQLite functions"

<SqliteFunction(Name:="tsql_add", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class TSqlAddFunction
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Return TSqlTranslator.Add(args(0), args(1))
    End Function
End Class

<SqliteFunction(Name:="tsql_convert", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Public Class TSqlConvertFunction
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Return TSqlTranslator.ConvertTo(CStr(args(0)), args(1), If(args.Length > 2 AndAlso Not IsDBNull(args(2)), CInt(args(2)), 0))
    End Function
End Class

<SqliteFunction(Name:="tsql_left", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class TSqlLeftFunction
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Return TSqlTranslator.Left(args(0), args(1))
    End Function
End Class

<SqliteFunction(Name:="tsql_likepattern", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class TSqlLikePatternFunction
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsDBNull(args(0)) Then Return DBNull.Value
        Return TSqlTranslator.LikeRegex(TSqlTranslator.TextOf(args(0)))
    End Function
End Class

' x REGEXP p (a translated like) calls regexp(p, x).
<SqliteFunction(Name:="regexp", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class TSqlRegexpFunction
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsDBNull(args(0)) OrElse IsDBNull(args(1)) Then Return DBNull.Value
        Return If(Regex.IsMatch(TSqlTranslator.TextOf(args(1)), CStr(args(0))), 1L, 0L)
    End Function
End Class

#End Region
