Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Xunit

' The tests share port 15001, so they stay in one class and run one after another.
Public Class FormTests

    ' Runs the form with Application.Run on a thread of its own, as its Program does, and
    ' returns it once its window is up.
    Private Shared Function Run(Of T As {Form, New})() As T
        Dim f As T = Nothing
        Dim shown As New ManualResetEvent(False)
        Dim ui As New Thread(Sub()
                                 f = New T()
                                 AddHandler f.Shown, Sub() shown.Set()
                                 Application.Run(f)
                             End Sub)
        ' WinForms controls need a single-threaded apartment, so the thread is set to STA before
        ' it starts.
        ui.SetApartmentState(ApartmentState.STA)
        ' As a background thread, a form left open by a failed test cannot keep the test process
        ' alive.
        ui.IsBackground = True
        ui.Start()
        ' The form is created and assigned to f on the UI thread, so f is read only after the
        ' Shown signal arrives, within 10 seconds.
        Assert.True(shown.WaitOne(10000), "form did not open")
        Return f
    End Function

    Private Shared Function Box(f As Form, name As String) As Control
        Return f.Controls(name)
    End Function

    Private Shared Function TextOf(f As Form, name As String) As String
        ' The control is read through Invoke because a control may only be touched on the thread
        ' that runs its form.
        Return CStr(f.Invoke(Function() Box(f, name).Text))
    End Function

    Private Shared Sub WaitFor(f As Form, name As String, part As String)
        Dim limit = DateTime.Now.AddSeconds(10)
        ' Polls every 50 ms for up to 10 seconds; the final Assert.Contains then reports the
        ' actual text if time ran out.
        While Not TextOf(f, name).Contains(part) AndAlso DateTime.Now < limit
            Thread.Sleep(50)
        End While
        Assert.Contains(part, TextOf(f, name))
    End Sub

    ' A server's thread stops listening only after its last line is shown, so each test waits
    ' until the port is free again.
    Private Shared Function FreePort() As TcpListener
        Dim listener As New TcpListener(IPAddress.Loopback, 15001)
        Dim limit = DateTime.Now.AddSeconds(10)
        Do
            Try
                listener.Start()
                Return listener
            Catch ex As SocketException When DateTime.Now < limit
                Thread.Sleep(50)
            End Try
        Loop
    End Function

    Private Shared Function StartServer() As Server.Form1
        ' The listener is stopped at once; it only proves the port is free before the server form
        ' tries to bind it.
        FreePort().Stop()
        Dim server = Run(Of Server.Form1)()
        WaitFor(server, "TextBox1", "Server is listening on port 15001")
        WaitFor(server, "TextBox1", "Waiting for incoming connections..")
        Return server
    End Function

    <Fact>
    Public Sub ServerShowsMessageAndReplies()
        Dim server = StartServer()

        Using client As New TcpClient("127.0.0.1", 15001)
            Dim stream = client.GetStream()
            Dim sent = Encoding.ASCII.GetBytes("hello from a test")
            stream.Write(sent, 0, sent.Length)
            ' The reply is taken from a single Read of at most 256 bytes, and only the n bytes
            ' received are decoded.
            Dim reply(255) As Byte
            Dim n = stream.Read(reply, 0, reply.Length)
            Assert.Equal("I have received data", Encoding.ASCII.GetString(reply, 0, n))
        End Using

        ' Waiting for the server's last line means the whole exchange has been logged before
        ' TextBox1 is read in full.
        WaitFor(server, "TextBox1", "Data sent to received client")
        Dim shown = TextOf(server, "TextBox1")
        Assert.Contains("Received Data..." & vbCrLf & "CLIENT: hello from a test", shown)
        ' Closing on the form's own thread ends Application.Run, which lets that UI thread finish.
        server.Invoke(Sub() server.Close())
    End Sub

    <Fact>
    Public Sub ServerClosedBeforeAClientFreesThePort()
        Dim server = StartServer()
        server.Invoke(Sub() server.Close())
        ' This succeeds only once the closed server has released port 15001.
        FreePort().Stop()
    End Sub

    <Fact>
    Public Sub ClientMessageReachesServer()
        Dim server = StartServer()
        Dim client = Run(Of MyVBApp.Form1)()

        ' Invoke blocks until the click handler returns, and the assertion below reads TextBox1
        ' without polling.
        client.Invoke(Sub()
                          Box(client, "TextBox2").Text = "hi server"
                          CType(Box(client, "Button1"), Button).PerformClick()
                      End Sub)

        Assert.Equal("Connecting....." & vbNewLine & "Connected to server" & vbNewLine & "Data send..." &
                     vbNewLine & "SERVER: I have received data", TextOf(client, "TextBox1"))
        WaitFor(server, "TextBox1", "CLIENT: hi server")

        ' The server serves one exchange, so a second click is refused, and the client says so.
        FreePort().Stop()
        Dim before = TextOf(client, "TextBox1")
        client.Invoke(Sub() CType(Box(client, "Button1"), Button).PerformClick())
        ' Only text added after the first exchange is compared, and the expected message comes
        ' from SocketException, so it matches the system's wording.
        Assert.Equal("Connecting....." & vbNewLine & New SocketException(SocketError.ConnectionRefused).Message,
                     TextOf(client, "TextBox1").Substring(before.Length))
        client.Invoke(Sub() client.Close())
        server.Invoke(Sub() server.Close())
    End Sub

    <Fact>
    Public Sub ClientSendsNothingForBlankText()
        ' The test holds the port itself, so any connection attempt would be queued and show up in
        ' Pending.
        Dim listener = FreePort()
        Try
            Dim client = Run(Of MyVBApp.Form1)()
            ' BeginInvoke, so that a client stuck waiting for a reply fails the test instead of hanging it.
            client.BeginInvoke(Sub()
                                   Box(client, "TextBox2").Text = "   "
                                   CType(Box(client, "Button1"), Button).PerformClick()
                               End Sub)
            Thread.Sleep(500)
            Assert.False(listener.Pending(), "a connection was opened")
            Assert.Equal("", TextOf(client, "TextBox1"))
            client.Invoke(Sub() client.Close())
        Finally
            ' Stopping in Finally frees the port even when an assertion fails, so the next test
            ' can bind it.
            listener.Stop()
        End Try
    End Sub
End Class
