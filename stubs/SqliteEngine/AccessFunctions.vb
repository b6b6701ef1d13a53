' Access stand-in helper: the Access functions that SQLite lacks, as SQLite functions for AccessTranslator.

''' <summary>
''' Registers the functions below (named acc_…, so they meet no other dialect's) and reads the
''' stored date text.
''' </summary>
Public Module AccessFunctions
    Private mRegistered As Boolean

    Public Sub Register()
        If mRegistered Then Exit Sub
        For Each lType As Type In {GetType(AccIsNull), GetType(AccFormat), GetType(AccVal), GetType(AccStr), GetType(AccLeft), GetType(AccCStr), GetType(AccLast)}
            SqliteFunction.RegisterFunction(lType)
        Next
        mRegistered = True
    End Sub

    ' Dates are kept as 'yyyy-MM-dd HH:mm:ss' text.
    Friend Function IsStoredDate(v As Object) As Boolean
        Dim d As Date
        Return TypeOf v Is String AndAlso Date.TryParseExact(CStr(v), "yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d)
    End Function

    Friend Function StoredDate(v As Object) As Date
        Return Date.ParseExact(CStr(v), "yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
    End Function

    ' The text of a #…# literal: dd-MMM-yyyy (month names of this machine or English) or Jet's m/d/yyyy.
    Friend Function ParseDateLiteral(text As String) As Date
        Dim lFormats As String() = {"d-MMM-yyyy", "M/d/yyyy", "yyyy-MM-dd", "d-MMM-yyyy H:mm:ss", "M/d/yyyy H:mm:ss"}
        Dim d As Date
        For Each lCulture In {Globalization.CultureInfo.InvariantCulture, Globalization.CultureInfo.CurrentCulture}
            If Date.TryParseExact(text.Trim, lFormats, lCulture, Globalization.DateTimeStyles.None, d) Then Return d
        Next
        Throw New Exception("Syntax error in date in query expression '#" & text & "#'.")
    End Function

    ' A value as Access turns it into text (numbers with a point).
    Friend Function AsText(v As Object) As String
        Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
    End Function
End Module

''' <summary>
''' IsNull(x): whether x is Null.
''' </summary>
<SqliteFunction(Name:="acc_isnull", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class AccIsNull
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Return If(IsDBNull(args(0)), 1, 0)
    End Function
End Class

''' <summary>
''' Format(x, f): a date with d, m (month), n (minute), y, h and / as written; a number with a
''' .NET-like pattern such as 0.00 or #,##0.00.
''' </summary>
<SqliteFunction(Name:="acc_format", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class AccFormat
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Dim v As Object = args(0), lFormat As String = AsText(args(1)), d As Double
        If IsDBNull(v) Then Return DBNull.Value
        If IsStoredDate(v) Then
            Dim lNet As New Text.StringBuilder
            For Each c As Char In lFormat
                lNet.Append(If(Char.ToLowerInvariant(c) = "m"c, "M"c, If(c = "n"c, "m"c, If(c = "h"c, "H"c, c))))
            Next
            Return StoredDate(v).ToString(lNet.ToString, Globalization.CultureInfo.InvariantCulture)
        End If
        If Double.TryParse(AsText(v), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return d.ToString(lFormat, Globalization.CultureInfo.InvariantCulture)
        Return AsText(v)
    End Function
End Class

''' <summary>
''' Val(x): the number at the start of x's text (VB's Val).
''' </summary>
<SqliteFunction(Name:="acc_val", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class AccVal
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsDBNull(args(0)) Then Return DBNull.Value
        Return Conversion.Val(AsText(args(0)))
    End Function
End Class

''' <summary>
''' Str(n): the number as text, with a leading space when it is not negative.
''' </summary>
<SqliteFunction(Name:="acc_str", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class AccStr
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsDBNull(args(0)) Then Return DBNull.Value
        Return Conversion.Str(Convert.ToDouble(args(0), Globalization.CultureInfo.InvariantCulture))
    End Function
End Class

''' <summary>
''' Left(s, n): the first n characters of s's text.
''' </summary>
<SqliteFunction(Name:="acc_left", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class AccLeft
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsDBNull(args(0)) Then Return DBNull.Value
        Return Strings.Left(AsText(args(0)), CInt(args(1)))
    End Function
End Class

''' <summary>
''' CStr(x): x as text.
''' </summary>
<SqliteFunction(Name:="acc_cstr", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class AccCStr
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsDBNull(args(0)) Then Return DBNull.Value
        Return AsText(args(0))
    End Function
End Class

''' <summary>
''' Last(x): x of the last row of the group, in the order the rows are read.
''' </summary>
<SqliteFunction(Name:="acc_last", Arguments:=1, FuncType:=FunctionType.Aggregate)>
Public Class AccLast
    Inherits SqliteFunction
    Public Overrides Sub [Step](args() As Object, stepNumber As Integer, ByRef contextData As Object)
        contextData = args(0)
    End Sub
    Public Overrides Function Final(contextData As Object) As Object
        Return If(contextData, DBNull.Value)
    End Function
End Class
