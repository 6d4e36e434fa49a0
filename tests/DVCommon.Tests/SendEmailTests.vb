Imports System.IO
Imports DVCommon

Public Class SendEmailTests

    <Fact>
    Public Sub SendEmailDeliversRecipientsSubjectBodyAndAttachment()
        Dim server As New SmtpListener
        Dim attachment As String = Path.Combine(Path.GetTempPath(), "alert-list.txt")
        File.WriteAllText(attachment, "attached text")
        Dim result As String = clsSendEmail.SendEmail("a@example.test; b@example.test", "hidden@example.test", "copy@example.test", "server@example.test", "Test subject", "<b>Body</b>", attachment, "127.0.0.1", server.Port.ToString, "", "", False, "Melranex Server")
        server.WaitDone()
        Assert.Equal("", result)
        Assert.Equal(4, server.Recipients.Count)
        Assert.Contains("<server@example.test>", server.MailFrom)
        Assert.Contains("Subject: Test subject", server.Data)
        Assert.Contains("Melranex Server", server.Data)
        Assert.Contains("alert-list.txt", server.Data)
        Assert.DoesNotContain("hidden@example.test", server.Data)
        File.Delete(attachment)
    End Sub

    <Fact>
    Public Sub SendEmailReturnsTheErrorWhenTheServerRefuses()
        Dim server As New SmtpListener
        Dim result As String = clsSendEmail.SendEmail("refused@example.test", "", "", "server@example.test", "s", "b", Nothing, "127.0.0.1", server.Port.ToString, "", "", False, "")
        server.WaitDone()
        Assert.NotEqual("", result)
        Assert.Empty(server.Recipients)
    End Sub

    <Fact>
    Public Sub RegistryPasswordDecryptsIntoTheConnectionString()
        ' 003 keeps the DVSBSA password encrypted with this key set; 005 reads it back through
        ' DecryptString and builds its connection string.
        Dim stored As String = Encrypt("Dv$b-pass", "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
        Dim connection As New System.Data.SqlClient.SqlConnectionStringBuilder(GetSQLConnectionStringBuilder("localhost\MELRANEX", "DVSBSA", DecryptString(stored), "DVSB"))
        Assert.Equal("Dv$b-pass", connection.Password)
        Assert.Equal("localhost\MELRANEX", connection.DataSource)
        Assert.Equal("DVSB", connection.InitialCatalog)
        Assert.Equal("DVSBSA", connection.UserID)
    End Sub
End Class
