''' <summary>
''' The SMTP settings of the server, shared by the whole process. The host program fills them
''' (003 from SERVERSETTINGS, 008 from SERVERSETTINGS and the registry); the senders read them.
''' </summary>
Public Class SMTPSettings
    Public Shared SMTPHost As String = ""
    Public Shared PortNo As String = ""
    Public Shared UserName As String = ""
    Public Shared Pwd As String = ""
    Public Shared EnabledSSL As Boolean = False
    Public Shared SenderEmail As String = ""
    Public Shared SenderName As String = ""
    Public Shared RecepientEmail As String = ""
    Public Shared EnableEmailAlerts As Boolean = False
    Public Shared ClientSideAlert As Boolean = False
End Class
