' Sends the text typed in TextBox2 as ASCII to a TCP server on this machine at port 15001. It then
' reads one reply and appends each step, the reply or a socket error to TextBox1. Each click opens
' and closes its own connection.
Imports System.Net.Sockets
Imports System.Text

Public Class Form1


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Input that is empty or only whitespace returns before any connection is tried.
        If TextBox2.Text.Trim() = "" Then
            Exit Sub
        End If

        Dim clientSocket As New TcpClient()
        Dim networkStream As NetworkStream
        Dim sendBytes As Byte()
        Dim bytesFrom(256) As Byte
        Dim dataReceived As String
        Dim asen As New ASCIIEncoding()

        Dim ReqMessage As String = TextBox2.Text

        Dim i As Integer = 0

        TextBox1.Text = TextBox1.Text & "Connecting....."

        Try
            clientSocket.Connect("127.0.0.1", 15001)

            TextBox1.Text = TextBox1.Text & vbNewLine & "Connected to server"

            networkStream = clientSocket.GetStream()

            sendBytes = asen.GetBytes(ReqMessage)
            networkStream.Write(sendBytes, 0, sendBytes.Length)
            TextBox1.Text = TextBox1.Text & vbNewLine & "Data send..."

            ' One Read returns up to 100 bytes of whatever has arrived, so a longer reply is cut
            ' short, and i is 0 if the server closes first.
            i = networkStream.Read(bytesFrom, 0, 100)

            dataReceived = ""
            For j As Integer = 0 To i - 1
                dataReceived = dataReceived & Convert.ToChar(bytesFrom(j))
            Next

            TextBox1.Text = TextBox1.Text & vbNewLine & "SERVER: " & dataReceived

        Catch ex As SocketException
            TextBox1.Text = TextBox1.Text & vbNewLine & ex.Message
        Finally
            ' Runs on both success and failure, so the connection is released either way.
            clientSocket.Close()
        End Try


        Console.WriteLine()
    End Sub


End Class
