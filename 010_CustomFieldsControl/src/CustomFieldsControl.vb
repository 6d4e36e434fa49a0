' A DevExpress user control that shows a record's custom fields in a grid, lets the user edit them
' with an editor chosen per field type, and writes them back to the database. CF_Connection has to
' run first, because it creates the ObjDB object that every query here uses. GetLookupData loads
' the definitions and values into dtCFV and writes a snapshot to a temp XML file. It then binds
' dtCFV through setCFGridColumns, and Save_customfield later posts the grid's non-blank values as
' spade-delimited strings. Separately, dsFl_CF keeps an in-memory CUSTOMFIELDS table grouped by
' RECOID, which the copy, remove and set helpers maintain.
Imports DBOperation
Imports DVCommon
Imports System.Data
Imports DevExpress.XtraEditors
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors.Controls
Imports System.Data.OleDb
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraEditors.Repository
Imports System.IO
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid

''' <summary>
''' Almost every member catches its own exceptions, logs them with WriteLog and shows them only when
''' show_error is set. Callers therefore usually get a default result such as False or Nothing
''' rather than an exception.
''' </summary>
Public Class CustomFieldsControl
    Inherits DevExpress.XtraEditors.XtraUserControl

    Public Event AuditCustomFieldsValueChange(ByVal fid As String)
    ''' <summary>
    ''' Backing field for AllowEdit. setCFGridColumns also reads it when it decides whether to hide
    ''' the CFREQUIRED column or place it last.
    ''' </summary>
    Dim blnAllowEdit As Boolean
    ''' <summary>
    ''' Type names such as DATE, TEXT and STATIC are upper-cased under en-US. This keeps the
    ''' comparisons independent of the user's culture, where ToUpper could map letters differently.
    ''' </summary>
    Dim Cl_En As New System.Globalization.CultureInfo("en-US", True)
    Dim strCFId As String
    ''' <summary>
    ''' Holds the table returned by GETALL, and setCFGridColumns binds this same table to the grid.
    ''' Grid edits and the row pruning in Save_customfield therefore change this table directly.
    ''' </summary>
    Public dtCFV As New DataTable
    Dim _CustomFieldsFocus As Boolean
    ''' <summary>
    ''' strcustomfieldid receives the spade-joined list of field ids that createCFid builds.
    ''' </summary>
    Dim strCFvalue, strcustomfieldid As String

    ''' <summary>
    ''' These repository editors are shared across rows. CustomRowCellEditForEditing reconfigures
    ''' them each time a value cell starts editing.
    ''' </summary>
    Dim repchkedit As New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Dim repspnedit As New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Dim repDateedit As New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Dim repcmbedit As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    ''' <summary>
    ''' Declared WithEvents so repLkpupEdit_ProcessNewValue stays attached when a new lookup
    ''' instance is assigned to this field.
    ''' </summary>
    Private WithEvents repLkpupEdit As New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    ''' <summary>
    ''' Per-field caches of allowed values, keyed by table name equal to the custom field id.
    ''' dslkpstatic feeds STATIC combos and dslkp feeds TEXT lookups; GetLookupData clears both.
    ''' </summary>
    Dim dslkpstatic As New DataSet
    Dim dslkp As New DataSet

    'Local variables
    Public dsFl_CF As New DataSet
    ''' <summary>
    ''' Written by the DisplayOnly setter.
    ''' </summary>
    Dim blnBottamPanelCFV As Boolean

    ''' <summary>
    ''' Id of the record last passed to GetLookupData. An empty value makes Save_customfield skip
    ''' saving, and only its file-name part is ever sent to the database.
    ''' </summary>
    Public strFlFldrId As String
    Dim blnRTNCFVal As Boolean

    ''' <summary>
    ''' Parameter names and values for stored procedure calls, kept as two parallel lists at class
    ''' level. Every caller clears them after use so the next call starts empty.
    ''' </summary>
    Dim arrParam1 As New ArrayList
    Dim arrValue1 As New ArrayList
    ''' <summary>
    ''' Save_Org_Values overwrites this file each time a load returns at least one row.
    ''' </summary>
    Dim strxmlpath As String = Path.GetTempPath + "\Melranex\CFValues.xml"

    ''' <summary>
    ''' Raised from gvCustomFields_CellValueChanged with the grid row handle, the column and the new
    ''' value.
    ''' </summary>
    Public Event CustomFieldValueChanged(ByVal irow As Integer, ByVal col As DevExpress.XtraGrid.Columns.GridColumn, ByVal value As Object)

    Public Event gridcustomfield_mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event gridcustomfield_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event gotfocus_customfield(ByVal sender As Object)
    Public Event AuditTrailcustomfield(ByVal fid As String)
    ''' <summary>
    ''' Raised after a successful save, carrying the file-name part of the id and dtCFV as it stands
    ''' after pruning.
    ''' </summary>
    Public Event SavecustomfieldColumns(ByVal fid As String, ByVal dt As DataTable)

    ''' <summary>
    ''' Stays Nothing until CF_Connection gets a non-empty connection string. Before that, every
    ''' database call fails inside its method's catch block.
    ''' </summary>
    Private ObjDB As clsSQLDBOperation

    Private _strUserID As String
    Public Property strUserID() As String
        Get
            Return _strUserID
        End Get
        Set(ByVal value As String)
            _strUserID = value
        End Set
    End Property

    Private _ConString As String
    Public Property ConString() As String
        Get
            Return _ConString
        End Get
        Set(ByVal value As String)
            _ConString = value
        End Set
    End Property

#Region "Purpose: Constructor"

    Public Sub New()
        Me.InitializeComponent()
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' The setter adjusts the grid at once, so it can be set before or after data is bound.
    ''' </summary>
    Public Property AllowEdit() As Boolean
        Get
            Return blnAllowEdit
        End Get
        Set(ByVal value As Boolean)
            blnAllowEdit = value
            If blnAllowEdit Then
                Me.gvCustomFields.OptionsBehavior.Editable = True
                ' Columns("X") gives no column when X is absent, so the Contains checks skip the
                ' adjustment until the data has been bound. The name column stays locked even in
                ' edit mode.
                If Me.gvCustomFields.Columns.Contains(Me.gvCustomFields.Columns("CFNAME")) Then Me.gvCustomFields.Columns("CFNAME").OptionsColumn.AllowEdit = False
                If Me.gvCustomFields.Columns.Contains(Me.gvCustomFields.Columns("CFREQUIRED")) Then Me.gvCustomFields.Columns("CFREQUIRED").VisibleIndex = 2

                Me.gvCustomFields.FocusRectStyle = DrawFocusRectStyle.RowFocus
            Else
                Me.gvCustomFields.OptionsBehavior.Editable = False
                ' The focus rectangle is removed only when the required column exists, meaning
                ' after data has been bound.
                If Me.gvCustomFields.Columns.Contains(Me.gvCustomFields.Columns("CFREQUIRED")) Then
                    Me.gvCustomFields.Columns("CFREQUIRED").Visible = False
                    Me.gvCustomFields.FocusRectStyle = DrawFocusRectStyle.None
                End If
            End If


        End Set
    End Property
    ''' <summary>
    ''' The setter switches the grid to a borderless, read-only look without row shading or
    ''' horizontal lines when True, and restores shading and lines when False.
    ''' </summary>
    Public Property DisplayOnly() As Boolean
        Get

        End Get
        Set(ByVal value As Boolean)
            blnBottamPanelCFV = value
            Me.gvCustomFields.BorderStyle = BorderStyles.NoBorder
            Me.gvCustomFields.OptionsView.EnableAppearanceOddRow = Not value
            Me.gvCustomFields.OptionsView.ShowHorzLines = Not value
            Me.gvCustomFields.OptionsBehavior.ReadOnly = value
        End Set
    End Property
    Public Property customfieldId() As String
        Get
            Return strCFId
        End Get
        Set(ByVal value As String)
            strCFId = value
        End Set
    End Property
    ''' <summary>
    ''' Stores a flag for the host to set and read; nothing in this control acts on it.
    ''' </summary>
    Public Property CustomFieldsLostfocus() As Boolean
        Get
            Return _CustomFieldsFocus
        End Get
        Set(ByVal value As Boolean)
            _CustomFieldsFocus = value
        End Set
    End Property


#End Region

#Region "Save_Org_Values"

    ''' <summary>
    ''' Writes a copy of the freshly loaded values to strxmlpath, creating the temp folder on demand
    ''' and replacing any earlier file.
    ''' </summary>
    Private Sub Save_Org_Values(ByVal dttemp As DataTable)
        Try
            If Not Directory.Exists(Path.GetTempPath + "\Melranex") Then
                Directory.CreateDirectory(Path.GetTempPath + "\Melranex")
            End If
            ' XmlSerializer cannot serialize a DataTable that has no name. Because the table is
            ' passed by reference, this also renames dtCFV itself.
            dttemp.TableName = "CUSTOMFIELDS"
            Dim objStreamReader As StreamWriter
            Dim x As New Xml.Serialization.XmlSerializer(dttemp.GetType)
            objStreamReader = New StreamWriter(strxmlpath)
            x.Serialize(objStreamReader, dttemp)
            objStreamReader.Close()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub

#End Region

#Region "GetLookupData"
    ''' <summary>
    ''' Loads the custom fields for a record id, or for no record when the id is empty, and rebinds
    ''' the grid unless blninternal is True. blnpropval is only stored.
    ''' </summary>
    Sub GetLookupData(ByVal strfid As String, Optional ByVal blnpropval As Boolean = False, Optional ByVal blninternal As Boolean = False)
        Try
            strFlFldrId = strfid
            blnRTNCFVal = blnpropval
            ' Dropping the cached lookup lists makes the editors query their value lists again for
            ' the new record.
            dslkp.Tables.Clear()
            dslkpstatic.Tables.Clear()

            arrParam1.Clear()
            arrValue1.Clear()
            ' INTID is set to 11 when an id is present and to 12 when it is empty, and GETALL
            ' receives it along with FID and UID.
            If strFlFldrId.Trim <> "" Then
                arrParam1.Add("INTID")
                arrValue1.Add(11)
            Else
                arrParam1.Add("INTID")
                arrValue1.Add(12)
            End If
            arrParam1.Add("FID")
            ' Only the last path segment is sent as FID. For example, "C:\docs\FL001" becomes
            ' "FL001".
            arrValue1.Add(Path.GetFileName(strFlFldrId))
            arrParam1.Add("UID")
            arrValue1.Add(strUserID)
            dtCFV = ObjDB.storeProcedureDataTable("GETALL", arrParam1, arrValue1, Nothing)
            arrParam1.Clear()
            arrValue1.Clear()
            ' With blninternal True, dtCFV is refreshed but the grid and the XML snapshot keep
            ' their previous contents.
            If blninternal = False Then
                ' The snapshot is written only when rows came back, but the grid is rebound in
                ' both branches so an empty result clears it.
                If dtCFV.Rows.Count > 0 Then
                    Save_Org_Values(dtCFV)
                    setCFGridColumns(dtCFV)
                Else
                    setCFGridColumns(dtCFV)
                End If

            End If


        Catch ex As System.Exception
            ' The grid still holds the previous record's values, so the ID is blanked and
            ' Save_customfield writes nothing under the new one.
            strFlFldrId = ""
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub

#End Region

#Region "createDSFl_CF"
    ''' <summary>
    ''' Idempotent: the CUSTOMFIELDS table is created only once. False comes back only if building
    ''' it throws.
    ''' </summary>
    Public Function createDSFl_CF() As Boolean
        Try
            If Not dsFl_CF.Tables.Contains("CUSTOMFIELDS") Then
                Dim tblcustomfields As DataTable = createcustomfieldTable()
                dsFl_CF.Tables.Add(tblcustomfields)
            End If
            Return True
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Blanks the value and RECOID cells in the grid. The loop count comes from dsFl_CF's
    ''' CUSTOMFIELDS table, not from the grid, and the loop is skipped when that table does not
    ''' exist.
    ''' </summary>
    Public Function ClearCFValues()
        Try
            If dsFl_CF.Tables.Contains("CUSTOMFIELDS") Then
                For i As Integer = 0 To dsFl_CF.Tables("CUSTOMFIELDS").Rows.Count - 1

                    gvCustomFields.SetRowCellValue(i, "CUSTFIELDVALUE", "")
                    gvCustomFields.SetRowCellValue(i, "RECOID", "")

                Next
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Function

#Region "CreateCustomEditTable"

    ''' <summary>
    ''' Builds the six-column, all-string schema that dsFl_CF uses. The array bound 5 gives six
    ''' slots.
    ''' </summary>
    Private Function createcustomfieldTable() As DataTable
        Try
            Dim tblcustomfield As DataTable = New DataTable("CUSTOMFIELDS")
            Dim colsCFMetadata(5) As DataColumn
            colsCFMetadata(0) = New DataColumn("CUSTFIELDID", Type.GetType("System.String"))
            colsCFMetadata(1) = New DataColumn("CFNAME", Type.GetType("System.String"))
            colsCFMetadata(2) = New DataColumn("CFREQUIRED", Type.GetType("System.String"))
            colsCFMetadata(3) = New DataColumn("CUSTFIELDVALUE", Type.GetType("System.String"))
            colsCFMetadata(4) = New DataColumn("CFDATATYPE", Type.GetType("System.String"))
            colsCFMetadata(5) = New DataColumn("RECOID", Type.GetType("System.String"))

            tblcustomfield.Columns.AddRange(colsCFMetadata)
            Return tblcustomfield
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Function

#End Region


    ''' <summary>
    ''' Removes grid rows that repeat the id of the row above and have a blank value, then stores
    ''' the remaining ids joined by spade characters in strcustomfieldid.
    ''' </summary>
    Private Function createCFid()
        Try

            Dim strNewid As String
            Dim strrcfId As String
            Dim i As Short
            Dim rcount As Integer
            Dim dtrow As DataRow
            ' The loop walks bottom-up so that removing a row does not shift handles it has yet to
            ' visit, and it stops at 1 because row 0 has no row above. For example, ids A,A,B with
            ' values x,"",y lose the second row, which gives "A♠B".
            For rcount = gvCustomFields.RowCount - 1 To 1 Step -1
                If rcount = 0 Then
                    strrcfId = gvCustomFields.GetRowCellValue(rcount, "CUSTFIELDID")
                Else
                    strrcfId = gvCustomFields.GetRowCellValue(rcount - 1, "CUSTFIELDID")
                End If
                If (rcount <> 0) AndAlso ((strrcfId = gvCustomFields.GetRowCellValue(rcount, "CUSTFIELDID")) And (gvCustomFields.GetRowCellValue(rcount, "CUSTFIELDVALUE").ToString.Trim = "")) Then
                    dtrow = (TryCast(gvCustomFields.GetRow(rcount), Data.DataRowView)).Row
                    CType(gdCustomFields.DataSource, DataTable).Rows.Remove(dtrow)
                End If
            Next
            ' Returns an empty string when no table is bound. Otherwise it commits the removals
            ' before the ids are read.
            If gdCustomFields.DataSource Is Nothing Then
                Return ""
            Else
                CType(gdCustomFields.DataSource, DataTable).AcceptChanges()

            End If

            For i = 0 To gvCustomFields.RowCount - 1
                If i = 0 Then
                    strNewid = gvCustomFields.GetRowCellValue(i, "CUSTFIELDID")
                Else
                    strNewid = strNewid & "♠" & gvCustomFields.GetRowCellValue(i, "CUSTFIELDID")
                End If
            Next
            strcustomfieldid = strNewid

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Function
#Region "Copy CF data from source doc to destination doc"

    ''' <summary>
    ''' Replaces every CUSTOMFIELDS row of destDocid with copies of srcdocid's rows.
    ''' </summary>
    Function copyCFdata(ByVal srcdocid As String, ByVal destDocid As String)
        Try

            With dsFl_CF.Tables("CUSTOMFIELDS")
                'Remove selected docid record if exist
                Dim RowsCFvals = From alCFvals In (From rc In .AsEnumerable()) Where alCFvals("RECOID") = destDocid
                If RowsCFvals.Count > 0 Then
                    For i As Integer = RowsCFvals.Count - 1 To 0 Step -1
                        Dim row As DataRow = RowsCFvals(i)
                        dsFl_CF.Tables("CUSTOMFIELDS").Rows.Remove(row)
                    Next
                End If
                ' Commits the removals so the table carries no pending changes before the copies
                ' are added.
                dsFl_CF.Tables("CUSTOMFIELDS").AcceptChanges()


                Dim rowscopyCFvals = From alCFvals In (From rc In .AsEnumerable()) Where alCFvals("RECOID") = srcdocid
                If rowscopyCFvals.Count > 0 Then
                    Dim newstlrow As DataRow
                    ' Each column is copied through ToString, so DBNull values arrive as empty
                    ' strings. RECOID is set to the destination id.
                    For Each alrow1 As DataRow In rowscopyCFvals
                        newstlrow = dsFl_CF.Tables("CUSTOMFIELDS").NewRow
                        newstlrow("RECOID") = destDocid
                        newstlrow("CUSTFIELDID") = alrow1("CUSTFIELDID").ToString
                        newstlrow("CFNAME") = alrow1("CFNAME").ToString
                        newstlrow("CFREQUIRED") = alrow1("CFREQUIRED").ToString
                        newstlrow("CFDATATYPE") = alrow1("CFDATATYPE").ToString
                        newstlrow("CUSTFIELDVALUE") = alrow1("CUSTFIELDVALUE").ToString
                        dsFl_CF.Tables("CUSTOMFIELDS").Rows.Add(newstlrow)
                    Next
                End If

                dsFl_CF.Tables("CUSTOMFIELDS").AcceptChanges()
            End With

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Function
#End Region

#Region "Remove FileDetails related profile data from dsFl_CF"

    ''' <summary>
    ''' Deletes every row whose RECOID matches. It returns True even when nothing matched, and False
    ''' only on an exception.
    ''' </summary>
    Function RemoveFileDetailsProfileData(ByVal RECOID As String) As Boolean
        Try

            'Remove selected docid record if exist
            Dim RowsRECOID = From alRECOID In (From rc In dsFl_CF.Tables("CUSTOMFIELDS").AsEnumerable()) Where alRECOID("RECOID") = RECOID
            If RowsRECOID.Count > 0 Then
                For i As Integer = RowsRECOID.Count - 1 To 0 Step -1
                    Dim row As DataRow = RowsRECOID(i)
                    dsFl_CF.Tables("CUSTOMFIELDS").Rows.Remove(row)
                Next
            End If
            dsFl_CF.Tables("CUSTOMFIELDS").AcceptChanges()


            Return True

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
            Return False
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Replaces the CUSTOMFIELDS rows for RECOID with a fresh copy of dtCFV, so dsFl_CF reflects
    ''' what the grid currently holds.
    ''' </summary>
    Function setFiledetailspCFdata(ByVal RECOID As String) As Boolean
        Try

            Dim RowsRECOID = From alRECOID In (From rc In dsFl_CF.Tables("CUSTOMFIELDS").AsEnumerable()) Where alRECOID("RECOID") = RECOID


            If RowsRECOID.Count > 0 Then
                For i As Integer = RowsRECOID.Count - 1 To 0 Step -1
                    Dim row As DataRow = RowsRECOID(i)
                    dsFl_CF.Tables("CUSTOMFIELDS").Rows.Remove(row)
                Next

                ' Committed only when something was removed. The rows added below remain in the
                ' Added state.
                dsFl_CF.Tables("CUSTOMFIELDS").AcceptChanges()
            End If

            For i As Integer = 0 To dtCFV.Rows.Count - 1
                Dim CFrow As DataRow = dsFl_CF.Tables("CUSTOMFIELDS").NewRow
                CFrow("RECOID") = RECOID

                CFrow("CUSTFIELDID") = dtCFV.Rows(i)("CUSTFIELDID").ToString
                CFrow("CFNAME") = dtCFV.Rows(i)("CFNAME").ToString
                CFrow("CFREQUIRED") = dtCFV.Rows(i)("CFREQUIRED").ToString
                CFrow("CFDATATYPE") = dtCFV.Rows(i)("CFDATATYPE").ToString
                ' Non-empty DATE values are parsed with CDate and passed through String_to_Date.
                ' Empty ones leave CUSTFIELDVALUE as DBNull.
                If CFrow("CFDATATYPE").ToString.ToUpper(Cl_En) = "DATE" Then
                    If dtCFV.Rows(i)("CUSTFIELDVALUE").ToString <> "" Then
                        CFrow("CUSTFIELDVALUE") = String_to_Date(CDate(dtCFV.Rows(i)("CUSTFIELDVALUE").ToString))
                    End If
                Else
                    ' Other values are cut to 255 characters. For example, a 300-character value
                    ' keeps only its first 255.
                    If dtCFV.Rows(i)("CUSTFIELDVALUE").ToString.Length > 255 Then
                        CFrow("CUSTFIELDVALUE") = dtCFV.Rows(i)("CUSTFIELDVALUE").ToString.Substring(0, 255)
                    Else
                        CFrow("CUSTFIELDVALUE") = dtCFV.Rows(i)("CUSTFIELDVALUE").ToString
                    End If
                End If
                dsFl_CF.Tables("CUSTOMFIELDS").Rows.Add(CFrow)
            Next
            Return True

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Finds the first row whose value is blank and whose CFREQUIRED text is "True", focuses that
    ''' row, and returns False. It returns True when every required row has a value.
    ''' </summary>
    Public Function checkCFREQUIRED(Optional ByVal blnShowmsg As Boolean = True) As Boolean
        Try
            Dim RowCount As Integer
            For RowCount = 0 To gvCustomFields.RowCount - 1
                If gvCustomFields.GetRowCellValue(RowCount, "CUSTFIELDVALUE").ToString.Trim = "" AndAlso gvCustomFields.GetRowCellValue(RowCount, "CFREQUIRED").ToString.Trim = "True" Then
                    gvCustomFields.FocusedRowHandle = RowCount
                    Return False
                End If
            Next
            Return True


        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Saves the grid's values for strFlFldrId and returns True only when the stored procedure ran
    ''' and both events were raised. When the id is empty or a required field is blank, it returns
    ''' False without writing anything.
    ''' </summary>
    Public Function Save_customfield() As Boolean
        Try
            Dim blnSaveCF As Boolean = True
            If strFlFldrId <> "" Then
                If Not checkCFREQUIRED() Then Exit Function

                For i As Integer = 0 To gvCustomFields.RowCount - 1
                    If gvCustomFields.GetRowCellValue(i, "CUSTFIELDVALUE").ToString.Trim <> "" Then
                        blnSaveCF = False

                        Exit For
                    End If
                Next
                Dim RowCount As Integer
                Dim RowCount1 As Short
                Dim strrcfId As String

                Dim dtrow As DataRow
                ' Same bottom-up pruning as createCFid. A repeated field id with a blank value is
                ' dropped, while the first occurrence of each id is always kept.
                For RowCount = gvCustomFields.RowCount - 1 To 1 Step -1
                    If RowCount = 0 Then
                        strrcfId = gvCustomFields.GetRowCellValue(RowCount, "CUSTFIELDID")
                    Else
                        strrcfId = gvCustomFields.GetRowCellValue(RowCount - 1, "CUSTFIELDID")
                    End If
                    If (RowCount <> 0) AndAlso ((strrcfId = gvCustomFields.GetRowCellValue(RowCount, "CUSTFIELDID")) And (gvCustomFields.GetRowCellValue(RowCount, "CUSTFIELDVALUE").ToString.Trim = "")) Then
                        dtrow = (TryCast(gvCustomFields.GetRow(RowCount), Data.DataRowView)).Row
                        CType(gdCustomFields.DataSource, DataTable).Rows.Remove(dtrow)
                    End If
                Next
                CType(gdCustomFields.DataSource, DataTable).AcceptChanges()
                Dim strsql1 As String = ""
                ' Only ids whose file name starts with FL, in any case, get their existing rows
                ' deleted first. Single quotes are doubled to keep the SQL string literal intact.
                If Path.GetFileName(strFlFldrId).ToUpper(Cl_En).StartsWith("FL") Then
                    strsql1 = String.Format("DELETE FROM RTNRECORDCFVALUES WHERE FILEID='{0}'", Replace(Path.GetFileName(strFlFldrId), "'", "''"))
                End If
                ObjDB.cmdExecuteNonQuery(strsql1, Nothing, Nothing, Nothing, Nothing)
                Dim custfldrid As String = ""
                Dim custfildvalues As String = ""
                ' Only rows with a non-blank value are sent. Ids and values are appended in the
                ' same order, so position n in one string matches position n in the other.
                For RowCount1 = 0 To gvCustomFields.RowCount - 1
                    If gvCustomFields.GetRowCellValue(RowCount1, "CUSTFIELDVALUE").ToString.Trim <> "" Then
                        If custfldrid = "" Then
                            custfldrid = gvCustomFields.GetRowCellValue(RowCount1, "CUSTFIELDID")
                        Else
                            custfldrid = custfldrid & "♠" & gvCustomFields.GetRowCellValue(RowCount1, "CUSTFIELDID")
                        End If

                        If custfildvalues = "" Then
                            ' Date values are sent as the result of String_to_Date on the parsed
                            ' cell value, while other types are sent trimmed.
                            If gvCustomFields.GetRowCellValue(RowCount1, "CFDATATYPE").ToString.ToUpper(Cl_En) = "DATE" Then
                                If gvCustomFields.GetRowCellValue(RowCount1, "CUSTFIELDVALUE").ToString.Trim <> "" Then
                                    custfildvalues = String_to_Date(CDate(gvCustomFields.GetRowCellValue(RowCount1, "CUSTFIELDVALUE")))
                                Else
                                    custfildvalues = custfildvalues
                                End If
                            Else
                                custfildvalues = gvCustomFields.GetRowCellValue(RowCount1, "CUSTFIELDVALUE").ToString.Trim
                            End If
                        Else
                            If gvCustomFields.GetRowCellValue(RowCount1, "CFDATATYPE").ToString.ToUpper(Cl_En) = "DATE" Then
                                If gvCustomFields.GetRowCellValue(RowCount1, "CUSTFIELDVALUE").ToString.Trim <> "" Then
                                    custfildvalues = custfildvalues & "♠" & String_to_Date(CDate(gvCustomFields.GetRowCellValue(RowCount1, "CUSTFIELDVALUE")))
                                Else
                                    custfildvalues = custfildvalues & "♠"
                                End If

                            Else
                                custfildvalues = custfildvalues & "♠" & gvCustomFields.GetRowCellValue(RowCount1, "CUSTFIELDVALUE").ToString.Trim
                            End If
                        End If
                    End If
                Next
                ' Both strings always end with a spade. For example, rows A="x", B="" and C="5"
                ' give "A♠C♠" and "x♠5♠", and no filled rows gives a lone spade.
                custfldrid = custfldrid & "♠"
                custfildvalues = custfildvalues & "♠"

                ' Names and values are added in matching order to lists that the previous caller
                ' left cleared.
                arrParam1.Add("CUSTFIELDID")
                arrParam1.Add("CUSTFIELDVALUE")
                arrParam1.Add("FILEID")


                arrValue1.Add(custfldrid)
                arrValue1.Add(custfildvalues)
                arrValue1.Add(Path.GetFileName(strFlFldrId))

                ObjDB.storeProcedureNonQuery("RTNUPDATECFVALUES", arrParam1, arrValue1)

                arrParam1.Clear()
                arrValue1.Clear()


                ' The audit event fires only after the stored procedure has returned without
                ' throwing.
                RaiseEvent AuditTrailcustomfield(Path.GetFileName(strFlFldrId))

                ' Date conversion is applied to a copy and then rolled back, so dtCFV itself is
                ' raised unchanged apart from the pruning above.
                Dim dtTmp As New Data.DataTable
                dtTmp = dtCFV.Copy
                For Each row As DataRow In dtTmp.Rows
                    If row("CFDATATYPE").ToString.ToUpper(Cl_En) = "DATE" Then
                        If (Not (row("CUSTFIELDVALUE").ToString Is Nothing Or row("CUSTFIELDVALUE").ToString = "")) Then row("CUSTFIELDVALUE") = String_to_Date(row("CUSTFIELDVALUE"))
                    End If
                Next
                dtTmp.RejectChanges()
                ' Assigning to the function name sets the return value to True. Earlier exits
                ' leave it False.
                save_customfield = True
                RaiseEvent SavecustomfieldColumns(Path.GetFileName(strFlFldrId), dtCFV)

            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Prepares the table for display and binds it. Because the table is passed ByRef and changed
    ''' in place, dtCFV itself is altered.
    ''' </summary>
    Private Sub setCFGridColumns(ByRef dttemp As DataTable)

        Try
            Dim strRcfId As String
            For Each row1 As DataRow In dttemp.Rows
                ' strRcfId starts as Nothing, which VB treats as equal to "", so the first row
                ' takes the Else branch.
                If strRcfId <> "" Then


                    ' A row that repeats the previous field id loses its name. For example, ids
                    ' A,A,B display "A" once, and gvCustomFields_CustomDrawCell leaves that blank
                    ' label without a colon.
                    If row1("CUSTFIELDID") = strRcfId Then
                        row1("CFNAME") = DBNull.Value
                    Else
                        strRcfId = row1("CUSTFIELDID")
                    End If
                Else

                    strRcfId = row1("CUSTFIELDID")
                End If

                If row1("CFDATATYPE").ToString.ToUpper(Cl_En) = "DATE" Then
                    ' Non-empty DATE values are replaced by the date part returned from
                    ' formatdate, which drops any time of day.
                    If (Not (row1("CUSTFIELDVALUE").ToString Is Nothing Or row1("CUSTFIELDVALUE").ToString = "")) Then row1("CUSTFIELDVALUE") = formatdate(row1("CUSTFIELDVALUE")).Date
                End If

            Next

            ' The columns named below must exist in the bound table. If one is missing, an
            ' exception stops the remaining setup and is logged.
            Me.gdCustomFields.DataSource = dttemp
            gvCustomFields.Columns("CFDATATYPE").Visible = False

            ' The required flag is drawn as image 0 of imgcustomfield when checked, instead of a
            ' standard check box.
            repchkedit.Images = imgcustomfield
            repchkedit.CheckStyle = CheckStyles.UserDefined
            repchkedit.ImageIndexChecked = 0
            gvCustomFields.Columns("CFREQUIRED").ColumnEdit = repchkedit
            gvCustomFields.Columns("CUSTFIELDID").Visible = False
            gvCustomFields.Columns("CFORDER").Visible = False

            gvCustomFields.Columns("RECOID").Visible = False
            gvCustomFields.Columns("CFNAME").VisibleIndex = 0


            ' The final order is name, then value, then the required flag (edit mode only). CFNAME
            ' is set to 0 first and then to 1.
            If Not AllowEdit Then
                gvCustomFields.Columns("CFREQUIRED").Visible = False
            Else
                gvCustomFields.Columns("CFREQUIRED").VisibleIndex = 4
            End If
            gvCustomFields.Columns("CFNAME").VisibleIndex = 1
            gvCustomFields.Columns("CUSTFIELDVALUE").VisibleIndex = 2

            gvCustomFields.Columns("CFNAME").OptionsColumn.AllowEdit = False
            gvCustomFields.Columns("CFNAME").OptionsColumn.AllowSize = True
            gvCustomFields.Columns("CFNAME").OptionsColumn.AllowFocus = False

            gvCustomFields.Columns("CFREQUIRED").OptionsColumn.AllowEdit = False
            gvCustomFields.Columns("CFREQUIRED").OptionsColumn.FixedWidth = True
            gvCustomFields.Columns("CFREQUIRED").OptionsColumn.AllowSize = False
            gvCustomFields.Columns("CFREQUIRED").OptionsColumn.AllowFocus = False

            gvCustomFields.Columns("CUSTFIELDVALUE").OptionsColumn.AllowEdit = True
            gvCustomFields.Columns("CUSTFIELDVALUE").OptionsColumn.AllowFocus = True

            gvCustomFields.Columns("CFNAME").Width = 65
            gvCustomFields.Columns("CFREQUIRED").Width = 10


            gvCustomFields.Columns("CUSTFIELDVALUE").Width = 80

            ' Captions come from resources, so they follow the application's localization.
            gvCustomFields.Columns("CFNAME").Caption = My.Resources.gvCustomFields_Col_CF_Cap
            gvCustomFields.Columns("CFREQUIRED").Caption = My.Resources.gvCustomFields_Col_RQDFLD_Cap
            gvCustomFields.Columns("CUSTFIELDVALUE").Caption = My.Resources.gvCustomFields_Col_CFVAL_Cap

            ' FOLDERFILEID may or may not be present in the result, so it is hidden only when it
            ' exists.
            If gvCustomFields.Columns.Contains(gvCustomFields.Columns("FOLDERFILEID")) Then gvCustomFields.Columns("FOLDERFILEID").Visible = False

            Me.gdCustomFields.Refresh()

        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Values longer than 255 characters are cut back. SetRowCellValue runs this handler again with
    ''' the shorter value, so listeners receive CustomFieldValueChanged for it before this call
    ''' raises the event with e.Value.
    ''' </summary>
    Private Sub gvCustomFields_CellValueChanged(ByVal sender As System.Object, ByVal e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles gvCustomFields.CellValueChanged
        Try
            If e.Value Is Nothing Then Exit Sub
            If e.Value.ToString <> "" AndAlso e.Value.ToString.Length > 255 Then gvCustomFields.SetRowCellValue(e.RowHandle, e.Column, e.Value.ToString.Substring(0, 255))
            RaiseEvent CustomFieldValueChanged(e.RowHandle, e.Column, e.Value)

        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Changes only the displayed text: DATE values appear as short dates in the current culture,
    ''' and CFREQUIRED appears as the localized Yes or No.
    ''' </summary>
    Private Sub gvCustomFields_CustomColumnDisplayText(ByVal sender As System.Object, ByVal e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs) Handles gvCustomFields.CustomColumnDisplayText
        Try
            If e.Column Is gvCustomFields.Columns("CUSTFIELDVALUE") Then
                Dim varDateType As String = CType(gvCustomFields.GetRowCellValue(e.RowHandle, gvCustomFields.Columns("CFDATATYPE")), String)
                Dim dateVal As DateTime = Nothing
                ' DBNull or empty values return early and keep the grid's default text.
                If varDateType.ToUpper(Cl_En) = "DATE" Then

                    If Not IsDBNull(gvCustomFields.GetRowCellValue(e.RowHandle, e.Column)) AndAlso gvCustomFields.GetRowCellValue(e.RowHandle, e.Column) <> "" Then
                        dateVal = CType(gvCustomFields.GetRowCellValue(e.RowHandle, e.Column), DateTime)
                    Else
                        Exit Sub
                    End If
                    e.DisplayText = FormatDateTime(CDate(e.Value), DateFormat.ShortDate)
                End If
            End If
            If e.Column Is gvCustomFields.Columns("CFREQUIRED") Then
                Dim varDateType As String = CType(gvCustomFields.GetRowCellValue(e.RowHandle, gvCustomFields.Columns("CFREQUIRED")), String)
                ' Only the exact text "True" counts as Yes. Any other content, including DBNull,
                ' shows No.
                If varDateType = "True" Then
                    e.DisplayText = My.Resources.App_Yes
                Else
                    e.DisplayText = My.Resources.App_No

                End If
            End If

        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Bolds the name column and appends ": " to it. For example, "Author" becomes "Author: ",
    ''' while blank names and names already ending in a colon are left alone.
    ''' </summary>
    Private Sub gvCustomFields_CustomDrawCell(ByVal sender As System.Object, ByVal e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles gvCustomFields.CustomDrawCell
        Try
            If e.Column.Name = "colCFNAME" Then
                e.Appearance.Font = New Font(e.Appearance.Font, FontStyle.Bold)

                If Not e.DisplayText.Trim = "" And Not e.DisplayText.Trim.EndsWith(":") Then e.DisplayText += ": "
            End If
        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Chooses the editor for a value cell from CFDATATYPE: STATIC gets a pick-only combo, TEXT
    ''' gets a lookup that accepts new text, DATE gets a short-date editor and NUMERIC gets a spin
    ''' editor. Any other type keeps the grid's default editor.
    ''' </summary>
    Private Sub gvCustomFields_CustomRowCellEditForEditing(ByVal sender As System.Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles gvCustomFields.CustomRowCellEditForEditing

        Try
            If e.Column Is CType(sender, GridView).Columns("CUSTFIELDVALUE") Then
                Dim gv As GridView = CType(sender, GridView)
                ' This local variable hides the class-level strCFId, and the field id it holds
                ' names the cache table.
                Dim strCFId As String = CType(gv.GetRowCellValue(e.RowHandle, gv.Columns("CUSTFIELDID")), String)
                If gv.GetRowCellValue(e.RowHandle, gv.Columns("CFDATATYPE")).ToString.ToUpper(Cl_En) = "STATIC" Then

                    ' A new combo is built every time so that items from another field do not
                    ' carry over. The leading empty item lets the user clear the value.
                    repcmbedit = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                    repcmbedit.Items.Add("")
                    With repcmbedit
                        .HotTrackItems = True
                        .ImmediatePopup = True

                        .AutoComplete = True
                        .Sorted = True
                        .TextEditStyle = TextEditStyles.DisableTextEditor
                        .NullText = ""
                    End With
                    Dim strsql As String
                    e.RepositoryItem = repcmbedit
                    ' Values are queried once per field id and cached under that id until
                    ' GetLookupData clears the cache.
                    If Not dslkpstatic.Tables.Contains(strCFId) Then
                        strsql = String.Format("SELECT CFID, CUSTFIELDVALUE FROM RTNCUSTFIELDVALUES WHERE CUSTFIELDID ='{0}' ORDER BY CUSTFIELDVALUE", Replace(strCFId, "'", "''"))

                        ObjDB.cmdDataset(strsql, dslkpstatic, strCFId)
                    End If
                    If dslkpstatic.Tables(strCFId).Rows.Count > 0 Then
                        For Each row As DataRow In dslkpstatic.Tables(strCFId).Rows
                            ' Item(1) is CUSTFIELDVALUE. Sorted reorders the items, and the empty
                            ' item sorts first.
                            repcmbedit.Items.Add(row.Item(1))
                        Next
                    End If
                End If
                If gv.GetRowCellValue(e.RowHandle, gv.Columns("CFDATATYPE")).ToString.ToUpper(Cl_En) = "TEXT" Then


                    ' A new lookup is built on each edit, and WithEvents moves the ProcessNewValue
                    ' handler to the new instance.
                    repLkpupEdit = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
                    e.RepositoryItem = repLkpupEdit

                    Dim strsql As String
                    If Not dslkp.Tables.Contains(strCFId) Then

                        ' The value column is selected twice under the names P2 and P1, giving
                        ' table columns CFID, P2, P1. Below, P2 becomes the value member and P1
                        ' the display member.
                        strsql = String.Format("SELECT CFID, CUSTFIELDVALUE P2,CUSTFIELDVALUE P1 FROM RTNCUSTFIELDVALUES WHERE CUSTFIELDID ='{0}' ORDER BY CUSTFIELDVALUE", Replace(strCFId, "'", "''"))
                        ObjDB.cmdDataset(strsql, dslkp, strCFId)
                        ' A blank row with CFID 0 is inserted at the top so an empty choice is
                        ' always available.
                        Dim tblSampleRow As DataRow = dslkp.Tables(strCFId).NewRow
                        tblSampleRow("CFID") = 0
                        tblSampleRow("P1") = ""
                        tblSampleRow("P2") = ""
                        dslkp.Tables(strCFId).Rows.InsertAt(tblSampleRow, 0)

                        ' The cell's existing text is appended as an extra row so the lookup can
                        ' match it. This happens only when the list is first fetched, because
                        ' later edits reuse the cached table.
                        If gv.GetRowCellValue(e.RowHandle, gv.Columns("CUSTFIELDVALUE")) IsNot DBNull.Value AndAlso gv.GetRowCellValue(e.RowHandle, gv.Columns("CUSTFIELDVALUE")).ToString.Trim <> String.Empty Then

                            Dim dtrow As DataRow = dslkp.Tables(strCFId).NewRow

                            dtrow("CFID") = -21
                            dtrow("P1") = gv.GetRowCellValue(e.RowHandle, gv.Columns("CUSTFIELDVALUE")).ToString.Trim
                            dtrow("P2") = gv.GetRowCellValue(e.RowHandle, gv.Columns("CUSTFIELDVALUE")).ToString.Trim

                            dslkp.Tables(strCFId).Rows.Add(dtrow)
                        End If
                    End If


                    With repLkpupEdit
                        .DataSource = dslkp.Tables(strCFId)
                        .Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo(dslkp.Tables(strCFId).Columns(1).ToString))
                        .Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo(dslkp.Tables(strCFId).Columns(2).ToString))
                        .Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo(dslkp.Tables(strCFId).Columns(0).ToString))

                        .Columns(0).Caption = "CFID"
                        .Columns(1).Caption = My.Resources.repLkup_col1_cap
                        .Columns(2).Caption = My.Resources.repLkup_col2_cap

                        ' CFID and P2 are hidden, leaving only P1 visible in the drop-down.
                        .Columns(dslkp.Tables(strCFId).Columns(0).ToString).Visible = False
                        .Columns(dslkp.Tables(strCFId).Columns(1).ToString).Visible = False

                        .DisplayMember = dslkp.Tables(strCFId).Columns(2).ToString
                        .ValueMember = dslkp.Tables(strCFId).Columns(1).ToString
                        .TextEditStyle = TextEditStyles.Standard
                        .ImmediatePopup = False
                        .AutoHeight = False
                        .CaseSensitiveSearch = False
                        ' Lists with fewer than 7 rows get 5 visible rows, and longer lists get 7.
                        If dslkp.Tables(strCFId).Rows.Count < 7 Then
                            .DropDownRows = 5
                        Else
                            .DropDownRows = 7
                        End If
                        .HotTrackItems = True
                        .NullText = ""

                        .ReadOnly = False
                        .ShowFooter = False
                        .ShowHeader = False
                        .SortColumnIndex = 3

                    End With

                End If
                ' The shared date editor is set to the culture's short date pattern "d" for both
                ' editing and display.
                If gv.GetRowCellValue(e.RowHandle, gv.Columns("CFDATATYPE")).ToString.ToUpper(Cl_En) = "DATE" Then
                    e.RepositoryItem = repDateedit

                    repDateedit.EditMask = "d"
                    repDateedit.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
                    repDateedit.EditFormat.FormatString = "d"
                    repDateedit.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
                    repDateedit.DisplayFormat.FormatString = "d"
                End If

                ' The spin editor uses mask "d", which allows whole numbers only.
                If gv.GetRowCellValue(e.RowHandle, gv.Columns("CFDATATYPE")).ToString.ToUpper(Cl_En) = "NUMERIC" Then
                    e.RepositoryItem = repspnedit
                    repspnedit.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                    repspnedit.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                    repspnedit.Mask.EditMask = "d"
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Adds typed text that is not in the list to the cached lookup table, so the TEXT editor
    ''' accepts it and offers it again until GetLookupData clears the cache.
    ''' </summary>
    Private Sub repLkpupEdit_ProcessNewValue(ByVal sender As Object, ByVal e As ProcessNewValueEventArgs) Handles repLkpupEdit.ProcessNewValue
        Try
            Dim le As DevExpress.XtraEditors.LookUpEdit = CType(gvCustomFields.ActiveEditor, DevExpress.XtraEditors.LookUpEdit)
            Dim strCFId As String = CType(gvCustomFields.GetRowCellValue(gvCustomFields.FocusedRowHandle, "CUSTFIELDID"), String)
            ' Empty or whitespace-only input clears the editor value instead of adding a row.
            If e.DisplayValue = String.Empty Then
                le.EditValue = Nothing
                e.Handled = True
                Exit Sub
            End If
            If e.DisplayValue.ToString.Trim = String.Empty Then
                le.EditValue = Nothing
                e.Handled = True
                Exit Sub
            End If
            ' Input over 255 characters is cut to 254. For example, 300 characters become 254.
            If e.DisplayValue.ToString.Length > 255 Then
                e.DisplayValue = e.DisplayValue.ToString.Substring(0, 254)
            End If
            Dim dt As DataTable = CType(le.Properties.DataSource, System.Data.DataTable)


            Dim strnewLid As String
            If dt.Rows.Count = 0 Then
                strnewLid = 1
            Else
                strnewLid = 11111

                ' Text already present in P1 is not added again. Marking it handled lets the
                ' editor use the existing row.
                Dim result = From dt1 In dt Where (dt1("P1") = Replace(CStr(e.DisplayValue), "'", "''")) Select dt1

                If result.Count > 0 Then
                    e.Handled = True
                    Exit Sub
                End If
            End If

            Dim drow As DataRow = dt.NewRow()
            ' Columns 1 and 2 are P2 and P1, so the new text becomes both the value and the
            ' display text.
            drow(1) = e.DisplayValue
            drow(2) = e.DisplayValue
            drow("CFID") = strnewLid
            dt.Rows.Add(drow)
            dt.AcceptChanges()
            ' Setting Handled tells the lookup that the new value now exists in its data source
            ' and can be accepted.
            e.Handled = True
        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' This handler and the two below only forward grid events to the host, passing this control or
    ''' the original sender.
    ''' </summary>
    Private Sub gvCustomFields_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvCustomFields.GotFocus
        Try
            RaiseEvent gotfocus_customfield(Me)
        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub gvCustomFields_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gvCustomFields.MouseUp
        Try
            RaiseEvent gridcustomfield_mouseup(sender, e)
        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub gvCustomFields_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gvCustomFields.KeyUp
        Try
            RaiseEvent gridcustomfield_KeyUp(sender, e)
        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Tab on the last row, or Shift+Tab on the first, closes any open editor and sends Ctrl+Tab so
    ''' focus leaves the grid. Other Tab presses keep the grid's own cell navigation.
    ''' </summary>
    Private Sub gdCustomFields_ProcessGridKey(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gdCustomFields.ProcessGridKey
        Try

            If e.KeyCode = Keys.Tab Then
                Dim grid As GridControl = CType(sender, GridControl)
                Dim view As GridView = CType(grid.FocusedView, GridView)

                Dim isFirstRow As Integer, isLastRow As Integer
                If e.Modifiers = Keys.None AndAlso view.IsLastRow Then
                    isLastRow = 1
                End If
                If e.Modifiers = Keys.Shift AndAlso view.IsFirstRow Then
                    isFirstRow = 1
                End If
                If (isFirstRow Or isLastRow) <> 0 Then
                    If view.IsEditing Then view.CloseEditor()
                    SendKeys.Send("^{TAB}")

                    e.Handled = True
                End If
            End If
        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Unbinds the grid and reloads with an empty id. This leaves strFlFldrId empty, so
    ''' Save_customfield does nothing until another record is loaded.
    ''' </summary>
    Public Sub clear_CFGrid()
        Try

            Me.gdCustomFields.DataSource = Nothing
            GetLookupData("")

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub


#Region "Connection Object"
    ''' <summary>
    ''' Must run before any load or save. ObjDB is created only on the first call with a non-empty
    ''' connection string, and later calls update ConString but keep the first ObjDB.
    ''' </summary>
    Public Sub CF_Connection(ByVal strUserId As String, ByVal constr As String)
        Try
            Me.strUserID = strUserId
            ConString = constr

            Try
                If ConString <> "" Then
                    If ObjDB Is Nothing Then
                        ObjDB = New clsSQLDBOperation(ConString)
                    End If
                End If
            Catch ex As Exception
                WriteLog(ex.ToString)
                If show_error Then
                    ' The rethrow is caught by the outer handler, which logs it again and shows
                    ' it.
                    Throw ex
                End If
            End Try

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub
#End Region

End Class
