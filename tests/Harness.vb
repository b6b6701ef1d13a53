' Test harness shared by both test projects: every form runs on one UI thread, as in the program;
' the message boxes a job opens are closed and their text kept; a modal form can be worked on while it is open.
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Harness

    Public ReadOnly Messages As New List(Of String)
    ''' <summary>Answers (Yes, No …) for the next message boxes, in order; a box with none left is closed.</summary>
    Public ReadOnly Answers As New Queue(Of DialogResult)
    Private ReadOnly whenShown As New List(Of KeyValuePair(Of Type, Action(Of Form)))
    Private uiThread As Thread
    Private marshal As Control
    Private WithEvents closer As System.Windows.Forms.Timer

    ''' <summary>Runs the action on the UI thread and rethrows what it threw.</summary>
    Public Sub OnUi(action As Action)
        If uiThread Is Nothing Then
            Dim ready As New ManualResetEvent(False)
            uiThread = New Thread(Sub()
                                      marshal = New Control()
                                      marshal.CreateControl()
                                      Dim h = marshal.Handle
                                      closer = New System.Windows.Forms.Timer With {.Interval = 50}
                                      closer.Start()
                                      ready.Set()
                                      Application.Run()
                                  End Sub)
            uiThread.IsBackground = True
            uiThread.SetApartmentState(ApartmentState.STA)
            uiThread.Start()
            ready.WaitOne()
        End If
        Dim failure As Exception = Nothing
        marshal.Invoke(New MethodInvoker(Sub()
                                             Try
                                                 action()
                                             Catch ex As Exception
                                                 failure = ex
                                             End Try
                                         End Sub))
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>Once a form of type T is open, runs the action on it (for modal forms).</summary>
    Public Sub WhenOpen(Of T As Form)(action As Action(Of T))
        SyncLock whenShown
            whenShown.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) action(DirectCast(f, T))))
        End SyncLock
    End Sub

    Private Sub closer_Tick(sender As Object, e As EventArgs) Handles closer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            Dim text = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If text IsNot Nothing Then
                Messages.Add(CStr(text.GetValue(f)))
                If Answers.Count > 0 Then f.DialogResult = Answers.Dequeue() Else f.Close()
                Continue For
            End If
            If Not f.Visible Then Continue For
            Dim pending As KeyValuePair(Of Type, Action(Of Form)) = Nothing
            SyncLock whenShown
                pending = whenShown.FirstOrDefault(Function(p) p.Key Is f.GetType())
                If pending.Key IsNot Nothing Then whenShown.Remove(pending)
            End SyncLock
            If pending.Key IsNot Nothing Then f.BeginInvoke(pending.Value, f)
        Next
    End Sub

    Private web As WebStandIn.ProxyServer

    ''' <summary>Starts the web stand-in once for the test run and sends the program's web requests through it.</summary>
    Public Sub StartWeb()
        If web IsNot Nothing Then Exit Sub
        Dim port = FreePort()
        web = New WebStandIn.ProxyServer(port)
        web.Start()
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("127.0.0.1", port)
    End Sub

    ''' <summary>A free TCP port on the loopback address.</summary>
    Public Function FreePort() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim port = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Return port
    End Function

End Module
