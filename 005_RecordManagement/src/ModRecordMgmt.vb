' Shared helpers for record management: permission checks, localized message lookup, an existence
' check and path resolution, all run through the database object held in objDB. The module-level
' fields hold session state (current user, admin flag, resource manager, database object) that
' must be set before these functions are called, since objDB and LocRM are used without checks.
' Both rights checks first short-circuit for administrators, then send the enum's numeric value to
' a stored procedure and treat any nonzero scalar as granted. Errors are written with WriteLog and
' shown in a dialog only when show_error is True.
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Resources
Imports DevExpress.XtraEditors
Imports DVCommon

Module ModRecordMgmt
    Public Enum APPRIGHT
        CREATECABINETS = 1
        CREATESECTIONS = 2
        CREATEPROFILEPROPERTY = 3
        SETAUDITSETTINGS = 4
        QUERYAUDITTRAIL = 5
        CUSTOMIZEFLAGS_ICONS = 6
        SETTEMPLATE = 7
        EMPTYRECYCLEBIN = 8
    End Enum

    ''' <summary>
    ''' Values are sent unchanged as RIGHTID to FILEFOLDERRIGHT, so they must line up with the
    ''' database's right ids; renumbering changes which right is checked.
    ''' </summary>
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

    Public Enum ClickOnButton
        ApprovedBatch = 1
        DisposedBatch = 2
        RejectBatch = 3
    End Enum

    ''' <summary>
    ''' Values are sent unchanged as RTNRIGHTFLAG to RTNAPPLICATIONRIGHT, so renumbering changes
    ''' which right is checked.
    ''' </summary>
    Public Enum RTNRIGHT
        CREATERECORDS = 1
        EDITDELETERECORD = 2
        CHECKOUTRECORDS = 3
        CREATEBATCH = 4
        APPROVEDBATCH = 5
        DISPOSEBATCH = 6
    End Enum

    Public strUserId As String

    ''' <summary>
    ''' Shared parameter lists; FileFolderRight assigns new lists to these fields on every call, so
    ''' their contents afterwards reflect the last rights request.
    ''' </summary>
    Public arrParam As ArrayList
    Public arrValue As ArrayList
    Public objDB As DBOperation.clsSQLDBOperation
    Friend msgForm As XtraMessageBox
    Public LocRM As ResourceManager

    Public blnIsAdmin As Boolean
    Public connectionString As String
    Public brcolorSECTION As Drawing.Color
    Public Cl_En As New CultureInfo("en-US", True)
    Public intCallRention As Integer

    ''' <summary>
    ''' Entry point with hard-wired arguments for ClsRecordMgt and CallRetentionModule; any
    ''' exception is logged rather than propagated.
    ''' </summary>
    Sub main()
        Try
            Dim objMgtAruments As New ClsRecordMgt(2, "UR0001")
            objMgtAruments.CallRetentionModule("UR0001")
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' If GetString throws, the error is logged and the function returns Nothing because no value
    ''' was assigned; an unknown tag also yields Nothing from ResourceManager.GetString.
    ''' </summary>
    Public Function Message(ByVal Tag As String) As String
        Try
            Message = LocRM.GetString(Tag)
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Function

    Public Function IsFileFolderExist(ByVal strFileID As String) As Boolean
        Try
            ' A Nothing id is sent as an empty string and single quotes are doubled so the id
            ' stays inside the SQL literal; only the exact scalar "T" counts as existing.
            If objDB.cmdExecuteScalar(String.Format("SELECT DBO.ISFILEFOLDEREXIST('{0}')", If(strFileID, "").Replace("'", "''")), False) = "T" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                MsgBox(ex.ToString)
            End If
            ' Unlike Message, failures are rethrown after logging, so callers must handle them.
            Throw ex
        End Try
    End Function

    Public Function FileFolderRight(ByVal fid As String, ByVal FR As ModRecordMgmt.RIGHT, Optional ByVal UID As String = Nothing) As Boolean
        Dim intRightID As Integer
        Dim iva As Integer

        Try
            ' With an explicit UID, membership in group GR0001 grants every right at once; a
            ' non-member falls through to the stored procedure. Without a UID, the session flag
            ' blnIsAdmin plays that role.
            If UID IsNot Nothing Then
                If objDB.cmdExecuteScalar(String.Format("SELECT USERID FROM USERGROUP WHERE GROUPID='GR0001' AND USERID='{0}'", UID.Replace("'", "''")), False).ToString = UID.ToString Then
                    Return True
                Else
                End If
            Else
                If blnIsAdmin Then
                    Return True
                End If
            End If

            ' Each listed case maps to its own numeric value, so intRightID ends up equal to the
            ' numeric value of FR; a value outside the enum leaves intRightID at 0.
            Select Case FR
                Case RIGHT.LIST
                    intRightID = RIGHT.LIST
                    Exit Select
                Case RIGHT.PREVIEW
                    intRightID = RIGHT.PREVIEW
                    Exit Select
                Case RIGHT.READ
                    intRightID = RIGHT.READ
                    Exit Select
                Case RIGHT.NEWFILE
                    intRightID = RIGHT.NEWFILE
                    Exit Select
                Case RIGHT.CREATEVERSION
                    intRightID = RIGHT.CREATEVERSION
                    Exit Select
                Case RIGHT.OVERWRITEANDDELETE
                    intRightID = RIGHT.OVERWRITEANDDELETE
                    Exit Select
                Case RIGHT.CHANGESECURITY
                    intRightID = RIGHT.CHANGESECURITY
                    Exit Select
                Case RIGHT.CHANGEOWNER
                    intRightID = RIGHT.CHANGEOWNER
                    Exit Select
                Case RIGHT.NEWFOLDER
                    intRightID = RIGHT.NEWFOLDER
                    Exit Select
                Case RIGHT.EXPORT
                    intRightID = RIGHT.EXPORT
                    Exit Select
                Case RIGHT.UNDOCHECKOUT
                    intRightID = RIGHT.UNDOCHECKOUT
                    Exit Select
                Case RIGHT.SETAVAILABLEPROFILE
                    intRightID = RIGHT.SETAVAILABLEPROFILE
                    Exit Select
            End Select

            ' Writes the module-level lists rather than locals, replacing whatever another caller
            ' left in them.
            arrParam = New ArrayList
            arrValue = New ArrayList

            arrParam.Add("FLFDID")
            arrValue.Add(fid)
            arrParam.Add("UID")
            If UID Is Nothing Then
                ' A missing UID means the check runs for the session user in strUserId.
                arrValue.Add(strUserId)
            Else
                arrValue.Add(UID)
            End If
            arrParam.Add("SETEMPID")
            ' SETEMPID is always sent as a database null from this function.
            arrValue.Add(DBNull.Value)
            arrParam.Add("RIGHTID")
            arrValue.Add(intRightID)
            iva = objDB.storeProcedureScalar("FILEFOLDERRIGHT", arrParam, arrValue, Nothing, Nothing, Nothing, Nothing)
            ' Nothing for an Integer is 0, so any nonzero result grants the right: a result of 1
            ' returns True, 0 returns False.
            If iva <> Nothing Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
            Throw ex
        End Try
    End Function

    Public Function RTNAppRight(ByVal RR As ModRecordMgmt.RTNRIGHT) As Boolean
        Dim intRightID As Integer
        ' These locals shadow the module-level lists, so this function leaves the shared arrParam
        ' and arrValue untouched.
        Dim arrParam As ArrayList
        Dim arrValue As ArrayList
        Try
            If blnIsAdmin Then
                Return True
            End If
            Select Case RR
                Case RTNRIGHT.CREATERECORDS
                    intRightID = RTNRIGHT.CREATERECORDS
                    Exit Select
                Case RTNRIGHT.EDITDELETERECORD
                    intRightID = RTNRIGHT.EDITDELETERECORD
                    Exit Select
                Case RTNRIGHT.CHECKOUTRECORDS
                    intRightID = RTNRIGHT.CHECKOUTRECORDS
                    Exit Select
                Case RTNRIGHT.CREATEBATCH
                    intRightID = RTNRIGHT.CREATEBATCH
                    Exit Select
                Case RTNRIGHT.APPROVEDBATCH
                    intRightID = RTNRIGHT.APPROVEDBATCH
                    Exit Select
                Case RTNRIGHT.DISPOSEBATCH
                    intRightID = RTNRIGHT.DISPOSEBATCH
                    Exit Select
            End Select
            arrParam = New ArrayList
            arrValue = New ArrayList
            arrParam.Add("UID") : arrValue.Add(strUserId)
            arrParam.Add("RTNRIGHTFLAG") : arrValue.Add(intRightID)
            Dim iva As Integer = objDB.storeProcedureScalar("RTNAPPLICATIONRIGHT", arrParam, arrValue, Nothing, Nothing, Nothing, Nothing)
            If iva <> Nothing Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Errors are not rethrown; control leaves the Try without a Return, so the function
            ' yields the Boolean default False and the right is denied.
            WriteLog(ex.ToString)
            If show_error = True Then
                MsgBox(ex.ToString)
            End If
        Finally
            arrParam = Nothing
            arrValue = Nothing
        End Try
    End Function

    Public Function GetPath(ByVal filefolderid As String, Optional ByVal stateDelete As String = "N") As String
        Dim arrParams As ArrayList
        Dim arrValues As ArrayList
        Dim arrDirect As ArrayList
        Dim arrValueDir As ArrayList
        Dim arrType As ArrayList
        Dim arrLength As ArrayList
        Dim strResult As String = ""

        Try
            arrParams = New ArrayList
            arrValues = New ArrayList
            arrDirect = New ArrayList
            arrValueDir = New ArrayList
            arrType = New ArrayList
            arrLength = New ArrayList

            arrParams.Add("ID")
            ' Only the last ten characters are sent, matching the CHAR(10) parameter: for
            ' "ABCDEFGHIJKL" the reversed string's first ten characters, reversed back, give
            ' "CDEFGHIJKL". Shorter ids pass through unchanged.
            If filefolderid.Count >= 10 Then
                Dim strReverseID As String = StrReverse(filefolderid)
                arrValues.Add(StrReverse(strReverseID.Substring(0, 10)))
            Else
                arrValues.Add(filefolderid)
            End If

            arrDirect.Add(1)
            arrType.Add(SqlDbType.Char)
            arrLength.Add(10)

            ' STATE defaults to "N" and is passed through as a one-character flag.
            arrParams.Add("STATE")
            arrValues.Add(stateDelete)
            arrDirect.Add(1)
            arrType.Add(SqlDbType.Char)
            arrLength.Add(1)

            strResult = objDB.storeProcedureScalar("DBO.[ABSOLUTENAMEPATH]", arrParams, arrValues, arrDirect, arrValueDir, arrType, arrLength)
            If strResult <> "" Then
                Return strResult
            Else
                ' GetPath has not been assigned yet, and VB compares Nothing equal to "", so an
                ' empty result becomes the sentinel "False>False", the same value returned on
                ' error.
                If GetPath = "" Then
                    GetPath = "False>False"
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            GetPath = "False>False"
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If

        Finally
            ' The shared command on objDB is disposed after every call, whether the lookup
            ' succeeded or failed.
            objDB.sqlcmd.Dispose()
            arrParams = Nothing
            arrValues = Nothing
        End Try
    End Function
End Module
