' Opens the record, physical-record and record-management screens for a caller. The constructor
' stores the calling mode and user id and loads the message resources. Each Call method then uses
' that mode to choose a registry branch, reads the instance, database name and encrypted password,
' decrypts the password and builds a connection string. It then disposes any previous objDB,
' creates a new one and shows its form. Dispose releases whichever objDB was created last.
Imports DVCommon
Imports RecordManagement.ModRecordMgmt
''' <summary>
''' Class purpose : Retention Class
''' </summary>
''' <summary>
''' Opens the record, physical-record and retention screens. Before each one it rebuilds the shared
''' database connection from registry settings.
''' </summary>
Public Class ClsRecordMgt
    Implements IDisposable
    ' Retention class initializes the objects of the main screen
    Public Sub New(intCallFrom As Integer, struid As String)
        ' Errors are written to the log and shown in a message box only when show_error is True;
        ' every method here follows this pattern and none rethrows.
        Try
            ' The stored mode decides which registry branch the Call methods read: 2 uses the
            ' current user's key and 3 uses the local machine's server key.
            intCallRention = intCallFrom
            strUserId = struid
            ' Resource manager over the messages resource embedded in this assembly, used to look
            ' up localized text.
            LocRM = New Resources.ResourceManager("RecordManagement.messages", GetType(ClsRecordMgt).Assembly) '--added for ML
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' <para>'Purpose: To Call Retention Form </para>
    ''' <para>calledform-> Calling from BSB,DSB</para>
    ''' </summary>
    ''' <param name="selMode">1-> Folder, 2-> Document</param>
    ''' <param name="Recid">Record id</param>
    ''' <param name="dtRecordsColl">Apply for from Utility,Comple Report</param>
    ''' <param name="intFocusRow"> Focus the row in parent form</param>
    ''' <param name="arrRecordList">Apply for from Utility,Comple Report</param>
    ''' <remarks></remarks>
    Public Sub CallRecodsForm(selMode As String, intcallFrom As Integer, Recid As String, Optional dtRecordsColl As DataTable = Nothing, Optional intFocusRow As Integer = 0, Optional arrRecordList As ArrayList = Nothing, Optional isMultipleFiles As Boolean = False)
        Dim strServer As String, strDBName As String, strDBPwd As String, strInstance As String, strComputer As String

        Try

            ' Mode 2 reads the per-user key; the password is stored encrypted and is decrypted
            ' before it goes into the connection string.
            If intCallRention = 2 Then
                strServer = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melranex\DVSB", False).GetValue("Server")
                strInstance = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melranex\DVSB", False).GetValue("SQLInstanceName")
                strDBName = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melranex\DVSB").GetValue("DBName")
                strDBPwd = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melranex\DVSB").GetValue("DBpwd")
                strDBPwd = DVCommon.DecryptString(strDBPwd)
            ElseIf intCallRention = 3 Then
                ' Mode 3 reads the machine-wide server key, where the password value has a
                ' different name from the per-user one.
                strComputer = System.Net.Dns.GetHostName()
                strInstance = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SQLInstanceName")
                strDBName = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DBName")
                strDBPwd = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBSa")
                strDBPwd = DVCommon.DecryptString(strDBPwd)
            End If
            ' The login name is fixed; only the instance, database name and password come from the
            ' registry.
            connectionString = DVCommon.GetSQLConnectionStringBuilder(strInstance, "DVSBSA", strDBPwd, strDBName)

            ' The previous connection object is disposed before objDB is reassigned, so repeated
            ' calls release it rather than abandon it.
            If objDB IsNot Nothing Then
                objDB.Dispose()
            End If
            objDB = New DBOperation.clsSQLDBOperation(connectionString)

            Dim frmRetention As frmRTNNewRecord
            ' The form is shown modally, so this call blocks until the user closes it, and it is
            ' disposed straight afterwards.
            frmRetention = New frmRTNNewRecord(selMode, intcallFrom, False, Recid, 2, dtRecordsColl, intFocusRow, arrRecordList, False)
            frmRetention.ShowDialog()
            frmRetention.Dispose()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Call Physical Records Form 
    ''' </summary>
    ''' <param name="FolderID">Locker id</param>
    ''' <param name="FolderName">Locker name</param>
    ''' <remarks></remarks>
    Public Sub CallPhysicalRecodsForm(FolderID As String, FolderName As String)
        Dim strServer As String, strDBName As String, strDBPwd As String, strInstance As String, strComputer As String

        Try

            ' Same registry lookup and connection rebuild as in CallRecodsForm, keyed on the same
            ' stored mode.
            If intCallRention = 2 Then
                strServer = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melranex\DVSB", False).GetValue("Server")
                strInstance = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melranex\DVSB", False).GetValue("SQLInstanceName")
                strDBName = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melranex\DVSB").GetValue("DBName")
                strDBPwd = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melranex\DVSB").GetValue("DBpwd")
                strDBPwd = DVCommon.DecryptString(strDBPwd)
            ElseIf intCallRention = 3 Then
                strComputer = System.Net.Dns.GetHostName()
                strInstance = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SQLInstanceName")
                strDBName = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DBName")
                strDBPwd = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBSa")
                strDBPwd = DVCommon.DecryptString(strDBPwd)
            End If
            connectionString = DVCommon.GetSQLConnectionStringBuilder(strInstance, "DVSBSA", strDBPwd, strDBName)

            If objDB IsNot Nothing Then
                objDB.Dispose()
            End If
            objDB = New DBOperation.clsSQLDBOperation(connectionString)

            Dim frmRetention As frmRTNNewRecord
            ' Physical-record variant of the same form, opened for a single folder id and name; it
            ' is modal and disposed after it closes.
            frmRetention = New frmRTNNewRecord(True, FolderID, FolderName)
            frmRetention.ShowDialog()
            frmRetention.Dispose()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Purpose :Call the Retention Form
    ''' Calling from Form-> Docsbar
    ''' </summary>
    ''' <param name="struid">Active User</param>
    ''' <remarks></remarks>
    Public Sub CallRetentionModule(struid As String)
        Dim strServer As String, strDBName As String, strDBPwd As String, strInstance As String, strComputer As String
        Try

            ' Same registry lookup and connection rebuild as the other two Call methods.
            If intCallRention = 2 Then
                strServer = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melranex\DVSB", False).GetValue("Server")
                strInstance = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melranex\DVSB", False).GetValue("SQLInstanceName")
                strDBName = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melranex\DVSB").GetValue("DBName")
                strDBPwd = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melranex\DVSB").GetValue("DBpwd")
                strDBPwd = DVCommon.DecryptString(strDBPwd)
            ElseIf intCallRention = 3 Then
                strComputer = System.Net.Dns.GetHostName()
                strInstance = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SQLInstanceName")
                strDBName = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DBName")
                strDBPwd = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBSa")
                strDBPwd = DVCommon.DecryptString(strDBPwd)
            End If
            connectionString = DVCommon.GetSQLConnectionStringBuilder(strInstance, "DVSBSA", strDBPwd, strDBName)

            If objDB IsNot Nothing Then
                objDB.Dispose()
            End If
            objDB = New DBOperation.clsSQLDBOperation(connectionString)


            ' Unlike the other methods, the management screen is shown modelessly and maximized,
            ' so this returns at once and does not dispose the form; the form receives the mode
            ' stored by the constructor.
            Call New frmRTNRecordManagement(struid, intCallRention) With {
                .WindowState = FormWindowState.Maximized
            }.Show()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub
    ' Retention class Dispose
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Releases resources first, then tells the garbage collector that no finalizer run is
        ' needed for this instance.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ' Retention class Dispose
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Disposes the connection whatever the value of disposing; any exception, for example when
        ' no Call method has yet created objDB, is swallowed.
        Try
            objDB.Dispose()
        Catch ex As Exception

        End Try
    End Sub
End Class
