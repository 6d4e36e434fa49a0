Imports System.IO
Imports Microsoft.Win32
Imports DVCommon

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

Public Class ModMainTests

    <Fact>
    Public Sub TitlesFollowEditionAndNotForSale()
        NFR = False
        setEnterpriseSB(False)
        Assert.Equal("Melranex SB", strDVTitleServer)
        Assert.Equal("Melranex Small Business - Server Manager", strDVTitleLongServer)
        Assert.Equal("Melranex SB Client", strDVTitleClient)
        setEnterpriseSB(True)
        Assert.Equal("Melranex Ent.", strDVTitleServer)
        Assert.Equal("Melranex Enterprise - Server Manager", strDVTitleLongServer)
        NFR = True
        Assert.Equal("Melranex Ent.: RESELLER COPY – NOT FOR SALE", strDVTitleServer)
        Assert.Equal("Melranex Ent. – NOT FOR SALE", strDVCommonTitle)
        ' The retention title follows NFR alone, whatever the edition.
        Assert.Equal("Melranex Records Retention – NOT FOR SALE", strDVTitleRetnetion)
        setEnterpriseSB(False)
        Assert.Equal("Melranex Records Retention – NOT FOR SALE", strDVTitleRetnetion)
        NFR = False
    End Sub

    <Fact>
    Public Sub SetEnterpriseSBResetsEveryShowFlag()
        setEnterpriseSB(True)
        ShowExport = False
        Assert.True(ShowRetetion And ShowShareLink And ShowReport And ShowAuditRemarks)
        setEnterpriseSB(True)
        Assert.True(ShowExport)
        setEnterpriseSB(False)
        Assert.False(ShowRetetion Or ShowShareLink Or ShowExport Or ShowReport Or ShowAuditRemarks)
        Assert.False(blnEnterpriseEdition)
    End Sub

    <Fact>
    Public Sub WriteLogServerStartsWithVersionAndAppends()
        Dim folder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/Melranex"
        Dim logFile As String = folder & "/DVServer_Log.log"
        Directory.CreateDirectory(folder)
        If File.Exists(logFile) Then File.Delete(logFile)
        Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("version", "5.7.1025")
        WriteLogServer("first entry")
        WriteLogServer("second entry")
        Dim lines As String() = File.ReadAllLines(logFile)
        Assert.Contains("Software version 5.7.1025-----", lines(0))
        Assert.Contains("first entry", lines)
        Assert.Contains("second entry", lines)
        ' Past 512 KB the log is started again with a new version header.
        File.AppendAllText(logFile, New String("x"c, 512 * 1024 + 1))
        WriteLogServer("after the cap")
        lines = File.ReadAllLines(logFile)
        Assert.Contains("Software version", lines(0))
        Assert.DoesNotContain("first entry", lines)
        File.Delete(logFile)
    End Sub

    <Fact>
    Public Sub EncryptThenDecryptGivesTheTextBack()
        Dim cipher As String = Encrypt("sa-Passw0rd", "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "SHA1", 2, "IV_PLACEHOLDER16", 256)
        Assert.NotEqual("sa-Passw0rd", cipher)
        Assert.Equal(24, cipher.Length)
        Assert.Equal("sa-Passw0rd", Decrypt(cipher, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "SHA1", 2, "IV_PLACEHOLDER16", 256))
        ' Text that is not Base64 is logged and gives Nothing.
        Assert.Null(Decrypt("not base64!", "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "SHA1", 2, "IV_PLACEHOLDER16", 256))
    End Sub

    <Fact>
    Public Sub DatesRoundTripAsMonthDayYear()
        Assert.Equal("3/5/2024", String_to_Date(New Date(2024, 3, 5)))
        Assert.Equal(New Date(2024, 3, 5), formatdate("3/5/2024"))
        Assert.Equal("", String_to_Date(Nothing))
        ' A day that does not exist gives Date Nothing.
        Assert.Equal(Date.MinValue, formatdate("2/30/2024"))
    End Sub

    <Fact>
    Public Sub ChkFileExistsNumbersTakenNames()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim wanted As String = dir & "/report.pdf"
        Assert.Equal(wanted, chkFileExists(wanted))
        File.WriteAllText(wanted, "a")
        File.WriteAllText(dir & "/report-1.pdf", "b")
        Assert.Equal(dir & "\report-2.pdf", chkFileExists(wanted))
        Directory.Delete(dir, True)
    End Sub
End Class
