' Stands in for the product's file server dvServer.exe (Windows service MelranexFileServer, not in this repo).
' Run under mono-service, it listens on TCP 127.0.0.1:3831, the port the server manager probes to see that
' the file service is up (a connect, then close); it accepts each connection and closes it, as it serves no clients here.
Imports System.Net
Imports System.Net.Sockets
Imports System.ServiceProcess

Public Class FileServerService
    Inherits ServiceBase

    Public Const Port As Integer = 3831
    Private listener As TcpListener

    Public Sub New()
        ServiceName = "MelranexFileServer"
    End Sub

    Shared Sub Main()
        ServiceBase.Run(New ServiceBase() {New FileServerService()})
    End Sub

    Protected Overrides Sub OnStart(ByVal args() As String)
        listener = New TcpListener(IPAddress.Loopback, Port)
        listener.Start()
        listener.BeginAcceptTcpClient(AddressOf Accepted, Nothing)
    End Sub

    Private Sub Accepted(ByVal result As IAsyncResult)
        Try
            listener.EndAcceptTcpClient(result).Close()
            listener.BeginAcceptTcpClient(AddressOf Accepted, Nothing)
        Catch ex As ObjectDisposedException
            ' the listener was stopped
        End Try
    End Sub

    Protected Overrides Sub OnStop()
        listener.Stop()
    End Sub

End Class
