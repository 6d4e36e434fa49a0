Imports System.Security.Cryptography

' Helpers the record form calls that are in no file of the project: the content hash sent with a new
' record (HASHCODEB, Binary(8)) and error logging to the client and server logs.
Friend Module ModRecordHelpers
    Public Enum LogLocation
        Client = 1
        Server = 2
        All = 3
    End Enum

    ''' <summary>First 8 bytes of the SHA-256 of the content.</summary>
    Public Function GetHash(ByVal data As Byte()) As Byte()
        Using sha As SHA256 = SHA256.Create()
            Return sha.ComputeHash(If(data, New Byte() {})).Take(8).ToArray()
        End Using
    End Function

    Public Function GetHash(ByVal text As String) As Byte()
        Return GetHash(System.Text.Encoding.UTF8.GetBytes(If(text, "")))
    End Function

    Public Sub WriteLogError(ByVal where As LogLocation, ByVal ex As Exception)
        If where <> LogLocation.Server Then WriteLog(ex.ToString)
        If where <> LogLocation.Client Then WriteLogServer(ex.ToString)
    End Sub
End Module
