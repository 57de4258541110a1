<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Starts the SQL Server stand-in with the schema and the tests' data, and hosts the control.
Module StandIn
    ''' <summary>
    ''' Reading ConnectionString first starts one server process, shared by all tests, on a port
    ''' that Start picks and then waits on. Hosted shows the control as its own top-level window
    ''' beside a form holding Outside, and Find and Raise reach child controls and protected Control
    ''' methods.
    ''' </summary>
    Public ReadOnly ConnectionString As String = ConnectionTo(Start(Nothing))
    Public Outside As TextBox

    Public Function ConnectionTo(ByVal port As Integer) As String
        Return "UID=raportor;PWD=x;Server=127.0.0.1," & port & ";Database=contab;Connect Timeout=2"
    End Function

    Public Function Start(ByRef server As Process) As Integer
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        ' Port 0 lets the system pick a free port, and stopping the listener frees that port for
        ' the server.
        Dim port = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        server = Process.Start(New ProcessStartInfo("mono", "SqlServer.exe " & port & " schema.sql data.sql") With {.UseShellExecute = False, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory})
        ' A ByRef parameter can't be used in a lambda, so the handler captures this local copy.
        Dim running = server
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() If Not running.HasExited Then running.Kill()
        ' Up to 100 tries, 100 ms apart, which is about ten seconds.
        For attempt = 1 To 100
            Try
                Using client As New Net.Sockets.TcpClient("127.0.0.1", port)
                    Return port
                End Using
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Throw New TimeoutException("the SQL Server stand-in did not start")
    End Function

    ' The control as a window of its own, with no Windows Forms container above it, as in a COM
    ' host; Outside is a text box in another window.
    Public Function Hosted(Optional ByVal connection As String = Nothing) As nvs_IUC_REPORT_TVA_INCASARE
        Dim control As New nvs_IUC_REPORT_TVA_INCASARE
        Raise(control, "SetTopLevel", True)
        control.Show()
        Dim window As New Form
        Outside = New TextBox
        window.Controls.Add(Outside)
        window.Show()
        If connection IsNot Nothing Then control.ConnectionString = connection
        Application.DoEvents()
        Return control
    End Function

    Public Function Find(ByVal control As Control, ByVal name As String) As Control
        ' Searches all descendants and throws if no control has that name.
        Return control.Controls.Find(name, True)(0)
    End Function

    Public Sub Raise(ByVal target As Control, ByVal name As String, ByVal ParamArray args As Object())
        ' Only non-public instance methods of Control are found, such as the protected
        ' SetTopLevel.
        GetType(Control).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, args)
    End Sub
End Module
