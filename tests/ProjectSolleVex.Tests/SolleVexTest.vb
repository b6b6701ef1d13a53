' Shared setup of the SolleVex job tests: each test starts on a new esdata.mdb (schema and sample rows, Dec 2026) beside
' the test host, optionally registered with the GST service (the web stand-in), with the main screen open.
Public MustInherit Class SolleVexTest
    Implements IDisposable

    Friend Shared ReadOnly Property Forms As Global.ProjectSolleVex.My.MyProject.MyForms
        Get
            Return Global.ProjectSolleVex.My.MyProject.Forms
        End Get
    End Property
    Protected Shared ReadOnly BinDir As String = AppDomain.CurrentDomain.BaseDirectory
    ' The program writes its logs beside its assembly, its Excel sheets beside the base directory.
    Protected Shared ReadOnly LogDir As String = IO.Path.Combine(Global.ProjectSolleVex.My.MyProject.Application.Info.DirectoryPath, "PurchaseDetails")
    Protected Shared ReadOnly ExcelDir As String = IO.Path.Combine(BinDir, "Excel")

    Protected Sub New(Optional registered As Boolean = True)
        OnUi(Sub() If db.State = ConnectionState.Open Then db.Close())
        Dim lDb As String = IO.Path.Combine(Application.StartupPath, "database")
        IO.Directory.CreateDirectory(lDb)
        For Each f In IO.Directory.GetFiles(IO.Path.Combine(BinDir, "database"))
            IO.File.Copy(f, IO.Path.Combine(lDb, IO.Path.GetFileName(f)), True)
        Next
        IO.File.Copy(IO.Path.Combine(BinDir, "DorreTraDwdNewVer.exe"), IO.Path.Combine(Application.StartupPath, "DorreTraDwdNewVer.exe"), True)
        IO.File.Delete(IO.Path.Combine(Application.StartupPath, "esdata.mdb"))
        For Each lDir In {ExcelDir, LogDir}
            If IO.Directory.Exists(lDir) Then IO.Directory.Delete(lDir, True)
        Next
        gUserID = "" : gPassword = ""
        If registered Then Exec("insert into tpsettings (TPName, UserID, Pword, [Interval]) values ('KARVY', 'user@example.com', 'secret', 2000)")
        StartWeb()
        Messages.Clear()
        OnUi(Sub() Forms.MainScreen.Show())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        OnUi(Sub()
                 For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.MdiParent Is Nothing).ToList()
                     f.Close()
                 Next
             End Sub)
    End Sub

    Protected Shared Sub Exec(lSql As String)
        OnUi(Sub() gda.InsertUpdateDeleteRecord(lSql))
    End Sub

    Protected Shared Function Scalar(lSql As String) As String
        Dim t As DataTable = Nothing
        OnUi(Sub() t = gda.GetDataTable(lSql))
        Return If(t.Rows.Count = 0, Nothing, String.Join("|", t.Rows(0).ItemArray))
    End Function

    ' IDResult|TransId|UploadMsg of a voucher, by its GST number or the supplier's.
    Protected Shared Function Mark(no As String) As String
        Return Scalar("select IDResult, TransId, UploadMsg from SP1GstSumm where GSTvno = '" & no & "' or GSTVnoParty = '" & no & "'")
    End Function

    Protected Shared Function TransId(no As String) As Integer
        Return CInt(Mark(no).Split("|"c)(1))
    End Function

    ' The values of a grid column down to the first padding row.
    Protected Shared Function Column(grid As DataGridView, Optional name As String = "invoiceNo") As String()
        Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(name).Value).TakeWhile(Function(v) v IsNot Nothing AndAlso Not IsDBNull(v)).Select(Function(v) v.ToString).ToArray()
    End Function

    ' A key pressed in a control (the forms act on KeyDown).
    Protected Shared Sub Press(c As Control, k As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {New KeyEventArgs(k)})
    End Sub

    ' The sheets written to the Excel folder so far, in one text.
    Protected Shared Function ExcelText() As String
        If Not IO.Directory.Exists(ExcelDir) Then Return ""
        Return String.Join(vbLf, IO.Directory.GetFiles(ExcelDir).OrderBy(Function(f) f).Select(Function(f) IO.File.ReadAllText(f)))
    End Function

    ' The bodies the upload screens posted (logged by the program with the answer).
    Protected Shared Function Posted() As String
        If Not IO.Directory.Exists(LogDir) Then Return ""
        Return String.Join(vbLf, IO.Directory.GetFiles(LogDir).Select(Function(f) IO.File.ReadAllText(f)))
    End Function
End Class
