Imports System.Net
Imports System.Net.Sockets
Imports System.IO
Imports System.Threading

''' <summary>
''' A one-connection SMTP listener on loopback for the tests: it records the envelope and the
''' message text, and refuses recipients whose address starts with "refused".
''' </summary>
Public Class SmtpListener
    Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly worker As Thread
    Public ReadOnly Recipients As New List(Of String)
    Public MailFrom As String = ""
    Public Data As String = ""

    Public Sub New()
        listener.Start()
        worker = New Thread(AddressOf Serve) With {.IsBackground = True}
        worker.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public Sub WaitDone()
        worker.Join(10000)
        listener.Stop()
    End Sub

    Private Sub Serve()
        Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
            Dim reader As New StreamReader(stream)
            Dim writer As New StreamWriter(stream) With {.AutoFlush = True, .NewLine = vbCrLf}
            writer.WriteLine("220 localhost ready")
            Do
                Dim line As String = reader.ReadLine()
                If line Is Nothing Then Exit Do
                Dim verb As String = line.Split(" "c, ":"c)(0).ToUpperInvariant()
                Select Case verb
                    Case "EHLO", "HELO" : writer.WriteLine("250 localhost")
                    Case "MAIL" : MailFrom = line.Substring(10) : writer.WriteLine("250 OK")
                    Case "RCPT"
                        If line.Substring(8).TrimStart("<"c).StartsWith("refused") Then
                            writer.WriteLine("550 mailbox unavailable")
                        Else
                            Recipients.Add(line.Substring(8)) : writer.WriteLine("250 OK")
                        End If
                    Case "DATA"
                        writer.WriteLine("354 go ahead")
                        Dim text As New Text.StringBuilder
                        Do
                            Dim dataLine As String = reader.ReadLine()
                            If dataLine Is Nothing OrElse dataLine = "." Then Exit Do
                            text.AppendLine(dataLine)
                        Loop
                        Data = text.ToString()
                        writer.WriteLine("250 queued")
                    Case "QUIT" : writer.WriteLine("221 bye") : Exit Do
                    Case Else : writer.WriteLine("250 OK")
                End Select
            Loop
        End Using
    End Sub
End Class
