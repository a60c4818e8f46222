Imports System.Net
Imports System.Text
Imports System.Threading

''' <summary>
''' Tests for the wrappers around the network, scripting, serial port, mail, transaction context and
''' browser components. The network test runs against a local HttpListener that StartServer starts.
''' </summary>
Public Class ExternalTests

    ''' <summary>
    ''' Serves "hello from the server" at a free port of 127.0.0.1, for a few requests.
    ''' </summary>
    Private Shared Function StartServer(ByRef url As String) As HttpListener
        ' HttpListener cannot pick a free port by itself. A TcpListener on port 0 gets one from
        ' the OS, and it is stopped as soon as the number is read so the HttpListener can bind it.
        Dim listener As New HttpListener()
        Dim port As Integer = 0
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        ' The test fetches /page, but the prefix registers the root of the port, so any path on it
        ' reaches this listener.
        url = "http://127.0.0.1:" & port & "/page"
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        ' The worker answers at most five requests and then ends. It sets the same header and body
        ' every time, and these are what the test asserts on.
        Dim worker As New Thread(Sub()
                                     For i As Integer = 1 To 5
                                         Dim context As HttpListenerContext
                                         Try
                                             ' GetContext blocks until a request comes in. When
                                             ' the test's Finally calls server.Stop, GetContext
                                             ' throws, and the Return ends the thread.
                                             context = listener.GetContext()
                                         Catch ex As Exception
                                             Return
                                         End Try
                                         Dim body() As Byte = Encoding.ASCII.GetBytes("hello from the server")
                                         ' The header is set before anything is written, because
                                         ' the headers go out with the first write to
                                         ' OutputStream.
                                         context.Response.Headers("X-Test") = "yes"
                                         context.Response.OutputStream.Write(body, 0, body.Length)
                                         context.Response.Close()
                                     Next
                                 End Sub)
        ' A background thread still waiting in GetContext cannot keep the test process alive.
        worker.IsBackground = True
        worker.Start()
        Return listener
    End Function

    <Fact>
    Public Sub InetFetchesAPageAndExecutesARequest()
        ' StartServer fills this in through its ByRef parameter.
        Dim url As String = Nothing
        Dim server As HttpListener = StartServer(url)
        Try
            Dim inet As New VB6Inet()
            Assert.Equal("hello from the server", inet.OpenURL(url))
            Assert.Equal(200, inet.ResponseCode)

            Dim states As New List(Of Short)
            ' The lock guards the list in case StateChanged is raised on a thread other than the
            ' test's.
            AddHandler inet.StateChanged, Sub(state As Short)
                                              SyncLock states
                                                  states.Add(state)
                                              End SyncLock
                                          End Sub
            ' Execute returns before the request is done, so the loop polls StillExecuting every
            ' 20 ms and gives up after 20 seconds.
            inet.Execute(url, "GET")
            Dim stopAt As Date = Now.AddSeconds(20)
            Do While inet.StillExecuting AndAlso Now < stopAt
                Thread.Sleep(20)
            Loop
            ' The short pause lets the last StateChanged event arrive before the test reads the
            ' final state.
            Thread.Sleep(50)
            Assert.Equal(12S, states.Last())
            Assert.Equal("yes", inet.GetHeader("X-Test"))
            ' GetChunk reads the 21-character body in order: 5 characters, then the remaining 16,
            ' then an empty string once nothing is left.
            Assert.Equal("hello", inet.GetChunk(5))
            Assert.Equal(" from the server", inet.GetChunk(100))
            Assert.Equal("", inet.GetChunk(100))
            Assert.Equal(35752, LanguageTests.ErrorNumber(Sub() inet.OpenURL("")))
        Finally
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub ScriptControlRunsJScript()
        Dim sc As New VB6ScriptControl()
        sc.Language = "JScript"
        sc.AddCode("function twice(x) { return x * 2; }")
        Assert.Equal(42, CInt(sc.Eval("twice(20) + 2")))
        Assert.Equal(10, CInt(sc.Run("twice", 5)))
        Dim errors As Integer = 0
        ' The handler counts raises of ErrorEvent6. The failing Eval below must raise it exactly
        ' once and also set sc.Error.
        AddHandler sc.ErrorEvent6, Sub() errors += 1
        Assert.Equal(5022, LanguageTests.ErrorNumber(Sub() sc.Eval("missing()")))
        Assert.Equal(1, errors)
        Assert.Equal(5022, sc.Error.Number)
        Assert.Equal(1002, LanguageTests.ErrorNumber(Sub() sc.AddCode("function (")))
        ' A Timeout set after a script has run holds for the next one.
        Dim timeouts As Integer = 0
        AddHandler sc.TimeoutEvent6, Sub() timeouts += 1
        sc.Timeout = 200
        ' The stopwatch checks that the 200 ms Timeout really stops the endless loop, well inside
        ' 5 seconds.
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Assert.Equal(-2147467260, LanguageTests.ErrorNumber(Sub() sc.ExecuteStatement("while (true) {}")))
        Assert.True(watch.ElapsedMilliseconds < 5000)
        Assert.Equal(1, timeouts)
        sc.Language = "VBScript"
        sc.Reset()
        ' After the language change and Reset, Eval of the same expression is expected to fail
        ' with this number instead of returning 2.
        Assert.Equal(438, LanguageTests.ErrorNumber(Sub() sc.Eval("1 + 1")))
    End Sub

    <Fact>
    Public Sub SerialPortKeepsItsSettings()
        Dim comm As New VB6MSComm()
        comm.CommPort = 2
        comm.Settings = "9600,n,8,1"
        Assert.Equal(380, LanguageTests.ErrorNumber(Sub() comm.Settings = "fast"))
        ' Writing Output before PortOpen is True must raise some error; the test checks only that
        ' it is not 0.
        Assert.NotEqual(0, LanguageTests.ErrorNumber(Sub() comm.Output = "x"))
        comm.PortOpen = True
        comm.Output = "ATZ" & vbCr
        ' "ATZ" plus the carriage return is 4 characters, and all of them are counted in
        ' OutBufferCount.
        Assert.Equal(4S, comm.OutBufferCount)
        comm.PortOpen = False
        Assert.False(comm.PortOpen)
    End Sub

    <Fact>
    Public Sub MapiComposesAndSendsAMessage()
        Dim session As New VB6MAPISession()
        Dim messages As New VB6MAPIMessages()
        ' Compose fails before SignOn has provided a session.
        Assert.NotEqual(0, LanguageTests.ErrorNumber(Sub() messages.Compose()))
        session.SignOn()
        messages.SessionID = session.SessionID
        messages.Compose()
        messages.MsgSubject = "Report"
        messages.MsgNoteText = "See attached."
        messages.RecipIndex = 0
        messages.RecipAddress = "ann@example.org"
        messages.Send()
        ' SentMessages is reached through the type itself, so Last picks the message that this
        ' Send added.
        Dim sent As Global.MSMAPI.MailMessage = Global.MSMAPI.MAPIMessages.SentMessages.Last()
        Assert.Equal("Report", sent.Subject)
        Assert.Equal("ann@example.org", sent.Recipients(0).Address)
        session.SignOff()
    End Sub

    <Fact>
    Public Sub ObjectContextRunsOutsideATransaction()
        Dim context As VB6ObjectContext = CType(VB6MtsMethods.GetObjectContext(), VB6ObjectContext)
        context.SetComplete()
        Assert.False(context.IsInTransaction())
        Assert.True(context.IsCallerInRole("Managers"))
        ' Outside a transaction, the transaction ID is the empty Guid in its string form.
        Assert.Equal(Guid.Empty.ToString(), context.ContextInfo.GetTransactionId())
        Assert.Contains(Environment.UserName, context.Security.GetDirectCallerName())
    End Sub

    <Fact>
    Public Sub WebBrowserIsCreatedOnAForm()
        Using frm As New VB6Form()
            CType(frm, Form).Show()
            Dim wb As New VB6WebBrowser()
            frm.Controls.Add(wb)
            ' The wrapper's ReadyState is checked against the ReadyState of the base WebBrowser,
            ' both compared as integers.
            Assert.Equal(CInt(CType(wb, WebBrowser).ReadyState), CInt(wb.ReadyState))
            ' Mono's WebBrowser has no native browser behind it, so Navigate can't run here.
            Assert.NotEqual(0, LanguageTests.ErrorNumber(Sub() wb.Navigate("http://127.0.0.1:1/")))
        End Using
    End Sub

End Class
