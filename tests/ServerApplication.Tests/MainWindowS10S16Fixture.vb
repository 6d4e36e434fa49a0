Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32
Imports Server_Application

''' <summary>
''' The main window behind the start: the suite database (SQL Server stand-in, DVSB from 003's
''' scripts, registry), the four services registered through the InstallUtil.exe stand-in, and the
''' globals Sub Main sets before it shows frmServer (the licence check ends the start here, so the
''' window is created directly, logged in as the administrator UR0001).
''' </summary>
Public Class MainWindowS10S16Fixture
    Implements IDisposable

    Public ReadOnly Db As New SuiteDatabase()
    Public ReadOnly OutDir As String = Path.GetDirectoryName(SuiteDatabase.FindUp("out", "dvSvrMgr.exe"))

    Private ReadOnly wasTrial As Boolean, wasUsers As Short, wasOurSql As Boolean

    Public Sub New()
        ' The Windows calls (UNCPath, LogonUser ...) go through dvSvrMgr.exe's dllmap to libwinapi.so, which must sit beside it.
        Dim winApi As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "libwinapi.so")
        If Not File.Exists(winApi) Then File.Copy(Path.Combine(OutDir, "libwinapi.so"), winApi)
        For Each svc As String() In {New String() {"dvServer.exe", "MelranexFileServer"}, New String() {"dvJbs.exe", "MelranexJobs"},
                                     New String() {"dvAlerts.exe", "MelranexAlerts"}, New String() {Path.Combine("bin", "dvOCRSB.exe"), "MelranexOCRSB"}}
            Using p As Process = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" /name={2} /account=localsystem", Path.Combine(OutDir, "InstallUtil.exe"), Path.Combine(OutDir, svc(0)), svc(1))) With {.UseShellExecute = False})
                p.WaitForExit()
            End Using
        Next
        ' FILESTREAM enabled at the instance level, as SQL Server's configuration manager records it for the instance.
        Dim sqlService As String = Path.Combine(SuiteDatabase.RegistryDir, "services", "MSSQL$MELRANEX")
        Directory.CreateDirectory(sqlService)
        File.WriteAllText(Path.Combine(sqlService, "FilestreamSettings.conf"), "EnableFilestream=True" & vbLf & "AccessLevel=2" & vbLf)
        SuiteDatabase.SetValue("UserID", "UR0001")
        SuiteDatabase.SetValue("OCRService", "False")
        SuiteDatabase.SetValue("bkWarning", "False")
        Dim cs As String = "Data Source=127.0.0.1," & Db.Port & ";Initial Catalog=DVSB;User ID=DVSBSA;password = " & SuiteDatabase.DVSBSAPassword
        connectionString = cs
        objDB = New DBOperation.clsSQLDBOperation(cs)
        sqlInstanceName = "127.0.0.1," & Db.Port
        DBName = SuiteDatabase.DBName
        DVsa = SuiteDatabase.DVSBSAPassword
        SApwd = SuiteDatabase.SaPassword
        dbUserName = "DVSBSA"
        Cl_En = New Globalization.CultureInfo("en-US")
        newImage = SystemIcons.Application
        FSname = "DVFStream"
        dtServerSettings = New DataTable("SERVERSETTINGS")
        strConnectMode = "1"
        strUserId = "UR0001"
        strUserName = "admin"
        blnSilent = False
        wasTrial = blnTrail : wasUsers = strNoOfUsers : wasOurSql = blnSQLhandleByUS
        ' The database is on an existing instance (the SQL Server stand-in), not one the setup installed.
        blnSQLhandleByUS = False
        SuiteDatabase.SetValue("InstallDBbyUs", "False")
        blnTrail = True
        strNoOfUsers = TRIAL_USER
        docsFileServer = Service("MelranexFileServer")
        docsOCR = Service("MelranexOCRSB")
        docsMISC = Service("MelranexJobs")
        docsAlert = Service("MelranexAlerts")
        docsSQL = Service("MSSQL$MELRANEX")
    End Sub

    ''' <summary>The Service Control Manager stand-in built into dvSvrMgr.exe.</summary>
    Public Shared Function Service(ByVal name As String) As Object
        Return Activator.CreateInstance(GetType(frmServer).Assembly.GetType("System.ServiceProcess.ServiceController"), name)
    End Function

    ''' <summary>A new main window, shown, on the tab of the tree node with this caption.</summary>
    Public Function OpenWindow(ByVal nodeCaption As String) As frmServer
        ' Without the file server the window offers only its services and repository pages.
        Dim fileServer As Object = Service("MelranexFileServer")
        If CInt(fileServer.Status) = 1 Then fileServer.Start() : fileServer.WaitForStatus(4, TimeSpan.FromSeconds(30))
        Dim frm As New frmServer
        frm.Show()
        Application.DoEvents()
        Visit(frm, nodeCaption)
        Return frm
    End Function

    Public Shared Sub Visit(ByVal frm As frmServer, ByVal nodeCaption As String)
        Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = Find(frm.trvleft.Nodes, nodeCaption)
        frm.trvleft.SetFocusedNode(Find(frm.trvleft.Nodes, "Services"))
        frm.trvleft.SetFocusedNode(node)
        Application.DoEvents()
    End Sub

    Private Shared Function Find(ByVal nodes As DevExpress.XtraTreeList.Nodes.TreeListNodes, ByVal caption As String) As DevExpress.XtraTreeList.Nodes.TreeListNode
        For Each n As DevExpress.XtraTreeList.Nodes.TreeListNode In nodes
            If CStr(n(0)) = caption Then Return n
            Dim inner = Find(n.Nodes, caption)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>Runs a Private handler of the window (the code joins it to its control).</summary>
    Public Shared Sub Handler(ByVal frm As Object, ByVal name As String, Optional ByVal e As EventArgs = Nothing, Optional ByVal sender As Object = Nothing)
        Dim m As MethodInfo = frm.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        m.Invoke(frm, New Object() {If(sender, frm), e})
    End Sub

    ''' <summary>
    ''' Runs an action while a timer answers every modal window it opens (message boxes and dialogs):
    ''' answer gets the window and returns the result to close it with, or Nothing to leave it open
    ''' (e.g. after clicking its own OK). Returns the texts of the windows met.
    ''' </summary>
    Public Shared Function Answering(ByVal action As Action, ByVal answer As Func(Of Form, DialogResult?)) As List(Of String)
        Dim seen As New List(Of String)
        Dim handled As New Dictionary(Of Form, DateTime)
        Dim t As New Timer With {.Interval = 150}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If Not f.Modal OrElse Not f.Visible Then Continue For
                                   If handled.ContainsKey(f) Then
                                       ' A dialog left open (its own button did nothing) is cancelled, so that a test fails instead of hanging.
                                       If DateTime.Now - handled(f) > TimeSpan.FromSeconds(20) Then seen.Add("left open: " & f.GetType().Name) : f.DialogResult = DialogResult.Cancel : f.Close()
                                       Continue For
                                   End If
                                   handled.Add(f, DateTime.Now)
                                   seen.Add(f.GetType().Name & ": " & Describe(f))
                                   Dim r As DialogResult? = answer(f)
                                   If r.HasValue AndAlso Not f.IsDisposed Then
                                       f.DialogResult = r.Value
                                       f.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            action()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>Clicks a dialog's button after the timer's tick returns, so that the windows it opens are answered too.</summary>
    Public Shared Sub Click(ByVal btn As Button, Optional ByVal afterMs As Integer = 0)
        If afterMs = 0 Then btn.BeginInvoke(New MethodInvoker(Sub() btn.PerformClick())) : Return
        Dim later As New Timer With {.Interval = afterMs}
        AddHandler later.Tick, Sub()
                                   later.Dispose()
                                   btn.PerformClick()
                               End Sub
        later.Start()
    End Sub

    ''' <summary>A message box's text (kept in a private field of Mono's message box form).</summary>
    Public Shared Function Describe(ByVal f As Form) As String
        Dim text As String = f.Text
        For Each fi As FieldInfo In f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
            If fi.FieldType Is GetType(String) AndAlso fi.Name.Contains("text") Then text &= " | " & CStr(fi.GetValue(f))
        Next
        Return text
    End Function

    ''' <summary>A value of the server key as the program sees it now.</summary>
    Public Shared Function Reg(ByVal name As String) As String
        Return CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey(SuiteDatabase.ServerKey).GetValue(name))
    End Function

    Public Shared Function Msg(ByVal tag As String) As String
        Return LocRM.GetString(tag)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each name As String In {"MelranexFileServer", "MelranexJobs", "MelranexAlerts", "MelranexOCRSB"}
            Try
                Dim sc As Object = Service(name)
                If CInt(sc.Status) = 4 Then sc.Stop() : sc.WaitForStatus(1, TimeSpan.FromSeconds(20))
            Catch ex As Exception
            End Try
        Next
        Db.Dispose()
        ' The trial state is the licence check's; other tests' windows start from theirs.
        blnTrail = wasTrial : strNoOfUsers = wasUsers : blnSQLhandleByUS = wasOurSql
    End Sub

End Class
