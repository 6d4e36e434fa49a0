Imports System.Globalization
Imports System.Resources
Imports System.Xml
Imports DevExpress.XtraEditors
Imports DVCommon

' Shared state and helpers of the picker (the form names this module). The rights check, the path
' lookup and the message lookup follow RecordManagement's ModRecordMgmt, which 009 can't reference.
Public Module modOpenvault
    Public Enum RIGHT
        LIST = 1
        PREVIEW = 2
        READ = 3
        NEWFILE = 4
        CREATEVERSION = 5
        UNDOCHECKOUT = 6
        OVERWRITEANDDELETE = 7
        CHANGESECURITY = 8
        CHANGEOWNER = 9
        NEWFOLDER = 10
        EXPORT = 11
        SETAVAILABLEPROFILE = 12
    End Enum

    Public objDB As DBOperation.clsSQLDBOperation
    Public strUserId As String
    Public blnIsAdmin As Boolean
    Public arrParam As ArrayList
    Public arrValue As ArrayList
    Public IconArrayMain As ArrayList
    Public iconCombo As New Repository.RepositoryItemImageComboBox
    Public Cl_En As New CultureInfo("en-US", True)
    Private LocRM As New ResourceManager("OpenVault.messages", GetType(modOpenvault).Assembly)

    Public Function Message(ByVal Tag As String) As String
        Try
            Return LocRM.GetString(Tag)
        Catch ex As Exception
            WriteLog(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>Admins (GR0001) hold every right; otherwise FILEFOLDERRIGHT answers non-zero.</summary>
    Public Function FileFolderRight(ByVal fid As String, ByVal FR As RIGHT, Optional ByVal UID As String = Nothing) As Boolean
        If UID Is Nothing Then
            If blnIsAdmin Then Return True
            UID = strUserId
        ElseIf CStr(objDB.cmdExecuteScalar("SELECT USERID FROM USERGROUP WHERE GROUPID='GR0001' AND USERID=@UID", False, New ArrayList From {"UID"}, New ArrayList From {UID})) = UID Then
            Return True
        End If
        Dim names As New ArrayList From {"FLFDID", "UID", "SETEMPID", "RIGHTID"}
        Dim values As New ArrayList From {fid, UID, DBNull.Value, CInt(FR)}
        Return CInt(objDB.storeProcedureScalar("FILEFOLDERRIGHT", names, values, Nothing, Nothing, Nothing, Nothing)) <> 0
    End Function

    ''' <summary>"ids>names" of a folder or file, "False>False" when there is none.</summary>
    Public Function GetPath(ByVal filefolderid As String, Optional ByVal stateDelete As String = "N") As String
        Try
            Dim id As String = If(filefolderid.Length > 10, filefolderid.Substring(filefolderid.Length - 10), filefolderid)
            Dim result As String = CStr(objDB.storeProcedureScalar("DBO.[ABSOLUTENAMEPATH]", New ArrayList From {"ID", "STATE"}, New ArrayList From {id, stateDelete},
                New ArrayList From {1, 1}, New ArrayList, New ArrayList From {SqlDbType.Char, SqlDbType.Char}, New ArrayList From {10, 1}))
            Return If(String.IsNullOrEmpty(result), "False>False", result)
        Catch ex As Exception
            WriteLog(ex.ToString)
            Return "False>False"
        End Try
    End Function

    ''' <summary>Index in the image list of the icon kept for an extension ("DVRTN" or ".pdf"), 0 when none.</summary>
    Public Function GetIconIDX(ByVal images As ImageList, ByVal strExt As String) As Integer
        Dim i As Integer = IconArrayMain.IndexOf(strExt.ToUpper(Cl_En))
        If i < 0 Then i = IconArrayMain.IndexOf(strExt)
        Return If(i >= 0 AndAlso i < images.Images.Count, i, 0)
    End Function

    ''' <summary>The user key the picker reads and writes (shortcut, OpenVault) must exist.</summary>
    Public Sub createRegistry()
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Melranex\DVSB").Close()
    End Sub

    Public Sub SkinSettings(ByVal frm As XtraForm, ByVal skin As Object)
        If skin IsNot Nothing AndAlso CStr(skin) <> "" Then
            frm.LookAndFeel.UseDefaultLookAndFeel = False
            frm.LookAndFeel.SkinName = CStr(skin)
        End If
    End Sub

    Public Sub LoadApplicationIcon(ByVal frm As Form)
        Try
            frm.Icon = New Icon(GetType(modOpenvault).Assembly.GetManifestResourceStream(GetType(modOpenvault), "rtn.ico"))
        Catch ex As Exception
            WriteLog(ex.ToString)
        End Try
    End Sub

    Public Sub editXml(ByVal tagname As String, ByVal text As String, ByVal blnAppend As Boolean)
        XMLFlags.editXml(tagname, text, blnAppend)
    End Sub
End Module

''' <summary>The user's settings file (shortcuts): one element per tag; append adds "@value".</summary>
Public Class XMLFlags
    Public Shared ReadOnly Property FilePath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Melranex", "UserSetting.xml")

    Public Shared Sub editXml(ByVal tagname As String, ByVal text As String, ByVal blnAppend As Boolean)
        Try
            Dim doc As New XmlDocument
            If IO.File.Exists(FilePath) Then doc.Load(FilePath) Else doc.AppendChild(doc.CreateElement("usersetting"))
            Dim node As XmlNode = doc.DocumentElement.SelectSingleNode(tagname.ToLower(Cl_En))
            If node Is Nothing Then node = doc.DocumentElement.AppendChild(doc.CreateElement(tagname.ToLower(Cl_En)))
            node.InnerText = If(blnAppend AndAlso node.InnerText <> "", node.InnerText & "@" & text, text)
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(FilePath))
            doc.Save(FilePath)
        Catch ex As Exception
            WriteLog(ex.ToString)
        End Try
    End Sub
End Class
