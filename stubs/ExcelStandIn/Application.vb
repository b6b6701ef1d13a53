' Excel stand-in: CreateObject("Excel.Application") finds this class by its ProgId; it keeps the cells set and writes each sheet as CSV when shown or saved.
<ProgId("Excel.Application"), ComVisible(True)>
Public Class Application
    Public ReadOnly Property Workbooks As New Workbooks
    Public Property DisplayAlerts As Boolean = True

    ' Sheets of the active (last added) workbook.
    Public Function Sheets(index As Object) As Worksheet
        Return Workbooks.Items(Workbooks.Items.Count - 1).Sheets(index)
    End Function

    ' Showing Excel hands the workbooks to the user: each sheet is written to the Excel folder beside the exe.
    Public WriteOnly Property Visible As Boolean
        Set(value As Boolean)
            If Not value Then Exit Property
            Dim folder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Excel")
            Directory.CreateDirectory(folder)
            For Each wb As Workbook In Workbooks.Items
                ' Excel names a new workbook Book1, Book2, ...: take the first name not yet in the folder.
                Dim n As Integer = 1
                Do While Directory.GetFiles(folder, "Book" & n & "_*.csv").Length > 0
                    n += 1
                Loop
                For Each ws As Worksheet In wb.SheetList
                    ws.WriteCsv(Path.Combine(folder, "Book" & n & "_" & ws.Name & ".csv"))
                Next
            Next
        End Set
    End Property

    ' Quitting closes every workbook unshown, so nothing is written.
    Public Sub Quit()
        Workbooks.Items.Clear()
    End Sub
End Class

Public Class Workbooks
    Friend ReadOnly Items As New List(Of Workbook)

    Public Function Add() As Workbook
        Dim wb As New Workbook
        Items.Add(wb)
        Return wb
    End Function
End Class

Public Class Workbook
    ' A new workbook has one sheet, Sheet1.
    Friend ReadOnly SheetList As New List(Of Worksheet) From {New Worksheet("Sheet1")}

    Public Function Sheets(index As Object) As Worksheet
        Return SheetList(CInt(index) - 1)
    End Function

    ' Like Excel saving as CSV, the active (first) sheet goes to the file named.
    Public Sub SaveAs(Filename As Object)
        SheetList(0).WriteCsv(CStr(Filename))
    End Sub

    Public Sub Close(Optional SaveChanges As Object = Nothing)
    End Sub
End Class

Public Class Worksheet
    Friend ReadOnly Name As String
    Friend ReadOnly Cells As New Dictionary(Of Long, Object)
    Friend ReadOnly Merged As New List(Of Range)
    Friend MaxRow, MaxCol As Integer

    Friend Sub New(sheetName As String)
        Name = sheetName
    End Sub

    ' An address such as "A1", "A1:H1" or "A:AL" (whole columns).
    Public Function Range(address As Object) As Range
        Dim parts() As String = CStr(address).Split(":"c)
        Dim r1, c1, r2, c2 As Integer
        ParseCell(parts(0), r1, c1)
        ParseCell(parts(parts.Length - 1), r2, c2)
        If r1 = 0 Then r1 = 1 : r2 = 1048576
        Return New Range(Me, r1, c1, r2, c2)
    End Function

    Private Shared Sub ParseCell(cell As String, ByRef row As Integer, ByRef col As Integer)
        Dim i As Integer = 0
        col = 0
        Do While i < cell.Length AndAlso Char.IsLetter(cell(i))
            col = col * 26 + (Asc(Char.ToUpper(cell(i))) - 64)
            i += 1
        Loop
        row = CInt(Val(cell.Substring(i)))
    End Sub

    ' Cells of a merged area other than its top-left one take no value, as in Excel.
    Friend Sub SetCell(row As Integer, col As Integer, value As Object)
        For Each m As Range In Merged
            If row >= m.R1 AndAlso row <= m.R2 AndAlso col >= m.C1 AndAlso col <= m.C2 AndAlso (row <> m.R1 OrElse col <> m.C1) Then Exit Sub
        Next
        Dim key As Long = CLng(row) * 16384 + col
        ' A leading apostrophe only marks text in Excel; it is not part of the value.
        If TypeOf value Is String AndAlso CStr(value).StartsWith("'") Then value = CStr(value).Substring(1)
        If value Is Nothing OrElse IsDBNull(value) OrElse (TypeOf value Is String AndAlso CStr(value) = "") Then
            Cells.Remove(key)
            Exit Sub
        End If
        Cells(key) = value
        MaxRow = Math.Max(MaxRow, row)
        MaxCol = Math.Max(MaxCol, col)
    End Sub

    Friend Sub WriteCsv(file As String)
        Dim sb As New System.Text.StringBuilder
        For r As Integer = 1 To MaxRow
            For c As Integer = 1 To MaxCol
                If c > 1 Then sb.Append(","c)
                Dim v As Object = Nothing
                If Cells.TryGetValue(CLng(r) * 16384 + c, v) Then
                    Dim s As String = CStr(v)
                    If s.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then s = """" & s.Replace("""", """""") & """"
                    sb.Append(s)
                End If
            Next
            sb.Append(ControlChars.CrLf)
        Next
        IO.File.WriteAllText(file, sb.ToString())
    End Sub
End Class

Public Class Range
    Private ReadOnly Sheet As Worksheet
    Friend ReadOnly R1, C1, R2, C2 As Integer

    Friend Sub New(ws As Worksheet, row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)
        Sheet = ws : R1 = row1 : C1 = col1 : R2 = row2 : C2 = col2
    End Sub

    ' A scalar fills every cell; a 1-D array fills each row across; a 2-D array fills by (row, column).
    ' Cells beyond the array get #N/A, as in Excel.
    Public WriteOnly Property Value As Object
        Set(v As Object)
            Dim a As Array = TryCast(v, Array)
            For r As Integer = 0 To R2 - R1
                For c As Integer = 0 To C2 - C1
                    Dim cell As Object = v
                    If a IsNot Nothing AndAlso a.Rank = 1 Then
                        cell = If(c < a.Length, a.GetValue(c), "#N/A")
                    ElseIf a IsNot Nothing Then
                        cell = If(r < a.GetLength(0) AndAlso c < a.GetLength(1), a.GetValue(r, c), "#N/A")
                    End If
                    Sheet.SetCell(R1 + r, C1 + c, cell)
                Next
            Next
        End Set
    End Property

    Public Function Resize(rows As Object, cols As Object) As Range
        Return New Range(Sheet, R1, C1, R1 + CInt(rows) - 1, C1 + CInt(cols) - 1)
    End Function

    ' The area keeps the top-left value only.
    Public Sub Merge()
        Dim anchor As Object = Nothing
        Sheet.Cells.TryGetValue(CLng(R1) * 16384 + C1, anchor)
        Value = Nothing
        Sheet.SetCell(R1, C1, anchor)
        Sheet.Merged.Add(Me)
    End Sub

    Public ReadOnly Property EntireColumn As Range
        Get
            Return New Range(Sheet, 1, C1, 1048576, C2)
        End Get
    End Property

    ' Formatting is accepted and dropped.
    Public Property HorizontalAlignment As Object
    Public Property NumberFormat As Object
    Public ReadOnly Property Font As New Font
    Public ReadOnly Property Interior As New Interior

    Public Sub AutoFit()
    End Sub
End Class

Public Class Font
    Public Property Name As Object
    Public Property Size As Object
    Public Property Bold As Object
    Public Property Color As Object
    Public Property ColorIndex As Object
    Public Property Underline As Object
End Class

Public Class Interior
    Public Property ColorIndex As Object
End Class
