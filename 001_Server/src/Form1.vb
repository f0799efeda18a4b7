Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class Form1

    Dim ServerSide As Thread 'create thread/instance for threading
    Dim listener As TcpListener


    Delegate Sub SetTextBoxCallback(ByVal ControlName As String, ByVal Text As String) 'Delegate message for the threading, to avoid shared resource
    Sub toServerSide
        Dim strReceive As String = ""
        Dim host As String = "127.0.0.1"
        Dim port As Integer = 15001
        Dim bytesReceived As Integer = 0
        Dim receiveBytes(256) As Byte
        Dim sendBytes As Byte()
        Dim ipAddress As IPAddress = IPAddress.Parse(host)
        listener = New TcpListener(ipAddress, port)
        listener.Start()

        SetTextBoxText("TextBox1", TextBox1.Text & ControlChars.CrLf & "Server is listening on port " & port)
        SetTextBoxText("TextBox1", TextBox1.Text & ControlChars.CrLf & "Waiting for incoming connections..")

        Dim clientSocket As Socket = Nothing
        Try
            ' Blocks until a client connects, or until closing the form stops the listener; only one
            ' connection is ever served.
            clientSocket = listener.AcceptSocket
            ' Reads at most 257 bytes in one call; a zero return leaves strReceive empty.
            bytesReceived = clientSocket.Receive(receiveBytes)
            SetTextBoxText("TextBox1", TextBox1.Text & ControlChars.CrLf & "Received Data...")

            ' Each byte maps to the char with the same code, so bytes above 127 become Latin-1
            ' characters.
            For i As Integer = 0 To bytesReceived - 1
                strReceive += Convert.ToChar(receiveBytes(i))
            Next

            SetTextBoxText("TextBox1", TextBox1.Text & ControlChars.CrLf & "CLIENT: " & strReceive)

            Dim encoder As New System.Text.ASCIIEncoding()
            sendBytes = encoder.GetBytes("I have received data")

            clientSocket.Send(sendBytes)
            SetTextBoxText("TextBox1", TextBox1.Text & ControlChars.CrLf & ControlChars.CrLf & "Data sent to received client")
        Catch ex As SocketException
            ' The form was closed before a client connected, or the client dropped the connection.
        Finally
            If clientSocket IsNot Nothing Then clientSocket.Close()
            listener.Stop()
        End Try

    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ServerSide = New Thread(AddressOf toServerSide) 'Using threads, to avoid thread cross operation
        ' Foreground, so the process outlives the closed form until the exchange ends.
        ServerSide.IsBackground = False 'Setting background thread to false cause need to wait then remove
        ServerSide.Start()
        Application.DoEvents()

    End Sub

    Private Sub Form1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        listener.Stop()
    End Sub

    Private Sub SetTextBoxText(ByVal ControlName As String, ByVal Text As String)
        Dim tb As TextBox = CType(Me.Controls.Item(ControlName), TextBox)

        ' Invoke reruns this on the UI thread, blocking the worker until the text is set.
        If tb.InvokeRequired Then
            Dim d As New SetTextBoxCallback(AddressOf SetTextBoxText)
            tb.Invoke(d, New Object() {ControlName, Text})
        Else
            tb.Text = Text
        End If
    End Sub
End Class
