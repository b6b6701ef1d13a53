' SQL Server stand-in: a TDS server on 127.0.0.1 that runs DorreTra's T-SQL on SQLite files named dataDir/<Initial Catalog>.db.

''' <summary>
''' Listens on 127.0.0.1:port for SqlClient connections (Encrypt off). Each connection gets its own
''' SQLite connection to dataDir/&lt;Initial Catalog&gt;.db; a missing file is made from data/schema.sql
''' and data/sample-001.sql beside this assembly.
''' </summary>
Public Class TdsServer
    Private ReadOnly mPort As Integer
    Private ReadOnly mDataDir As String
    Private mListener As TcpListener
    Private ReadOnly mSessions As New List(Of TdsSession)

    Public Sub New(port As Integer, dataDir As String)
        mPort = port
        mDataDir = dataDir
        TSqlTranslator.RegisterFunctions()
    End Sub

    Public Sub Start()
        Directory.CreateDirectory(mDataDir)
        mListener = New TcpListener(IPAddress.Loopback, mPort)
        mListener.Start()
        Dim t As New Thread(AddressOf Accept) With {.IsBackground = True}
        t.Start()
    End Sub

    Public Sub [Stop]()
        mListener.Stop()
        Dim lOpen As TdsSession()
        SyncLock mSessions
            lOpen = mSessions.ToArray()
        End SyncLock
        For Each s As TdsSession In lOpen
            s.Close()
        Next
    End Sub

    Private Sub Accept()
        Try
            Do
                Dim s As New TdsSession(Me, mListener.AcceptTcpClient())
                SyncLock mSessions
                    mSessions.Add(s)
                End SyncLock
                Dim t As New Thread(AddressOf s.Run) With {.IsBackground = True}
                t.Start()
            Loop
        Catch ex As Exception
            ' stopped
        End Try
    End Sub

    Friend Sub Ended(s As TdsSession)
        SyncLock mSessions
            mSessions.Remove(s)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Opens dataDir/name.db, making it from the schema and the sample rows on first use.
    ''' </summary>
    Friend Function OpenDatabase(name As String) As SqliteConnection
        Dim lPath As String = Path.Combine(mDataDir, name & ".db")
        SyncLock GetType(TdsServer)
            If File.Exists(lPath) Then Return Store.Open(lPath)
            Dim lData As String = Path.Combine(Path.GetDirectoryName(GetType(TdsServer).Assembly.Location), "data")
            Dim cn As SqliteConnection = Store.Open(lPath)
            Try
                Dim r As New TSqlRunner(cn)
                For Each lScript As String In {"schema.sql", "sample-001.sql"}
                    ' Any database name a login asks for gets a fresh file built from the two
                    ' scripts, while SQL Server fails the login with error 4060 for a database
                    ' that does not exist.
                    r.Run(File.ReadAllText(Path.Combine(lData, lScript)), Nothing, Nothing, Sub(o)
                                                                                           End Sub)
                Next
            Catch
                cn.Close()
                File.Delete(lPath)
                Throw
            End Try
            Return cn
        End SyncLock
    End Function
End Class

''' <summary>
''' One client connection: prelogin (no encryption), Login7, SQL batches and RPC calls, answered
''' with TDS 7.4 tokens in packets of at most 4096 bytes.
''' </summary>
Friend Class TdsSession
    Private ReadOnly mServer As TdsServer
    Private ReadOnly mClient As TcpClient
    Private ReadOnly mStream As NetworkStream
    Private mRunner As TSqlRunner
    Private mPacket As Byte
    ' SQL_Latin1_General_CP1_CI_AS
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Public Sub New(server As TdsServer, client As TcpClient)
        mServer = server
        mClient = client
        mStream = client.GetStream()
    End Sub

    ' Ends the connection; its thread then closes the database.
    Public Sub Close()
        mClient.Close()
    End Sub

    Public Sub Run()
        Try
            Do
                Dim lType As Byte
                Dim m As Byte() = Receive(lType)
                If m Is Nothing Then Exit Do
                Select Case lType
                    ' prelogin: version 15.0.2000, encryption not supported, no instance name, no MARS
                    Case 18 : Send({0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF, 15, 0, 7, &HD0, 0, 0, 2, 0, 0})
                    Case 16 : Login(m)
                    Case 1 : Respond(Sub(report) mRunner.Run(Encoding.Unicode.GetString(m, BitConverter.ToInt32(m, 0), m.Length - BitConverter.ToInt32(m, 0)), Nothing, Nothing, report), False)
                    Case 3 : Rpc(m)
                    ' Attention is acknowledged with DONE status 0x20, but each request has
                    ' already run to its end before this message is read, so nothing is cancelled.
                    Case 6 : Respond(Nothing, False, &H20)
                    ' Transaction manager requests, which SqlClient sends for BeginTransaction,
                    ' and bulk load data are refused here with error 50000, though SQL Server
                    ' handles both.
                    Case Else : Respond(Sub(report) Throw New TSqlException(50000, "The stand-in does not take TDS messages of type " & lType & "."), False)
                End Select
            Loop
        Catch ex As Exception
            ' the client went away or sent what is not TDS
        Finally
            mClient.Close()
            If mRunner IsNot Nothing Then mRunner.Close()
            mServer.Ended(Me)
        End Try
    End Sub

    ' One message: the payloads of its packets up to the one marked end of message.
    Private Function Receive(ByRef type As Byte) As Byte()
        Dim ms As New MemoryStream, h(7) As Byte
        Do
            If Not ReadAll(h) Then Return Nothing
            type = h(0)
            Dim b((CInt(h(2)) << 8 Or h(3)) - 9) As Byte
            If Not ReadAll(b) Then Return Nothing
            ms.Write(b, 0, b.Length)
            If (h(1) And 1) <> 0 Then Return ms.ToArray()
        Loop
    End Function

    Private Function ReadAll(b As Byte()) As Boolean
        Dim n As Integer = 0
        While n < b.Length
            Dim k As Integer = mStream.Read(b, n, b.Length - n)
            If k = 0 Then Return False
            n += k
        End While
        Return True
    End Function

    Private Sub Send(payload As Byte())
        Dim lAt As Integer = 0
        Do
            ' Packets are fixed at 4096 bytes, and the packet size a client asks for at login is
            ' never agreed, where SQL Server confirms it with an ENVCHANGE token.
            Dim n As Integer = Math.Min(4088, payload.Length - lAt)
            Dim p(n + 7) As Byte
            p(0) = 4
            p(1) = If(lAt + n = payload.Length, CByte(1), CByte(0))
            p(2) = CByte((n + 8) >> 8)
            p(3) = CByte((n + 8) And 255)
            mPacket = CByte((mPacket + 1) And 255)
            p(6) = mPacket
            Array.Copy(payload, lAt, p, 8, n)
            mStream.Write(p, 0, p.Length)
            lAt += n
        Loop While lAt < payload.Length
    End Sub

    Private Sub Login(m As Byte())
        ' The user name and password in the Login7 message are never read, so every login succeeds
        ' as long as the database opens.
        Dim lDb As String = Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, 68), BitConverter.ToUInt16(m, 70) * 2)
        If lDb = "" Then lDb = "master"
        Dim ms As New MemoryStream, w As New BinaryWriter(ms)
        Try
            mRunner = New TSqlRunner(mServer.OpenDatabase(lDb))
        Catch ex As Exception
            WriteError(w, New TSqlException(4060, "Cannot open database """ & lDb & """ requested by the login. The login failed. " & ex.Message))
            Done(w, &HFD, 2, 0, 0)
            Send(ms.ToArray())
            Exit Sub
        End Try
        ' ENVCHANGE database, ENVCHANGE collation, LOGINACK, DONE
        w.Write(CByte(&HE3))
        w.Write(CUShort(3 + 2 * (lDb.Length + 6)))
        w.Write(CByte(1))
        BVarChar(w, lDb)
        BVarChar(w, "master")
        w.Write(CByte(&HE3))
        w.Write(CUShort(8))
        w.Write(CByte(7))
        w.Write(CByte(5))
        w.Write(Collation)
        w.Write(CByte(0))
        Dim lProg As String = "Microsoft SQL Server"
        w.Write(CByte(&HAD))
        w.Write(CUShort(10 + 2 * lProg.Length))
        w.Write(New Byte() {1, &H74, 0, 0, 4})
        BVarChar(w, lProg)
        w.Write(New Byte() {15, 0, 7, &HD0})
        Done(w, &HFD, 0, 0, 0)
        Send(ms.ToArray())
    End Sub

    ' An RPC: sp_executesql (statement, declarations, values) or a procedure called by name.
    Private Sub Rpc(m As Byte())
        Dim lProc As String = Nothing
        Dim lParams As New List(Of KeyValuePair(Of String, Object))
        Dim lError As Exception = Nothing
        Try
            Dim r As New TdsReader(m, BitConverter.ToInt32(m, 0))
            Dim n As Integer = r.U16()
            lProc = If(n = &HFFFF, If(r.U16() = 10, "sp_executesql", "?"), r.Text(n))
            r.U16()
            While r.Pos < m.Length AndAlso m(r.Pos) <> &HFF AndAlso m(r.Pos) <> &H80
                Dim lName As String = r.Text(r.U8())
                ' The parameter status byte is skipped, so OUTPUT parameters never come back in
                ' RETURNVALUE tokens as they do from SQL Server.
                r.U8()
                lParams.Add(New KeyValuePair(Of String, Object)(lName, r.Value(r.ReadType())))
            End While
        Catch ex As Exception
            lError = ex
        End Try
        Respond(Sub(report)
                    If lError IsNot Nothing Then Throw lError
                    mRunner.Call(lProc, lParams, report)
                End Sub, True)
    End Sub

    ' Runs the work and sends its results, row counts and any error as one reply.
    Private Sub Respond(work As Action(Of Action(Of TSqlOutcome)), inProc As Boolean, Optional status As UShort = 0)
        Dim ms As New MemoryStream, w As New BinaryWriter(ms)
        Try
            If work IsNot Nothing Then work(Sub(o) WriteOutcome(w, o, If(inProc, CByte(&HFF), CByte(&HFD))))
            If inProc Then
                ' The return status is always 0, whereas SQL Server sends the value of the
                ' procedure's RETURN.
                w.Write(CByte(&H79))
                w.Write(0)
            End If
        Catch ex As Exception
            WriteError(w, TSqlTranslator.ServerError(ex, Nothing))
            status = 2
        End Try
        Done(w, If(inProc, CByte(&HFE), CByte(&HFD)), status, 0, 0)
        Send(ms.ToArray())
    End Sub

    Private Shared Sub WriteOutcome(w As BinaryWriter, o As TSqlOutcome, doneToken As Byte)
        If o.Names IsNot Nothing Then
            Dim n As Integer = o.Names.Length
            Dim lKind(n - 1) As Char, lPrec(n - 1) As Byte, lScale(n - 1) As Byte
            w.Write(CByte(&H81))
            w.Write(CUShort(n))
            For i As Integer = 0 To n - 1
                lKind(i) = TdsType(o.Decls(i), o.Rows, i, lPrec(i), lScale(i))
                w.Write(0)
                ' Every column is flagged nullable whatever its definition, unlike SQL Server.
                w.Write(CUShort(1))
                Select Case lKind(i)
                    Case "I"c, "L"c : w.Write(New Byte() {&H26, If(lKind(i) = "I"c, CByte(4), CByte(8))})
                    Case "B"c : w.Write(New Byte() {&H68, 1})
                    Case "F"c : w.Write(New Byte() {&H6D, 8})
                    Case "T"c : w.Write(New Byte() {&H6F, 8})
                    Case "D"c : w.Write(New Byte() {&H6A, 17, lPrec(i), lScale(i)})
                    Case Else
                        w.Write(CByte(&HE7))
                        w.Write(If(lKind(i) = "M"c, CUShort(&HFFFF), CUShort(8000)))
                        w.Write(Collation)
                End Select
                BVarChar(w, o.Names(i))
            Next
            For Each lRow As Object() In o.Rows
                w.Write(CByte(&HD1))
                For i As Integer = 0 To n - 1
                    WriteValue(w, lKind(i), lScale(i), lRow(i))
                Next
            Next
        End If
        Done(w, doneToken, CUShort(1 Or If(o.HasCount, &H10, 0)), o.Command, o.Count)
    End Sub

    ' The TDS type of a column from its SQLite declared type: I int, L bigint, B bit, F float,
    ' D decimal(p,s), T datetime, S nvarchar(4000), M nvarchar(max).
    Private Shared Function TdsType(decl As String, rows As List(Of Object()), i As Integer, ByRef p As Byte, ByRef s As Byte) As Char
        Dim d As String = decl.ToUpperInvariant()
        ' char and varchar columns go out as nvarchar, and the choice between nvarchar(4000) and
        ' nvarchar(max) rests on the lengths of the values rather than on the declared type as in
        ' SQL Server.
        If d.Contains("CHAR") OrElse d.Contains("TEXT") OrElse d = "" Then
            Return If(rows.Any(Function(r) TSqlTranslator.TextOf(r(i)).Length > 4000), "M"c, "S"c)
        ElseIf d.StartsWith("DATE") OrElse d = "SMALLDATETIME" Then
            Return "T"c
        ElseIf d.Contains("BIGINT") Then
            Return "L"c
        ElseIf d.Contains("INT") Then
            Return "I"c
        ElseIf d = "BIT" Then
            Return "B"c
        ElseIf d.StartsWith("DECIMAL") OrElse d.StartsWith("NUMERIC") OrElse d.StartsWith("MONEY") Then
            Dim m As RegularExpressions.Match = RegularExpressions.Regex.Match(d, "\(\s*(\d+)\s*(?:,\s*(\d+)\s*)?\)")
            p = If(d.StartsWith("MONEY"), CByte(19), If(m.Success, CByte(m.Groups(1).Value), CByte(18)))
            s = If(d.StartsWith("MONEY"), CByte(4), If(m.Groups(2).Success, CByte(m.Groups(2).Value), CByte(0)))
            Return "D"c
        ElseIf d.Contains("FLOA") OrElse d.Contains("REAL") OrElse d.Contains("DOUB") Then
            Return "F"c
        End If
        Return "S"c
    End Function

    Private Shared Sub WriteValue(w As BinaryWriter, kind As Char, scale As Byte, v As Object)
        Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        If v Is Nothing OrElse IsDBNull(v) Then
            If kind = "S"c Then
                w.Write(CUShort(&HFFFF))
            ElseIf kind = "M"c Then
                w.Write(ULong.MaxValue)
            Else
                w.Write(CByte(0))
            End If
            Exit Sub
        End If
        Select Case kind
            Case "I"c
                w.Write(CByte(4))
                w.Write(Convert.ToInt32(v, inv))
            Case "L"c
                w.Write(CByte(8))
                w.Write(Convert.ToInt64(v, inv))
            Case "B"c
                w.Write(New Byte() {1, If(Convert.ToBoolean(v, inv), CByte(1), CByte(0))})
            Case "F"c
                w.Write(CByte(8))
                w.Write(Convert.ToDouble(v, inv))
            Case "D"c
                Dim x As Decimal = Math.Round(Convert.ToDecimal(v, inv), scale, MidpointRounding.AwayFromZero)
                Dim b As Integer() = Decimal.GetBits(Decimal.Truncate(Math.Abs(x) * CDec(10 ^ scale)))
                w.Write(New Byte() {17, If(x < 0, CByte(0), CByte(1))})
                w.Write(b(0))
                w.Write(b(1))
                w.Write(b(2))
                w.Write(0)
            Case "T"c
                Dim d As DateTime = If(TypeOf v Is DateTime, CDate(v), DateTime.ParseExact(CStr(v), TSqlTranslator.DbDate, inv))
                w.Write(CByte(8))
                w.Write((d.Date - New DateTime(1900, 1, 1)).Days)
                w.Write(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
            Case "S"c
                Dim b As Byte() = Encoding.Unicode.GetBytes(If(TypeOf v Is DateTime, CDate(v).ToString(TSqlTranslator.DbDate, inv), TSqlTranslator.TextOf(v)))
                w.Write(CUShort(b.Length))
                w.Write(b)
            Case Else
                Dim b As Byte() = Encoding.Unicode.GetBytes(TSqlTranslator.TextOf(v))
                w.Write(CULng(b.Length))
                w.Write(b.Length)
                w.Write(b)
                w.Write(0)
        End Select
    End Sub

    Private Shared Sub Done(w As BinaryWriter, token As Byte, status As UShort, command As UShort, count As Long)
        w.Write(token)
        w.Write(status)
        w.Write(command)
        w.Write(count)
    End Sub

    Private Shared Sub WriteError(w As BinaryWriter, e As TSqlException)
        Dim lServer As String = "127.0.0.1"
        w.Write(CByte(&HAA))
        w.Write(CUShort(4 + 1 + 1 + 2 + 2 * e.Message.Length + 1 + 2 * lServer.Length + 1 + 4))
        w.Write(e.Number)
        ' Every error goes out with state 1 and severity 16, where SQL Server sends each error's
        ' own state and severity.
        w.Write(New Byte() {1, 16})
        w.Write(CUShort(e.Message.Length))
        w.Write(Encoding.Unicode.GetBytes(e.Message))
        BVarChar(w, lServer)
        BVarChar(w, "")
        ' The line number is always 1 and the procedure name empty, unlike SQL Server.
        w.Write(1)
    End Sub

    Private Shared Sub BVarChar(w As BinaryWriter, s As String)
        w.Write(CByte(s.Length))
        w.Write(Encoding.Unicode.GetBytes(s))
    End Sub
End Class

''' <summary>
''' Reads the typed values of an RPC request (TYPE_INFO and value, TDS 7.4), table-valued
''' parameters as lists of rows.
''' </summary>
Friend Class TdsReader
    Private ReadOnly mBuf As Byte()
    Public Pos As Integer

    Friend Class TypeInfo
        Public Id As Byte
        Public Len As Integer
        Public Scale As Byte
        Public Cols As List(Of TypeInfo)
    End Class

    Public Sub New(buf As Byte(), pos As Integer)
        mBuf = buf
        Me.Pos = pos
    End Sub

    Public Function Bytes(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Array.Copy(mBuf, Pos, b, 0, n)
        Pos += n
        Return b
    End Function

    Public Function U8() As Byte
        Pos += 1
        Return mBuf(Pos - 1)
    End Function

    Public Function U16() As Integer
        Pos += 2
        Return BitConverter.ToUInt16(mBuf, Pos - 2)
    End Function

    Public Function I32() As Integer
        Pos += 4
        Return BitConverter.ToInt32(mBuf, Pos - 4)
    End Function

    Public Function Text(chars As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(chars * 2))
    End Function

    Public Function ReadType() As TypeInfo
        Dim t As New TypeInfo With {.Id = U8()}
        Select Case t.Id
            Case &H26, &H68, &H6D, &H6E, &H6F
                t.Len = U8()
            Case &H6A, &H6C
                t.Len = U8()
                U8()
                t.Scale = U8()
            Case &HE7, &HA7, &HEF, &HAF
                t.Len = U16()
                Pos += 5
            Case &H63, &H23
                t.Len = I32()
                Pos += 5
            Case &HF3
                ' TVP: type name, column metadata, optional ordering tokens, end token
                Text(U8())
                Text(U8())
                Text(U8())
                Dim n As Integer = U16()
                t.Cols = New List(Of TypeInfo)
                For k As Integer = 1 To If(n = &HFFFF, 0, n)
                    Pos += 6
                    t.Cols.Add(ReadType())
                    Text(U8())
                Next
                While mBuf(Pos) = &H10 OrElse mBuf(Pos) = &H11
                    Dim lToken As Byte = U8()
                    Pos += U16() * If(lToken = &H10, 3, 2)
                End While
                U8()
            Case Else
                ' Parameters of other types, such as uniqueidentifier, date, datetime2 or
                ' varbinary, are refused here although SQL Server accepts them.
                Throw New TSqlException(8016, "The stand-in does not take parameters of TDS type 0x" & t.Id.ToString("X2") & ".")
        End Select
        Return t
    End Function

    Public Function Value(t As TypeInfo) As Object
        Select Case t.Id
            Case &HF3
                Dim lRows As New List(Of Object())
                While U8() = 1
                    lRows.Add(t.Cols.Select(Function(c) Value(c)).ToArray())
                End While
                Return lRows
            Case &HE7, &HA7, &HEF, &HAF, &H63, &H23
                Dim b As Byte()
                If t.Len = &HFFFF Then
                    b = Plp()
                ElseIf t.Id = &H63 OrElse t.Id = &H23 Then
                    Dim n As Integer = I32()
                    b = If(n = -1, Nothing, Bytes(n))
                Else
                    Dim n As Integer = U16()
                    b = If(n = &HFFFF, Nothing, Bytes(n))
                End If
                If b Is Nothing Then Return DBNull.Value
                ' varchar values are decoded as code page 1252 whatever collation came with them,
                ' where SQL Server follows that collation.
                Return If(t.Id = &HE7 OrElse t.Id = &HEF OrElse t.Id = &H63, Encoding.Unicode.GetString(b), Encoding.GetEncoding(1252).GetString(b))
        End Select
        Dim lLen As Integer = U8()
        If lLen = 0 Then Return DBNull.Value
        Dim v As Byte() = Bytes(lLen)
        Select Case t.Id
            Case &H26
                Return If(lLen = 1, CLng(v(0)), If(lLen = 2, CLng(BitConverter.ToInt16(v, 0)), If(lLen = 4, CLng(BitConverter.ToInt32(v, 0)), BitConverter.ToInt64(v, 0))))
            Case &H68
                Return v(0) <> 0
            Case &H6D
                Return If(lLen = 4, CDbl(BitConverter.ToSingle(v, 0)), BitConverter.ToDouble(v, 0))
            Case &H6E
                Return If(lLen = 4, BitConverter.ToInt32(v, 0) / 10000D, ((CLng(BitConverter.ToInt32(v, 0)) << 32) Or BitConverter.ToUInt32(v, 4)) / 10000D)
            Case &H6F
                Dim d As New DateTime(1900, 1, 1)
                If lLen = 4 Then Return d.AddDays(BitConverter.ToUInt16(v, 0)).AddMinutes(BitConverter.ToUInt16(v, 2))
                Return d.AddDays(BitConverter.ToInt32(v, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(v, 4) / 0.3))
            Case Else
                Dim b(15) As Byte
                Array.Copy(v, 1, b, 0, lLen - 1)
                Return New Decimal(BitConverter.ToInt32(b, 0), BitConverter.ToInt32(b, 4), BitConverter.ToInt32(b, 8), v(0) = 0, t.Scale)
        End Select
    End Function

    ' A partially length-prefixed value: total length, then chunks up to an empty one.
    Private Function Plp() As Byte()
        Pos += 8
        If BitConverter.ToUInt64(mBuf, Pos - 8) = ULong.MaxValue Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim n As Integer = I32()
            If n = 0 Then Return ms.ToArray()
            ms.Write(Bytes(n), 0, n)
        Loop
    End Function
End Class
