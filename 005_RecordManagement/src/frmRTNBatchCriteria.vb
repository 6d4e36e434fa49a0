' Collects the criteria for picking retention records into a batch (record series, a disposition
' date range, a record type and a grid of custom-field conditions) and turns them into SQL text
' that the caller reads from public properties once the dialog closes with OK. The grid rows live
' in dtSearchCF, and the grid's editor events swap lookup sources and criteria lists to match each
' row's hidden data type, while validate_CFval resets a criterion that does not fit that type.
' Pressing Search runs Checkrequired and then CreateQueryFromCriteria. That method reads
' dtCollSeries (filled by the series picker), both date editors, the grid and cmbsearchfor, then
' sets getUqerString, getUqerStringTemp, getRecordSeries and getCriteria. The date and batch-type
' properties are instead updated as their controls change.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.Utils
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Imports System.ComponentModel
Imports System.Globalization
Imports DevExpress.Office
Imports DVCommon
Public Class frmRTNBatchCriteria
    ''' <summary>
    ''' Backs the custom-field grid. Its columns are created in New before the grid is bound in
    ''' Load. CreateQueryFromCriteria reads its cells by position (0, 2 and 3), so the column order
    ''' set in New matters.
    ''' </summary>
    Public dtSearchCF As New DataTable

    ''' <summary>
    ''' WHERE-clause text built by CreateQueryFromCriteria. It is cleared at the start of each
    ''' build.
    ''' </summary>
    Private strSearchFileText As String = ""
    ''' <summary>
    ''' Set True once any counted custom-field row contributes a condition. It decides whether the
    ''' query carries the RTNRECORDCFVALUES joins.
    ''' </summary>
    Private blnCustomFileds As Boolean = False
    ''' <summary>
    ''' Set True when a numeric or date custom-field condition is processed.
    ''' </summary>
    Private blnLinqCF As Boolean = False
    Private blnCF As Boolean = False
    ''' <summary>
    ''' Full SELECT built by CreateQueryFromCriteria. It is set to an empty string when no WHERE
    ''' text was produced.
    ''' </summary>
    Private strsqlFilequery As String
    ''' <summary>
    ''' Series chosen in frmRTNRecordSeriesSelect, read through its RECID and RECNAME columns. It
    ''' stays Nothing until that dialog returns OK.
    ''' </summary>
    Private dtCollSeries As DataTable
    ''' <summary>
    ''' Custom field ID taken from the field lookup row that was last picked.
    ''' </summary>
    Private strCFID As String
    ''' <summary>
    ''' Data type of the focused grid row, with "STATIC" normalised to "Text".
    ''' </summary>
    Private strDataType As String
    ''' <summary>
    ''' Set when building the query throws, so that cmdSearch_Click does not close the dialog with
    ''' OK.
    ''' </summary>
    Private blnQueryFailed As Boolean = False
    ''' <summary>
    ''' Mirrors the disposition start date and is updated on every change of dtDispoDateFrom.
    ''' </summary>
    Public Property getStartDate As DateTime
    ''' <summary>
    ''' Mirrors the disposition end date and is updated on every change of dtDispoDatethrough.
    ''' </summary>
    Public Property getEndDate As DateTime
    ''' <summary>
    ''' Full record query with display columns, for the caller.
    ''' </summary>
    Public Property getUqerString As String
    ''' <summary>
    ''' Query with the same filter that returns only R.FILEID.
    ''' </summary>
    Public Property getUqerStringTemp As String

    ''' <summary>
    ''' Selected index of cmbsearchfor. CreateQueryFromCriteria maps index 0 to DOCUMENTTYPE 1 and
    ''' index 1 to DOCUMENTTYPE 2.
    ''' </summary>
    Public Property getBatchType As Integer
    ''' <summary>
    ''' Comma-separated names of the chosen series, or the Search_Any text when none were chosen.
    ''' </summary>
    Public Property getRecordSeries As String
    ''' <summary>
    ''' Custom-field rows flattened into one string, with fields separated by the ♠ character.
    ''' </summary>
    Public Property getCriteria As String

#Region "Control Call"
    ''' <summary>
    ''' The table's schema must exist before SetTableSearchCustomFileds binds it, because that
    ''' method looks up grid columns by these names.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        dtSearchCF.Columns.Add("CONDITION", Type.GetType("System.String"))
        dtSearchCF.Columns.Add("CFNAME", Type.GetType("System.String"))
        dtSearchCF.Columns.Add("CRITERIA", Type.GetType("System.String"))
        dtSearchCF.Columns.Add("CUSTFIELDVALUE", Type.GetType("System.String"))
        dtSearchCF.Columns.Add("CFDATATYPE", Type.GetType("System.String"))
        ' REMOVE holds the cross image shown by the reppicremove picture editor, so it is typed
        ' Object rather than String.
        dtSearchCF.Columns.Add("REMOVE", Type.GetType("System.Object"))
    End Sub
    ''' <summary>
    ''' The repository items must be registered with the grid before SetTableSearchCustomFileds
    ''' assigns them as column editors. FillCustomFieldsLukups is also called from inside
    ''' SetTableSearchCustomFileds.
    ''' </summary>
    Private Sub frmRTNBatchCriteria_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Icon = My.Resources.Retention_AppIcon
            gdCustomFieldsSearch.RepositoryItems.AddRange(New RepositoryItem() {repCondition, repCriteria, replkupCF, replkupCFVal})
            SetTableSearchCustomFileds()
            FillCustomFieldsLukups()

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Validation runs first and the query is built only if it passes. The dialog result is set to
    ''' OK only when the build did not flag a failure. If validation fails, the form stays open with
    ''' the offending control focused.
    ''' </summary>
    Private Sub cmdSearch_Click(sender As System.Object, e As System.EventArgs) Handles cmdSearch.Click
        Try
            If Checkrequired() = True Then
                WaitCursor()
                CreateQueryFromCriteria()
                objDB.MemoryRefresh()
                DefaultCursorSB()
                If Not blnQueryFailed Then DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Checks the two date editors and then the record-type combo, in that order. The first failure
    ''' shows its message, focuses that control and returns False. The series and custom-field grid
    ''' are not checked, so either may be empty.
    ''' </summary>
    Private Function Checkrequired() As Boolean

        Try

            ' IsDate rejects an empty editor as well as a value that is not a date.
            If IsDate(dtDispoDateFrom.EditValue) = False Then
                XtraMessageBox.Show(Me, Message("RT22"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                dtDispoDateFrom.Focus()
                Checkrequired = False
                Return Checkrequired

            ElseIf IsDate(dtDispoDatethrough.EditValue) = False Then
                XtraMessageBox.Show(Me, Message("RT23"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                dtDispoDatethrough.Focus()
                Checkrequired = False
                Return Checkrequired


            ElseIf cmbsearchfor.SelectedIndex = -1 Then
                XtraMessageBox.Show(Me, Message("RT24"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                cmbsearchfor.Focus()
                Checkrequired = False
                Return Checkrequired
            Else
                Checkrequired = True
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Function

#End Region
#Region "Methods"


#Region "Level 1"

    ''' <summary>
    ''' Builds the WHERE text in this order: the series OR-group, AND the disposition range, AND the
    ''' custom-field group, then prefixes the record-type test. It then wraps that text in two
    ''' SELECTs. Each counted custom-field row gets its own alias of RTNRECORDCFVALUES, so different
    ''' rows can match different value rows of the same record. On success it publishes the results
    ''' through the public properties.
    ''' </summary>
    Public Sub CreateQueryFromCriteria()
        Dim strSeries As String
        Dim strAndOrCondition As String
        Dim strCFName As String
        Dim strCFCriteria As String
        Dim strCFValText As String
        Dim strDtTypeCriteria As String
        ' 65 is the code of "A". Each counted custom-field row uses Chr(asciVal) as its alias and
        ' then advances it, giving A, B, C and so on. intTotalCriteria ends one above the number
        ' of aliases used.
        Dim asciVal As Integer = 65
        Dim intTotalCriteria As Integer = 1
        Dim strCriteriaText As String = ""
        Dim strCF As String
        Dim strTempQuery As String
        Dim blnGroupOpen As Boolean = False
        Dim blnRowParen As Boolean
        Try
            ' Both are reset on every call so that the result of an earlier build cannot leak into
            ' this one.
            blnQueryFailed = False
            strSearchFileText = ""
            'Record Series
            If dtCollSeries IsNot Nothing Then
                If dtCollSeries.Rows.Count > 0 Then
                    ' The text was just cleared, so the first series row always opens the group
                    ' here.
                    If strSearchFileText = "" Then
                        strSearchFileText = " ((R.SERIESID='" & dtCollSeries.Rows(0)("RECID").ToString.Replace("'", "''") & "')"
                        ' strSeries starts as Nothing, so the names collect as ",HR,Tax". The
                        ' Substring(1) after the loop drops the leading comma, leaving "HR,Tax".
                        strSeries = strSeries & "," & dtCollSeries.Rows(0)("RECNAME")
                    End If
                    For m As Integer = 1 To dtCollSeries.Rows.Count - 1
                        strSearchFileText = strSearchFileText & " OR (R.SERIESID='" & dtCollSeries.Rows(m)("RECID").ToString.Replace("'", "''") & "')"
                        strSeries = strSeries & "," & dtCollSeries.Rows(m)("RECNAME")
                    Next
                    strSeries = strSeries.Substring(1)
                End If
                ' Closes the outer parenthesis opened for the first series.
                strSearchFileText = strSearchFileText & ")"
            Else
                ' With no series chosen, no series condition is added and the reported series name
                ' is the Search_Any text.
                strSeries = My.Resources.Search_Any
            End If
            'Disposition 
            If dtDispoDateFrom.EditValue IsNot Nothing AndAlso dtDispoDatethrough.EditValue IsNot Nothing Then
                ' The dates are written as month-day-year without zero padding, and CONVERT style
                ' 101 reads them back as month-first on both sides. Both ends of the range are
                ' inclusive because of the >= and <= tests.
                Dim startdate As String = CDate(dtDispoDateFrom.EditValue).Month & "-" & CDate(dtDispoDateFrom.EditValue).Day & "-" & CDate(dtDispoDateFrom.EditValue).Year
                Dim enddate As String = CDate(dtDispoDatethrough.EditValue).Month & "-" & CDate(dtDispoDatethrough.EditValue).Day & "-" & CDate(dtDispoDatethrough.EditValue).Year
                If strSearchFileText = "" Then
                    strSearchFileText = "(CONVERT(DATE,R.DISPOSITIONDATE,101)>= CONVERT(DATE,'" & startdate & "',101) AND CONVERT(DATE,R.DISPOSITIONDATE,101) <=CONVERT(DATE,'" & enddate & "',101))"
                Else
                    strSearchFileText = strSearchFileText & " AND (CONVERT(DATE,R.DISPOSITIONDATE,101)>= CONVERT(DATE,'" & startdate & "',101) AND CONVERT(DATE,R.DISPOSITIONDATE,101) <=CONVERT(DATE,'" & enddate & "',101))"
                End If

            End If
            ' Custom Fields
            strDtTypeCriteria = "" : asciVal = 65 : intTotalCriteria = 1
            If gvCustomFieldsSearch.RowCount <> 0 Then
                For ln As Integer = 0 To gvCustomFieldsSearch.RowCount - 1
                    ' A row still at its defaults (the "-00" field and the Search_Any value) is
                    ' skipped completely. It gets no alias, adds no join and opens no parenthesis.
                    If Not (gvCustomFieldsSearch.GetRowCellValue(ln, "CFNAME").ToString = "-00" And gvCustomFieldsSearch.GetRowCellValue(ln, "CUSTFIELDVALUE").ToString = My.Resources.Search_Any) Then
                        ' The opening parenthesis for the whole custom field group is written when
                        ' the first counted row is processed. It is closed after the loop.
                        If Not blnGroupOpen Then
                            blnGroupOpen = True
                            If strSearchFileText <> "" Then
                                strSearchFileText = strSearchFileText & " AND ("
                            Else
                                strSearchFileText = "("
                            End If
                            strCriteriaText = ""
                        End If
                        'In CustomField Search loop
                        strAndOrCondition = gvCustomFieldsSearch.GetRowCellValue(ln, "CONDITION").ToString
                        ' The CFNAME cell holds the custom field ID, because replkupCF stores
                        ' CUSTFIELDID as its value member. That is why it is compared with
                        ' CUSTFIELDID in the SQL.
                        strCFName = gvCustomFieldsSearch.GetRowCellValue(ln, "CFNAME").ToString.Replace("'", "''")
                        strCFCriteria = gvCustomFieldsSearch.GetRowCellValue(ln, "CRITERIA").ToString
                        ' The display text is used. For date rows this is the M/d/yyyy text
                        ' produced by gvCustomFieldsSearch_CustomColumnDisplayText, which CONVERT
                        ' style 101 then parses.
                        strCFValText = gvCustomFieldsSearch.GetRowCellDisplayText(ln, "CUSTFIELDVALUE").ToString


                        'For the Single Quotes Char in query 
                        If strCFValText <> "" Then
                            strCFValText = strCFValText.Replace("'", "''")
                        End If
                        ' After the first row that adds text, the row's CONDITION (AND/OR) joins it to the
                        ' earlier text and opens a parenthesis that is closed after the row. The
                        ' first counted row's CONDITION is never used.
                        blnRowParen = False
                        If ln <> 0 Then
                            If strCriteriaText <> "" Then
                                ' Example: row 0 has field F1 with value Any, and row 1 has OR
                                ' with field F2 containing "x". The group text becomes "
                                ' (A.CUSTFIELDID='F1') OR ( (B.CUSTFIELDID='F2' AND
                                ' B.CUSTFIELDVALUE LIKE '%x%'))". The inner parenthesis closes
                                ' after the row and the outer one closes after the loop.
                                strCriteriaText = strCriteriaText + " " + strAndOrCondition + " ("
                                blnRowParen = True
                            End If
                        End If

                        ' A named field with the value Any only requires that the record has a
                        ' value row for that field under this row's alias.
                        If strCFName <> "-00" And strCFValText = My.Resources.Search_Any Then
                            blnCustomFileds = True
                            If strCriteriaText = "" Then
                                strCriteriaText = " (" + Chr(asciVal) + ".CUSTFIELDID='" + strCFName + "')"
                            Else
                                strCriteriaText = strCriteriaText + " (" + Chr(asciVal) + ".CUSTFIELDID='" + strCFName + "')"

                            End If

                            asciVal = asciVal + 1
                            intTotalCriteria = intTotalCriteria + 1
                        ElseIf strCFName <> "-00" And (strCFValText <> My.Resources.Search_Any) Then

                            ' CFDATATYPE was written by the grid editor events, with "STATIC"
                            ' already mapped to "Text". A type other than TEXT, NUMERIC or DATE
                            ' adds no text but still consumes an alias, so the join count stays
                            ' matched to the aliases.
                            strDtTypeCriteria = CType(gvCustomFieldsSearch.GetRowCellValue(ln, "CFDATATYPE"), String)
                            blnCustomFileds = True
                            ' For text, CONTAINS wraps the value in % wildcards and IS uses LIKE
                            ' with no wildcards added. Any % or _ inside the value still acts as a
                            ' LIKE wildcard.
                            If strDtTypeCriteria.ToUpper(Cl_En) = "TEXT" Then
                                If strCFCriteria.ToUpper(Cl_En) = "CONTAINS" Then
                                    If strCriteriaText = "" Then
                                        strCriteriaText = " (" + Chr(asciVal) + ".CUSTFIELDID='" + strCFName + "' AND " + Chr(asciVal) + ".CUSTFIELDVALUE LIKE '%" + strCFValText + "%')"
                                    Else
                                        strCriteriaText = strCriteriaText + " (" + Chr(asciVal) + ".CUSTFIELDID='" + strCFName + "' AND " + Chr(asciVal) + ".CUSTFIELDVALUE LIKE '%" + strCFValText + "%')"
                                    End If
                                ElseIf strCFCriteria.ToUpper(Cl_En) = "IS" Then
                                    If strCriteriaText = "" Then
                                        strCriteriaText = " (" + Chr(asciVal) + ".CUSTFIELDID='" + strCFName + "' AND " + Chr(asciVal) + ".CUSTFIELDVALUE LIKE '" + strCFValText + "')"
                                    Else
                                        strCriteriaText = strCriteriaText + " (" + Chr(asciVal) + ".CUSTFIELDID='" + strCFName + "' AND " + Chr(asciVal) + ".CUSTFIELDVALUE LIKE '" + strCFValText + "')"
                                    End If
                                End If
                            ElseIf strDtTypeCriteria.ToUpper(Cl_En) = "NUMERIC" Then
                                blnLinqCF = True
                                ' IS is turned into "=". The other criteria (=, > and <) are
                                ' pasted into the SQL as the comparison operator.
                                If strCFCriteria.ToUpper(Cl_En) = "IS" Then strCFCriteria = "="
                                If strCriteriaText = "" Then
                                    ' Appending 'E0' makes ISNUMERIC reject text such as currency
                                    ' signs or thousands separators that CONVERT(FLOAT) cannot
                                    ' read. The CASE keeps CONVERT from running on non-numeric
                                    ' rows, because SQL Server does not promise the order in which
                                    ' AND terms are evaluated.
                                    strCriteriaText = " (" + Chr(asciVal) + ".CUSTFIELDID='" + strCFName + "' AND ISNUMERIC(" + Chr(asciVal) + ".CUSTFIELDVALUE+'E0')=1 AND 1=CASE WHEN ISNUMERIC(" + Chr(asciVal) + ".CUSTFIELDVALUE+'E0')=1 THEN CASE WHEN CONVERT(FLOAT," + Chr(asciVal) + ".CUSTFIELDVALUE)" + strCFCriteria + "CONVERT(FLOAT,'" + strCFValText + "') THEN 1 ELSE 0 END ELSE 0 END)"
                                Else
                                    strCriteriaText = strCriteriaText + " (" + Chr(asciVal) + ".CUSTFIELDID='" + strCFName + "' AND ISNUMERIC(" + Chr(asciVal) + ".CUSTFIELDVALUE+'E0')=1 AND 1=CASE WHEN ISNUMERIC(" + Chr(asciVal) + ".CUSTFIELDVALUE+'E0')=1 THEN CASE WHEN CONVERT(FLOAT," + Chr(asciVal) + ".CUSTFIELDVALUE)" + strCFCriteria + "CONVERT(FLOAT,'" + strCFValText + "') THEN 1 ELSE 0 END ELSE 0 END)"
                                End If
                            ElseIf strDtTypeCriteria.ToUpper(Cl_En) = "DATE" Then
                                blnLinqCF = True
                                If strCFCriteria.ToUpper(Cl_En) = "IS" Then strCFCriteria = "="
                                If strCriteriaText = "" Then
                                    ' Dates compare as DATE values parsed with style 101 on both
                                    ' sides. The ISDATE test sits both outside and inside the CASE
                                    ' for the same evaluation-order reason given for the numeric
                                    ' case.
                                    strCriteriaText = " (" + Chr(asciVal) + ".CUSTFIELDID='" + strCFName + "' AND ISDATE(" + Chr(asciVal) + ".CUSTFIELDVALUE)=1 AND 1=CASE WHEN ISDATE(" + Chr(asciVal) + ".CUSTFIELDVALUE)=1 THEN CASE WHEN CONVERT(DATE," + Chr(asciVal) + ".CUSTFIELDVALUE,101)" + strCFCriteria + " CONVERT(DATE,'" + strCFValText + "',101) THEN 1 ELSE 0 END ELSE 0 END)"
                                Else
                                    strCriteriaText = strCriteriaText + " (" + Chr(asciVal) + ".CUSTFIELDID='" + strCFName + "' AND ISDATE(" + Chr(asciVal) + ".CUSTFIELDVALUE)=1 AND 1=CASE WHEN ISDATE(" + Chr(asciVal) + ".CUSTFIELDVALUE)=1 THEN CASE WHEN CONVERT(DATE," + Chr(asciVal) + ".CUSTFIELDVALUE,101)" + strCFCriteria + " CONVERT(DATE,'" + strCFValText + "',101) THEN 1 ELSE 0 END ELSE 0 END)"
                                End If
                            End If
                            asciVal = asciVal + 1
                            intTotalCriteria = intTotalCriteria + 1
                        ElseIf strCFName = "-00" And strCFValText <> My.Resources.Search_Any Then
                            ' The field is Any, so there is no stored type and the type is
                            ' inferred from the typed value. The condition then tests the value
                            ' under this alias for whichever field holds it. The numeric and date
                            ' forms on this path are not wrapped in their own parentheses.
                            strDtTypeCriteria = FindDataType(strCFValText)
                            blnCustomFileds = True
                            If strDtTypeCriteria.ToUpper(Cl_En) = "TEXT" Then
                                If strCFCriteria.ToUpper(Cl_En) = "CONTAINS" Then
                                    If strCriteriaText = "" Then
                                        strCriteriaText = " (" + Chr(asciVal) + ".CUSTFIELDVALUE LIKE '%" + strCFValText + "%')"
                                    Else
                                        strCriteriaText = strCriteriaText + " (" + Chr(asciVal) + ".CUSTFIELDVALUE LIKE '%" + strCFValText + "%')"
                                    End If
                                ElseIf strCFCriteria.ToUpper(Cl_En) = "IS" Then
                                    If strCriteriaText = "" Then
                                        strCriteriaText = " (" + Chr(asciVal) + ".CUSTFIELDVALUE LIKE '" + strCFValText + "')"
                                    Else
                                        strCriteriaText = strCriteriaText + " (" + Chr(asciVal) + ".CUSTFIELDVALUE LIKE '" + strCFValText + "')"
                                    End If
                                End If
                            ElseIf strDtTypeCriteria.ToUpper(Cl_En) = "NUMERIC" Then
                                blnLinqCF = True
                                blnCustomFileds = True
                                If strCFCriteria.ToUpper(Cl_En) = "IS" Then strCFCriteria = "="
                                If strCriteriaText = "" Then
                                    strCriteriaText = "ISNUMERIC(" + Chr(asciVal) + ".CUSTFIELDVALUE+'E0')=1 AND 1=CASE WHEN ISNUMERIC(" + Chr(asciVal) + ".CUSTFIELDVALUE+'E0')=1 THEN CASE WHEN CONVERT(FLOAT," + Chr(asciVal) + ".CUSTFIELDVALUE)" + strCFCriteria + "CONVERT(FLOAT,'" + strCFValText + "') THEN 1 ELSE 0 END ELSE 0 END"
                                Else
                                    strCriteriaText = strCriteriaText + " ISNUMERIC(" + Chr(asciVal) + ".CUSTFIELDVALUE+'E0')=1 AND 1=CASE WHEN ISNUMERIC(" + Chr(asciVal) + ".CUSTFIELDVALUE+'E0')=1 THEN CASE WHEN CONVERT(FLOAT," + Chr(asciVal) + ".CUSTFIELDVALUE)" + strCFCriteria + "CONVERT(FLOAT,'" + strCFValText + "') THEN 1 ELSE 0 END ELSE 0 END"
                                End If
                            ElseIf strDtTypeCriteria.ToUpper(Cl_En) = "DATE" Then
                                blnCustomFileds = True
                                blnLinqCF = True
                                If strCFCriteria.ToUpper(Cl_En) = "IS" Then strCFCriteria = "="
                                If strCriteriaText = "" Then
                                    strCriteriaText = "ISDATE(" + Chr(asciVal) + ".CUSTFIELDVALUE)=1 AND 1=CASE WHEN ISDATE(" + Chr(asciVal) + ".CUSTFIELDVALUE)=1 THEN CASE WHEN CONVERT(DATE," + Chr(asciVal) + ".CUSTFIELDVALUE,101)" + strCFCriteria + " CONVERT(DATE,'" + strCFValText + "',101) THEN 1 ELSE 0 END ELSE 0 END"
                                Else
                                    strCriteriaText = strCriteriaText + " ISDATE(" + Chr(asciVal) + ".CUSTFIELDVALUE)=1 AND 1=CASE WHEN ISDATE(" + Chr(asciVal) + ".CUSTFIELDVALUE)=1 THEN CASE WHEN CONVERT(DATE," + Chr(asciVal) + ".CUSTFIELDVALUE,101)" + strCFCriteria + " CONVERT(DATE,'" + strCFValText + "',101) THEN 1 ELSE 0 END ELSE 0 END"
                                End If
                            End If
                            asciVal = asciVal + 1
                            intTotalCriteria = intTotalCriteria + 1
                        End If
                        ' Closes the per-row parenthesis opened before the row's condition.
                        If blnRowParen Then
                            strCriteriaText = strCriteriaText + ")"
                        End If
                    End If
                Next
                ' Closes the group parenthesis opened on the first counted row.
                If strCriteriaText <> "" Then
                    strCriteriaText = strCriteriaText + ")"
                End If
            End If
            ' Adds one LEFT OUTER JOIN per alias, lettered from A in the same order as the WHERE
            ' text. For example, two counted rows leave intTotalCriteria at 3, so j runs from 1 to
            ' 2 and joins A and B are added.
            asciVal = 65 : strCF = ""
            If blnCustomFileds = True And intTotalCriteria >= 1 Then
                For j As Short = 1 To intTotalCriteria - 1
                    If strCF = "" Then
                        ' On the first pass strCF is empty and j is 1, so the first join is always
                        ' written here.
                        If j = 1 Then
                            strCF = " LEFT OUTER JOIN RTNRECORDCFVALUES " + Chr(asciVal) + " ON FF.FILEID=" + Chr(asciVal) + ".FILEID"
                        End If
                    Else
                        strCF = strCF & " LEFT OUTER JOIN RTNRECORDCFVALUES " + Chr(asciVal) + " ON  FF.FILEID = " + Chr(asciVal) + ".FILEID"
                    End If
                    asciVal = asciVal + 1
                Next
            End If

            ' When any counted row opened the group, the " AND (" or "(" prefix was already
            ' written into strSearchFileText, so the group text is appended directly.
            strSearchFileText = strSearchFileText & strCriteriaText
            ' Record Type 
            If cmbsearchfor.SelectedIndex = 0 Then
                If strSearchFileText = "" Then
                    strSearchFileText = " (FF.DOCUMENTTYPE=1) " & strSearchFileText
                Else
                    strSearchFileText = " (FF.DOCUMENTTYPE=1) AND " & strSearchFileText
                End If
            ElseIf cmbsearchfor.SelectedIndex = 1 Then
                If strSearchFileText = "" Then
                    strSearchFileText = " (FF.DOCUMENTTYPE=2) " & strSearchFileText
                Else
                    strSearchFileText = " (FF.DOCUMENTTYPE=2) AND " & strSearchFileText
                End If
            End If

            ' This branch is reached only when no series, date, custom-field or type condition was
            ' produced. The public query properties are then left with whatever they held before.
            If strSearchFileText = "" Then
                strsqlFilequery = ""
                Exit Sub
            End If

            ' Both forms share the same filters: not deleted, no hold, not already in a batch.
            ' GROUP BY on every selected column collapses the duplicate rows that the value joins
            ' produce when a record has several matching value rows. The two forms differ only by
            ' the joins in strCF.
            If blnCustomFileds = True Then
                strsqlFilequery = "SELECT CASE WHEN (FF.CHECKOUTBY IS NULL OR FF.CHECKOUTBY='') THEN CAST(FF.DOCUMENTTYPE AS INT) ELSE 0 END ICON,R.FILEID,FF.FOLDERID,FF.FILENAME,FF.DOCUMENTTYPE,FF.FILEDESC,RS.SERIESTITLE,DBO.RTNGETPATHRECSERIES (R.SERIESID,1) SERIESPATH,CASE WHEN (FF.CHECKOUTBY IS NULL OR FF.CHECKOUTBY='') THEN 2 ELSE 1 END CHECKOUTUSER,FF.CHECKOUTBY,R.BASEDATE,R.DISPOSITIONDATE,R.SERIESID,RS.SERIESDESC,RS.BASEDATELABEL,R.HOLDID,R.HOLDREASON,(CONVERT(VARCHAR(4),RS.DURATION) + '  ' +YT.YEARLABEL) YEARLABEL,R.VOLUME,DBO.RTNABSOLUTENAMEPATH(FF.FILEID,'N') NAMEPATH FROM RTNRECORDS R LEFT OUTER JOIN CONTAINER FF ON R.FILEID=FF.FILEID LEFT OUTER JOIN RTNRECORDSERIES RS ON R.SERIESID=RS.SERIESID INNER JOIN RTNYEARTYPE YT ON YT.YEARTYPEID=RS.DURATIONTYPE " & strCF & " WHERE FF.FILEDELETEFLAG <>'Y' AND  (R.HOLDID  IS NULL OR R.HOLDID ='') AND (R.BATCHID IS NULL OR R.BATCHID='') AND " & strSearchFileText & " GROUP BY R.FILEID,FF.FILENAME,FF.DOCUMENTTYPE,FF.FILEDESC,R.DISPOSITIONDATE,RS.SERIESTITLE,RS.SERIESDESC,RS.BASEDATELABEL,RS.DURATION,YT.YEARLABEL,FF.CHECKOUTBY,R.SERIESID,R.BASEDATE,R.VOLUME,DBO.RTNABSOLUTENAMEPATH(FF.FILEID,'N'),R.HOLDID,R.HOLDREASON,FF.FOLDERID ORDER BY UPPER(FF.FILENAME)"

                ' Uses the same joins and WHERE text but returns only file IDs.
                strTempQuery = "SELECT R.FILEID FROM RTNRECORDS R LEFT OUTER JOIN CONTAINER FF ON R.FILEID=FF.FILEID LEFT OUTER JOIN RTNRECORDSERIES RS ON R.SERIESID=RS.SERIESID INNER JOIN RTNYEARTYPE YT ON YT.YEARTYPEID=RS.DURATIONTYPE " & strCF & " WHERE FF.FILEDELETEFLAG <>'Y' AND (R.HOLDID  IS NULL OR R.HOLDID ='')  AND (R.BATCHID IS NULL OR R.BATCHID='') AND " & strSearchFileText & "  GROUP BY R.FILEID ORDER BY UPPER(R.FILEID)"

            ElseIf blnCustomFileds = False Then
                strsqlFilequery = "SELECT CASE WHEN (FF.CHECKOUTBY IS NULL OR FF.CHECKOUTBY='') THEN CAST(FF.DOCUMENTTYPE AS INT) ELSE 0 END ICON,R.FILEID,FF.FOLDERID,FF.DOCUMENTTYPE,FF.FILENAME,FF.FILEDESC,RS.SERIESTITLE,DBO.RTNGETPATHRECSERIES (R.SERIESID,1) SERIESPATH,CASE WHEN (FF.CHECKOUTBY IS NULL OR FF.CHECKOUTBY='') THEN 2 ELSE 1 END CHECKOUTUSER,FF.CHECKOUTBY,R.BASEDATE,R.DISPOSITIONDATE,R.SERIESID,RS.SERIESDESC,RS.BASEDATELABEL,R.HOLDID,R.HOLDREASON,(CONVERT(VARCHAR(4),RS.DURATION) + '  ' +YT.YEARLABEL) YEARLABEL,R.VOLUME,DBO.RTNABSOLUTENAMEPATH(FF.FILEID,'N') NAMEPATH FROM RTNRECORDS R LEFT OUTER JOIN CONTAINER FF ON R.FILEID=FF.FILEID LEFT OUTER JOIN RTNRECORDSERIES RS ON R.SERIESID=RS.SERIESID INNER JOIN RTNYEARTYPE YT ON YT.YEARTYPEID=RS.DURATIONTYPE WHERE FF.FILEDELETEFLAG <>'Y' AND (R.HOLDID  IS NULL OR R.HOLDID ='')  AND (R.BATCHID IS NULL OR R.BATCHID='') AND " & strSearchFileText & "GROUP BY R.FILEID,FF.FILENAME,FF.DOCUMENTTYPE,FF.FILEDESC,R.DISPOSITIONDATE,RS.SERIESTITLE,RS.SERIESDESC,RS.BASEDATELABEL,RS.DURATION,YT.YEARLABEL,FF.CHECKOUTBY,R.SERIESID,R.BASEDATE,R.VOLUME,DBO.RTNABSOLUTENAMEPATH(FF.FILEID,'N'),R.HOLDID,R.HOLDREASON,FF.FOLDERID ORDER BY UPPER(FF.FILENAME)"

                strTempQuery = "SELECT R.FILEID FROM RTNRECORDS R LEFT OUTER JOIN CONTAINER FF ON R.FILEID=FF.FILEID LEFT OUTER JOIN RTNRECORDSERIES RS ON R.SERIESID=RS.SERIESID INNER JOIN RTNYEARTYPE YT ON YT.YEARTYPEID=RS.DURATIONTYPE WHERE FF.FILEDELETEFLAG <>'Y' AND (R.HOLDID  IS NULL OR R.HOLDID ='')  AND (R.BATCHID IS NULL OR R.BATCHID='') AND " & strSearchFileText & " GROUP BY R.FILEID ORDER BY UPPER(R.FILEID)"
            End If

            ' Each grid row becomes its condition value, the field's display name, the lower-cased
            ' criterion and the stored value, joined by ♠. Table rows are read by grid index,
            ' which lines up because sorting, filtering and grouping are turned off in
            ' SetTableSearchCustomFileds.
            Dim tempCriteria As String = ""
            For i As Integer = 0 To gvCustomFieldsSearch.RowCount - 1 Step 1
                tempCriteria = tempCriteria & dtSearchCF.Rows(i)(0) & "♠" & gvCustomFieldsSearch.GetRowCellDisplayText(i, "CFNAME") & "♠" & dtSearchCF.Rows(i)(2).ToString.ToLower & "♠" & dtSearchCF.Rows(i)(3) & "♠"
            Next

            If gvCustomFieldsSearch.RowCount > 0 Then
                ' Drops the trailing ♠. With no grid rows, getCriteria keeps its earlier value.
                getCriteria = tempCriteria.Substring(0, tempCriteria.Length - 1)
            End If

            ' These are published only when the build reached this point without an exception.
            getRecordSeries = strSeries
            getUqerString = strsqlFilequery
            getUqerStringTemp = strTempQuery
        Catch ex As Exception
            ' Flags the failure so that cmdSearch_Click does not return OK with stale queries.
            blnQueryFailed = True
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Infers a type from a typed value. Anything IsNumeric accepts is "Numeric". A value split by
    ''' "/" into exactly three parts is "Date" if those parts build a DateTime read as
    ''' month/day/year, and a month part of 13 fails that constructor and gives "Text". Everything
    ''' else is "Text". Callers upper-case the result before comparing.
    ''' </summary>
    Private Function FindDataType(ByVal strval As String) As String
        Dim chkDataType As String
        Try

            If IsNumeric(strval) Then
                chkDataType = "Numeric"
            Else
                If strval.Contains("/") And strval.Split("/"c).Count = 3 Then
                    Dim cstDateArr() As String = strval.Split("/"c)
                    Try
                        ' The DateTime constructor takes year, month and day, so the parts are
                        ' used in the order year = third, month = first, day = second. A
                        ' non-numeric part makes CInt throw, and an out-of-range part makes the
                        ' constructor throw; both lead to the inner Catch.
                        Dim valuedate As New DateTime(CInt(cstDateArr(2)), CInt(cstDateArr(0)), CInt(cstDateArr(1)))
                        chkDataType = "Date"
                    Catch ex As Exception
                        chkDataType = "Text"
                    End Try

                Else
                    chkDataType = "Text"
                End If
            End If

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
        Return chkDataType
    End Function

#End Region
#Region "Level 2"
    ''' <summary>
    ''' Closing a modal dialog without setting DialogResult returns Cancel, so the caller gets no
    ''' query.
    ''' </summary>
    Private Sub cmdClose_Click(sender As System.Object, e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Adds a default row (field "-00", criterion IS, value Any) unless the last row is still at
    ''' those defaults, so untouched rows do not pile up. The first row gets an empty condition
    ''' because the query builder never uses the first counted row's condition, and later rows start
    ''' as AND.
    ''' </summary>
    Private Sub btnAddCFCond_Click(sender As System.Object, e As System.EventArgs) Handles btnAddCFCond.Click
        Dim isAdd As Boolean = False
        Try
            If gvCustomFieldsSearch.RowCount = 0 Then
                isAdd = True
            Else
                Dim intN As Integer = gvCustomFieldsSearch.RowCount - 1
                If (gvCustomFieldsSearch.GetRowCellValue(intN, "CFNAME").ToString = "-00" And gvCustomFieldsSearch.GetRowCellValue(intN, "CUSTFIELDVALUE").ToString = My.Resources.Search_Any) Then
                    isAdd = False
                Else
                    isAdd = True
                End If
            End If

            If isAdd = True Then
                Dim dtRow As DataRow = dtSearchCF.NewRow
                If gvCustomFieldsSearch.RowCount = 0 Then
                    dtRow("CONDITION") = ""
                Else
                    dtRow("CONDITION") = "AND"
                End If
                dtRow("CFNAME") = "-00"
                dtRow("CRITERIA") = "IS"
                dtRow("CFDATATYPE") = ""
                dtRow("CUSTFIELDVALUE") = My.Resources.Search_Any
                dtRow("REMOVE") = My.Resources.icon_cross
                dtSearchCF.Rows.Add(dtRow)
                ' AcceptChanges marks the rows as unchanged so that the bound table does not carry
                ' added-row state.
                dtSearchCF.AcceptChanges()
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Enables the custom-field controls and always adds a default row with an empty condition,
    ''' whatever rows already exist.
    ''' </summary>
    Private Sub chkCFSearch_CheckedChanged(sender As System.Object, e As System.EventArgs)
        Try
            btnAddCFCond.Enabled = True
            gdCustomFieldsSearch.Enabled = True
            lblNote.Enabled = True
            Dim dtCFRow As DataRow = dtSearchCF.NewRow
            dtCFRow("CONDITION") = ""
            dtCFRow("CFNAME") = "-00"
            dtCFRow("CRITERIA") = "IS"
            dtCFRow("CFDATATYPE") = ""
            dtCFRow("CUSTFIELDVALUE") = My.Resources.Search_Any
            dtCFRow("REMOVE") = My.Resources.icon_cross
            dtSearchCF.Rows.Add(dtCFRow)
            dtSearchCF.AcceptChanges()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Removes the focused row from the bound table, which keeps grid index and table index aligned
    ''' for getCriteria. If row 0 is removed, the new first row keeps its AND/OR value, and the
    ''' builder ignores it as the first counted row.
    ''' </summary>
    Private Sub reppicremove_Click(sender As System.Object, e As System.EventArgs) Handles reppicremove.Click
        Try
            Dim drselected As DataRow = gvCustomFieldsSearch.GetFocusedDataRow
            If drselected IsNot Nothing Then
                dtSearchCF.Rows.Remove(drselected)
                dtSearchCF.AcceptChanges()
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub

#Region "Custom Fields"

    ''' <summary>
    ''' Binds dtSearchCF and locks filtering, sorting, grouping and column moves, so that grid row i
    ''' is always table row i. It then sets the column editors and captions and fills the condition
    ''' and criteria lookups. The criteria list here holds all five choices;
    ''' gvCustomFieldsSearch_ShownEditor narrows it per row type when the editor opens.
    ''' </summary>
    Private Sub SetTableSearchCustomFileds()
        Try
            gdCustomFieldsSearch.DataSource = dtSearchCF
            gvCustomFieldsSearch.OptionsCustomization.AllowFilter = False
            gvCustomFieldsSearch.OptionsCustomization.AllowSort = False
            gvCustomFieldsSearch.OptionsCustomization.AllowColumnMoving = False
            gvCustomFieldsSearch.OptionsCustomization.AllowGroup = False
            gvCustomFieldsSearch.OptionsCustomization.AllowQuickHideColumns = False
            gvCustomFieldsSearch.OptionsMenu.EnableColumnMenu = False
            gvCustomFieldsSearch.OptionsMenu.EnableGroupPanelMenu = False
            ' CFDATATYPE is hidden, but the editor events and the query builder read it.
            gvCustomFieldsSearch.Columns("CFDATATYPE").Visible = False
            repCondition.TextEditStyle = TextEditStyles.DisableTextEditor
            repCriteria.TextEditStyle = TextEditStyles.DisableTextEditor

            gvCustomFieldsSearch.Columns("CONDITION").ColumnEdit = repCondition
            gvCustomFieldsSearch.Columns("CFNAME").ColumnEdit = replkupCF
            gvCustomFieldsSearch.Columns("CRITERIA").ColumnEdit = repCriteria
            gvCustomFieldsSearch.Columns("REMOVE").ColumnEdit = reppicremove
            gvCustomFieldsSearch.Columns("REMOVE").Width = 18
            gvCustomFieldsSearch.Columns("REMOVE").Caption = ""

            gvCustomFieldsSearch.Columns("REMOVE").Fixed = FixedStyle.Right

            gvCustomFieldsSearch.Columns("REMOVE").OptionsColumn.ShowCaption = False

            gvCustomFieldsSearch.Columns("CONDITION").Caption = My.Resources.Search_GVCF_CONDITION_Cap

            gvCustomFieldsSearch.Columns("CFNAME").Caption = My.Resources.Search_GVCF_INDEXNAME_Cap
            gvCustomFieldsSearch.Columns("CRITERIA").Caption = My.Resources.Search_GVCF_CRITERIA_Cap
            gvCustomFieldsSearch.Columns("CUSTFIELDVALUE").Caption = My.Resources.Search_GVCF_INDEXVAL_Cap & "**"


            gvCustomFieldsSearch.Columns("CONDITION").Width = 20
            gvCustomFieldsSearch.Columns("CRITERIA").Width = 30

            ' Each lookup row stores the English keyword as its value and shows the localised
            ' text. So the CONDITION cell holds the raw "AND" or "OR" that is inserted into the
            ' SQL.
            Dim cndtyp As DataTable = New DataTable
            Dim cndcol1 As DataColumn = New DataColumn("English", Type.GetType("System.String"))
            Dim cndcol2 As DataColumn = New DataColumn("Reg_Lang", Type.GetType("System.String"))
            cndtyp.Columns.Add(cndcol1)
            cndtyp.Columns.Add(cndcol2)

            repCondition.TextEditStyle = TextEditStyles.DisableTextEditor
            Dim cndtyprow0 As DataRow = cndtyp.NewRow()
            cndtyprow0(0) = "AND"
            cndtyprow0(1) = My.Resources.Search_Cond_AND
            cndtyp.Rows.Add(cndtyprow0)
            Dim cndtyprow As DataRow = cndtyp.NewRow()
            cndtyprow(0) = "OR"
            cndtyprow(1) = My.Resources.Search_Cond_OR
            cndtyp.Rows.Add(cndtyprow)

            cndtyp.AcceptChanges()
            repCondition.DataSource = cndtyp
            repCondition.PopulateColumns()
            repCondition.Columns(0).Visible = False
            repCondition.DisplayMember = "Reg_Lang"
            repCondition.ValueMember = "English"
            repCondition.HotTrackItems = True
            repCondition.SearchMode = SearchMode.OnlyInPopup

            repCondition.DropDownRows = 2
            repCondition.NullText = ""
            repCondition.ReadOnly = False
            repCondition.ShowFooter = False
            repCondition.ShowHeader = False

            'Search Criteria
            Dim crtcatyp As DataTable = New DataTable
            Dim crtcacol1 As DataColumn = New DataColumn("English", Type.GetType("System.String"))
            Dim crtcacol2 As DataColumn = New DataColumn("Reg_Lang", Type.GetType("System.String"))
            crtcatyp.Columns.Add(crtcacol1)
            crtcatyp.Columns.Add(crtcacol2)

            Dim crttyprow1 As DataRow = crtcatyp.NewRow()
            crttyprow1(0) = "IS"
            crttyprow1(1) = My.Resources.Search_Crit_IS
            crtcatyp.Rows.Add(crttyprow1)
            Dim crttyprow2 As DataRow = crtcatyp.NewRow()
            crttyprow2(0) = "CONTAINS"
            crttyprow2(1) = My.Resources.Search_Crit_CONTAINS
            crtcatyp.Rows.Add(crttyprow2)
            Dim crttyprow0 As DataRow = crtcatyp.NewRow()
            crttyprow0(0) = "="
            crttyprow0(1) = My.Resources.Search_Crit_Eq
            crtcatyp.Rows.Add(crttyprow0)

            Dim crttyprow3 As DataRow = crtcatyp.NewRow()
            crttyprow3(0) = ">"
            crttyprow3(1) = My.Resources.Search_Crit_GT
            crtcatyp.Rows.Add(crttyprow3)
            Dim crttyprow4 As DataRow = crtcatyp.NewRow()
            crttyprow4(0) = "<"
            crttyprow4(1) = My.Resources.Search_Crit_LT
            crtcatyp.Rows.Add(crttyprow4)

            repCriteria.DataSource = crtcatyp
            repCriteria.PopulateColumns()
            repCriteria.Columns(0).Visible = False
            repCriteria.DisplayMember = "Reg_Lang"
            repCriteria.ValueMember = "English"
            repCriteria.HotTrackItems = True
            repCriteria.SearchMode = SearchMode.OnlyInPopup
            repCriteria.NullText = ""
            repCriteria.ReadOnly = False
            repCriteria.ShowFooter = False
            repCriteria.ShowHeader = False
            repCriteria.TextEditStyle = TextEditStyles.DisableTextEditor

            FillCustomFieldsLukups()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Loads all custom fields ordered by CFORDER and inserts a "-00" row captioned Search_Any at
    ''' the top. This lets a default row's "-00" value display as Any. The ID is the value member,
    ''' so CFNAME cells store field IDs.
    ''' </summary>
    Public Sub FillCustomFieldsLukups()
        Try
            replkupCF.Columns.Clear()
            Dim dsCF As DataSet = objDB.cmdDataset("SELECT CUSTFIELDID ,CFNAME,CFDATATYPE FROM RTNCUSTOMFIELDS ORDER BY CFORDER")
            Dim rowcf As DataRow = dsCF.Tables(0).NewRow()
            rowcf("CUSTFIELDID") = "-00"
            rowcf("CFNAME") = My.Resources.Search_Any
            rowcf("CFDATATYPE") = ""
            dsCF.Tables(0).Rows.InsertAt(rowcf, 0)
            replkupCF.DataSource = dsCF.Tables(0)
            replkupCF.PopulateColumns()
            replkupCF.Columns("CUSTFIELDID").Visible = False
            replkupCF.Columns("CFDATATYPE").Visible = False
            replkupCF.Columns("CFNAME").Caption = ""
            replkupCF.DisplayMember = dsCF.Tables(0).Columns("CFNAME").ColumnName
            replkupCF.ValueMember = dsCF.Tables(0).Columns("CUSTFIELDID").ColumnName
            replkupCF.TextEditStyle = TextEditStyles.DisableTextEditor
            replkupCF.HotTrackItems = True

            replkupCF.SearchMode = SearchMode.AutoFilter
            replkupCF.NullText = ""
            replkupCF.ReadOnly = False
            replkupCF.ShowFooter = False
            replkupCF.ShowHeader = False
            ' Index 1 is the CFNAME column, given the column order of the SELECT above.
            replkupCF.SortColumnIndex = 1

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses below attach to these shared repository
    ''' items.
    ''' </summary>
    Private WithEvents repCriteria As New RepositoryItemLookUpEdit
    Private WithEvents repCondition As New RepositoryItemLookUpEdit
    Private WithEvents replkupCF As New RepositoryItemLookUpEdit
    Private WithEvents replkupCFVal As New RepositoryItemLookUpEdit
    Private WithEvents reppicremove As New RepositoryItemPictureEdit
    ''' <summary>
    ''' Editor handed out for value cells of date-typed rows.
    ''' </summary>
    Private WithEvents repdateedit As New RepositoryItemDateEdit

    ''' <summary>
    ''' Re-checks the row when its criterion changes. The check is skipped while the value is still
    ''' Any or empty, since those add no typed comparison.
    ''' </summary>
    Private Sub repCriteria_EditValueChanged(sender As Object, e As EventArgs) Handles repCriteria.EditValueChanged
        Try
            Dim strcfval As String = gvCustomFieldsSearch.GetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CUSTFIELDVALUE")
            If strcfval <> My.Resources.Search_Any And strcfval <> "" Then
                validate_CFval(strcfval)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' When a real field is picked, copies its data type into the hidden column, with "STATIC"
    ''' treated as text. It then resets the value to Any so that a value belonging to the previous
    ''' field is not carried over. Picking Any clears the type instead.
    ''' </summary>
    Private Sub replkupCF_EditValueChanged(sender As System.Object, e As System.EventArgs) Handles replkupCF.EditValueChanged
        Try
            Dim cmbCF As DevExpress.XtraEditors.LookUpEdit = DirectCast(sender, DevExpress.XtraEditors.LookUpEdit)
            If cmbCF.EditValue <> "-00" Then
                Dim cmdTEXT As String = cmbCF.Text.ToString
                If cmdTEXT <> "-00" AndAlso Not cmdTEXT = "" Then
                    Dim drSr As System.Data.DataRowView = DirectCast(replkupCF.GetDataSourceRowByKeyValue(cmbCF.EditValue), System.Data.DataRowView)
                    strCFID = drSr("CUSTFIELDID").ToString
                    strDataType = drSr("CFDATATYPE").ToString
                    If strDataType.ToUpper(Cl_En) = "STATIC" Then strDataType = "Text"
                    gvCustomFieldsSearch.SetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CFDATATYPE", strDataType)
                    gvCustomFieldsSearch.SetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CUSTFIELDVALUE", My.Resources.Search_Any)
                End If
            Else
                gvCustomFieldsSearch.SetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CFDATATYPE", "")
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Validates a value chosen from the value lookup against the row's criterion. Any and empty
    ''' are ignored.
    ''' </summary>
    Private Sub replkupCFVal_EditValueChanged(sender As Object, e As System.EventArgs) Handles replkupCFVal.EditValueChanged
        Try
            Dim cmbCF As DevExpress.XtraEditors.LookUpEdit = DirectCast(sender, DevExpress.XtraEditors.LookUpEdit)
            If cmbCF.EditValue <> My.Resources.Search_Any And cmbCF.EditValue <> "" Then
                validate_CFval(cmbCF.EditValue)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the row's type from the hidden column for a named field, or infers it from the value
    ''' through FindDataType when the field is Any. Date or numeric with IS or CONTAINS is reset to
    ''' "=", and text with =, &gt; or &lt; is reset to "Is". The query builder upper-cases the
    ''' criterion, so "Is" is handled as IS.
    ''' </summary>
    Private Sub validate_CFval(ByVal displayvalue As String)
        Try
            Dim dtCFDataType As String
            If gvCustomFieldsSearch.GetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CFNAME").ToString.ToUpper(Cl_En) <> "-00" Then
                dtCFDataType = gvCustomFieldsSearch.GetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CFDATATYPE").ToString.ToUpper(Cl_En)
            Else
                dtCFDataType = FindDataType(displayvalue).ToUpper(Cl_En)
            End If
            Dim crtstr As String = gvCustomFieldsSearch.GetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CRITERIA").ToString.ToUpper(Cl_En)
            If (dtCFDataType = "DATE" Or dtCFDataType = "NUMERIC") And (crtstr = "IS" Or crtstr = "CONTAINS") Then
                If (dtCFDataType = "DATE") Then
                    XtraMessageBox.Show(Me, Message("RT65"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ElseIf (dtCFDataType = "NUMERIC") Then
                    XtraMessageBox.Show(Me, Message("RT66"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                gvCustomFieldsSearch.SetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CRITERIA", "=")
            ElseIf (dtCFDataType = "TEXT") And (crtstr = "=" Or crtstr = ">" Or crtstr = "<") Then
                XtraMessageBox.Show(Me, Message("RT67"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                gvCustomFieldsSearch.SetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CRITERIA", "Is")
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' After the field cell changes, sets the criterion to a default that fits the type stored by
    ''' replkupCF_EditValueChanged: "=" for date and numeric, IS otherwise.
    ''' </summary>
    Private Sub gvCustomFieldsSearch_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles gvCustomFieldsSearch.CellValueChanged
        Try
            Dim crdstrGV As GridView = DirectCast(sender, GridView)
            ' Refreshes strDataType from the focused row on every cell change, with "STATIC"
            ' mapped to text.
            strDataType = gvCustomFieldsSearch.GetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CFDATATYPE").ToString
            If strDataType.ToUpper(Cl_En) = "STATIC" Then strDataType = "Text"
            If e.Column.FieldName.ToUpper(Cl_En) = "CFNAME" Then
                Dim dtype As String = crdstrGV.GetRowCellValue(crdstrGV.FocusedRowHandle, "CFDATATYPE").ToString
                If dtype.ToUpper(Cl_En) = "DATE" Or dtype.ToUpper(Cl_En) = "NUMERIC" Then
                    gvCustomFieldsSearch.SetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CRITERIA", "=")

                Else
                    gvCustomFieldsSearch.SetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CRITERIA", "IS")
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Shows a stored date value as M/d/yyyy without zero padding. For example, month 7 and day 3
    ''' show as "7/3/" followed by the year. The query builder reads this display text, so it must
    ''' stay in a form that CONVERT style 101 accepts. DBNull, empty and Any values are left as they
    ''' are.
    ''' </summary>
    Private Sub gvCustomFieldsSearch_CustomColumnDisplayText(sender As Object, e As CustomColumnDisplayTextEventArgs) Handles gvCustomFieldsSearch.CustomColumnDisplayText
        Try
            If e.Column Is gvCustomFieldsSearch.Columns("CUSTFIELDVALUE") And e.DisplayText <> My.Resources.Search_Any Then
                Dim dtype As String = CType(gvCustomFieldsSearch.GetListSourceRowCellValue(e.ListSourceRowIndex, gvCustomFieldsSearch.Columns("CFDATATYPE")), String)
                Dim dateval As Date = New Date
                If dtype.ToUpper(Cl_En) = "DATE" Then
                    If IsDBNull(gvCustomFieldsSearch.GetListSourceRowCellValue(e.ListSourceRowIndex, e.Column)) Then
                        Return
                    ElseIf (gvCustomFieldsSearch.GetListSourceRowCellValue(e.ListSourceRowIndex, e.Column) <> "") Then
                        dateval = CType(gvCustomFieldsSearch.GetListSourceRowCellValue(e.ListSourceRowIndex, e.Column), Date)
                    Else
                        Return
                    End If
                    e.DisplayText = dateval.Month & "/" & dateval.Day & "/" & dateval.Year
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the editor as each cell starts editing. The shared repCondition is rebuilt every
    ''' time: row 0 gets a single blank choice and other rows get AND and OR. Value cells get a
    ''' masked date editor for date rows, or otherwise a lookup of that field's existing values.
    ''' </summary>
    Private Sub gvCustomFieldsSearch_CustomRowCellEditForEditing(sender As Object, e As CustomRowCellEditEventArgs) Handles gvCustomFieldsSearch.CustomRowCellEditForEditing
        Try
            Dim gridgvGV As GridView = DirectCast(sender, GridView)
            If gridgvGV.FocusedColumn.FieldName = "CONDITION" Then
                Dim cndtyp As DataTable = New DataTable
                Dim cndcol1 As DataColumn = New DataColumn("English", Type.GetType("System.String"))
                Dim cndcol2 As DataColumn = New DataColumn("Reg_Lang", Type.GetType("System.String"))
                cndtyp.Columns.Add(cndcol1)
                cndtyp.Columns.Add(cndcol2)
                If e.RowHandle <> 0 Then
                    repCondition.TextEditStyle = TextEditStyles.DisableTextEditor
                    Dim cndtyprow0 As DataRow = cndtyp.NewRow()
                    cndtyprow0(0) = "AND"
                    cndtyprow0(1) = My.Resources.Search_Cond_AND
                    cndtyp.Rows.Add(cndtyprow0)
                    Dim cndtyprow As DataRow = cndtyp.NewRow()
                    cndtyprow(0) = "OR"
                    cndtyprow(1) = My.Resources.Search_Cond_OR
                    cndtyp.Rows.Add(cndtyprow)
                    cndtyp.AcceptChanges()
                    repCondition.DataSource = cndtyp
                    repCondition.PopulateColumns()
                    repCondition.Columns(0).Visible = False
                    repCondition.DisplayMember = "Reg_Lang"
                    repCondition.ValueMember = "English"
                    repCondition.HotTrackItems = True
                    repCondition.SearchMode = SearchMode.OnlyInPopup
                    repCondition.DropDownRows = 2
                    repCondition.NullText = ""
                    repCondition.ReadOnly = False
                    repCondition.ShowFooter = False
                    repCondition.ShowHeader = False
                    e.RepositoryItem = repCondition
                Else
                    Dim cndtyprow3 As DataRow = cndtyp.NewRow()
                    cndtyprow3(0) = ""
                    cndtyprow3(1) = ""
                    cndtyp.Rows.Add(cndtyprow3)
                    cndtyp.AcceptChanges()
                    repCondition.DataSource = cndtyp
                    repCondition.PopulateColumns()
                    repCondition.Columns(0).Visible = False
                    repCondition.DisplayMember = "Reg_Lang"
                    repCondition.ValueMember = "English"
                    repCondition.HotTrackItems = True
                    repCondition.SearchMode = SearchMode.OnlyInPopup
                    repCondition.NullText = ""
                    repCondition.ReadOnly = False
                    repCondition.ShowFooter = False
                    repCondition.ShowHeader = False
                    e.RepositoryItem = repCondition
                End If
            End If
            If gridgvGV.FocusedColumn.FieldName = "CUSTFIELDVALUE" Then
                Dim strCFName As String = CType(gridgvGV.GetRowCellValue(gridgvGV.FocusedRowHandle, "CFNAME"), String)
                Dim strCFVAlueDtype As String = gridgvGV.GetRowCellValue(e.RowHandle, "CFDATATYPE").ToString
                If strCFName <> "-00" Or (strCFName <> "") Then
                    If strCFVAlueDtype.ToUpper(Cl_En) = "DATE" Then
                        ' The en-US culture and the MM/dd/yyyy mask keep typed dates month-first,
                        ' matching the style 101 parsing in the query.
                        repdateedit.Mask.Culture = New CultureInfo("en-US")
                        repdateedit.Mask.EditMask = "MM/dd/yyyy"
                        repdateedit.EditMask = "d"
                        repdateedit.Mask.UseMaskAsDisplayFormat = True
                        repdateedit.CharacterCasing = CharacterCasing.Upper
                        e.RepositoryItem = repdateedit
                    Else
                        strCFID = CType(gridgvGV.GetRowCellValue(gridgvGV.FocusedRowHandle, "CUSTFIELDID"), String)
                        Dim dsCFVal As DataSet = New DataSet
                        ' Both selected columns hold the value. CFVAL is the value member and
                        ' CUSTFIELDVALUE is the display column. The field ID used here comes from
                        ' the CFNAME cell.
                        objDB.cmdDataset("SELECT DISTINCT(CUSTFIELDVALUE),CUSTFIELDVALUE CFVAL FROM RTNRECORDCFVALUES WHERE CUSTFIELDID ='" & strCFName.Trim.Replace("'", "''") & "' UNION SELECT DISTINCT(CUSTFIELDVALUE),CUSTFIELDVALUE CFVAL FROM RTNRECORDCFVALUES WHERE CUSTFIELDID ='" & strCFName.Trim.Replace("'", "''") & "' ORDER BY CUSTFIELDVALUE", dsCFVal, "CFVAL1")

                        ' Any is inserted first so that a row can always be reset to no value
                        ' filter.
                        Dim cfvalconrow As DataRow = dsCFVal.Tables(0).NewRow()
                        cfvalconrow("CFVAL") = My.Resources.Search_Any
                        cfvalconrow("CUSTFIELDVALUE") = My.Resources.Search_Any

                        dsCFVal.Tables("CFVAL1").Rows.InsertAt(cfvalconrow, 0)
                        Dim cfvalue As String = CType(gvCustomFieldsSearch.GetRowCellValue(e.RowHandle, e.Column), String)
                        ' A value typed earlier that no record stores yet is re-inserted at
                        ' position 1, so the lookup can still display it instead of a blank.
                        If cfvalue <> My.Resources.Search_Any Then
                            Dim rowsdm = dsCFVal.Tables("CFVAL1").Select("CFVAL='" & If(cfvalue, "").Replace("'", "''") & "'")
                            If rowsdm.Count = 0 Then
                                Dim row As DataRow = dsCFVal.Tables(0).NewRow()
                                row("CFVAL") = cfvalue
                                row("CUSTFIELDVALUE") = cfvalue
                                dsCFVal.Tables("CFVAL1").Rows.InsertAt(row, 1)
                            End If
                        End If
                        dsCFVal.Tables("CFVAL1").AcceptChanges()
                        ' Clearing the data source first forces the lookup to rebind to the newly
                        ' built table.
                        replkupCFVal.DataSource = Nothing
                        replkupCFVal.DataSource = dsCFVal.Tables("CFVAL1")
                        replkupCFVal.PopulateColumns()
                        replkupCFVal.Columns("CFVAL").Visible = False
                        replkupCFVal.Columns("CUSTFIELDVALUE").Caption = My.Resources.CF_Value
                        replkupCFVal.ValueMember = dsCFVal.Tables(0).Columns("CFVAL").ColumnName
                        replkupCFVal.DisplayMember = dsCFVal.Tables(0).Columns("CUSTFIELDVALUE").ColumnName
                        ' The standard text style lets the user type values that are not in the
                        ' list. replkupCFVal_ProcessNewValue then adds them.
                        replkupCFVal.TextEditStyle = TextEditStyles.Standard
                        replkupCFVal.ImmediatePopup = False
                        replkupCFVal.AutoHeight = False
                        replkupCFVal.CaseSensitiveSearch = False
                        replkupCFVal.HotTrackItems = True
                        replkupCFVal.NullText = ""
                        replkupCFVal.SearchMode = SearchMode.AutoFilter
                        replkupCFVal.ReadOnly = False
                        replkupCFVal.ShowFooter = False
                        replkupCFVal.ShowHeader = False
                        replkupCFVal.SortColumnIndex = 1
                        e.RepositoryItem = replkupCFVal
                    End If
                Else
                    gvCustomFieldsSearch.SetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CFDATATYPE", "")
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Row 0's condition cannot be edited, because the query builder never uses the first row's
    ''' condition.
    ''' </summary>
    Private Sub gvCustomFieldsSearch_ShowingEditor(sender As System.Object, e As CancelEventArgs) Handles gvCustomFieldsSearch.ShowingEditor
        Try
            Dim gridgvGV As GridView = DirectCast(sender, GridView)
            If gridgvGV.FocusedColumn.FieldName = "CONDITION" And gridgvGV.FocusedRowHandle = 0 Then e.Cancel = True
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' When the field editor opens, reloads the field list sorted by name, with Any at the top.
    ''' When the criteria editor opens, narrows its list by the row's type: TEXT gets IS and
    ''' CONTAINS, NUMERIC and DATE get =, &gt; and &lt;, and any other type, including the empty
    ''' type of an Any row, gets all five.
    ''' </summary>
    Private Sub gvCustomFieldsSearch_ShownEditor(sender As System.Object, e As System.EventArgs) Handles gvCustomFieldsSearch.ShownEditor
        Try
            Dim gridgvGV As GridView = DirectCast(sender, GridView)
            If gridgvGV.FocusedColumn.FieldName = "CFNAME" AndAlso TypeOf gridgvGV.ActiveEditor Is DevExpress.XtraEditors.LookUpEdit Then
                Dim cmbCFtname As DevExpress.XtraEditors.LookUpEdit = CType(gridgvGV.ActiveEditor, DevExpress.XtraEditors.LookUpEdit)
                Dim dsCF As DataSet = objDB.cmdDataset("SELECT  CF.CUSTFIELDID, CF.CFNAME, CF.CFDATATYPE  FROM RTNCUSTOMFIELDS CF ORDER BY CF.CFNAME")
                Dim rowcf As DataRow = dsCF.Tables(0).NewRow()
                rowcf("CUSTFIELDID") = "-00"
                rowcf("CFNAME") = My.Resources.Search_Any
                rowcf("CFDATATYPE") = ""
                dsCF.Tables(0).Rows.InsertAt(rowcf, 0)

                cmbCFtname.Properties.DataSource = Nothing
                cmbCFtname.Properties.DataSource = dsCF.Tables(0)
                cmbCFtname.Properties.PopulateColumns()
                cmbCFtname.Properties.Columns("CUSTFIELDID").Visible = False
                cmbCFtname.Properties.Columns("CFDATATYPE").Visible = False
                cmbCFtname.Properties.Columns("CFNAME").Caption = ""
                cmbCFtname.Properties.DisplayMember = dsCF.Tables(0).Columns("CFNAME").ColumnName
                cmbCFtname.Properties.ValueMember = dsCF.Tables(0).Columns("CUSTFIELDID").ColumnName

            ElseIf gridgvGV.FocusedColumn.FieldName = "CRITERIA" AndAlso TypeOf gridgvGV.ActiveEditor Is DevExpress.XtraEditors.LookUpEdit Then
                Dim cmbCFtname As DevExpress.XtraEditors.LookUpEdit = CType(gridgvGV.ActiveEditor, DevExpress.XtraEditors.LookUpEdit)
                strDataType = gridgvGV.GetRowCellValue(gridgvGV.FocusedRowHandle, "CFDATATYPE").ToString
                If strDataType.ToUpper(Cl_En) = "STATIC" Then strDataType = "Text"

                Dim crtcatyp As DataTable = New DataTable
                Dim crtcacol1 As DataColumn = New DataColumn("English", Type.GetType("System.String"))
                Dim crtcacol2 As DataColumn = New DataColumn("Reg_Lang", Type.GetType("System.String"))
                crtcatyp.Columns.Add(crtcacol1)
                crtcatyp.Columns.Add(crtcacol2)

                ' Writes the normalised type back, so that a "STATIC" field is stored as "Text"
                ' before any comparison.
                gvCustomFieldsSearch.SetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CFDATATYPE", strDataType)
                If strDataType.ToUpper(Cl_En) = "TEXT" Then
                    cmbCFtname.Properties.Columns.Clear()
                    Dim crttyprow1 As DataRow = crtcatyp.NewRow()
                    crttyprow1(0) = "IS"
                    crttyprow1(1) = My.Resources.Search_Crit_IS
                    crtcatyp.Rows.Add(crttyprow1)
                    Dim crttyprow2 As DataRow = crtcatyp.NewRow()
                    crttyprow2(0) = "CONTAINS"
                    crttyprow2(1) = My.Resources.Search_Crit_CONTAINS
                    crtcatyp.Rows.Add(crttyprow2)
                    crtcatyp.AcceptChanges()
                    cmbCFtname.Properties.DataSource = crtcatyp
                    cmbCFtname.Properties.PopulateColumns()
                    cmbCFtname.Properties.Columns(0).Visible = False
                    cmbCFtname.Properties.DisplayMember = "Reg_Lang"
                    cmbCFtname.Properties.ValueMember = "English"
                ElseIf strDataType.ToUpper(Cl_En) = "NUMERIC" Or strDataType.ToUpper(Cl_En) = "DATE" Then
                    cmbCFtname.Properties.Columns.Clear()
                    Dim crttyprow0 As DataRow = crtcatyp.NewRow()
                    crttyprow0(0) = "="
                    crttyprow0(1) = My.Resources.Search_Crit_Eq
                    crtcatyp.Rows.Add(crttyprow0)
                    Dim crttyprow3 As DataRow = crtcatyp.NewRow()
                    crttyprow3(0) = ">"
                    crttyprow3(1) = My.Resources.Search_Crit_GT
                    crtcatyp.Rows.Add(crttyprow3)
                    Dim crttyprow4 As DataRow = crtcatyp.NewRow()
                    crttyprow4(0) = "<"
                    crttyprow4(1) = My.Resources.Search_Crit_LT
                    crtcatyp.Rows.Add(crttyprow4)

                    cmbCFtname.Properties.DataSource = crtcatyp
                    cmbCFtname.Properties.PopulateColumns()
                    cmbCFtname.Properties.Columns(0).Visible = False
                    cmbCFtname.Properties.DisplayMember = "Reg_Lang"
                    cmbCFtname.Properties.ValueMember = "English"
                Else
                    cmbCFtname.Properties.Columns.Clear()
                    Dim row1 As DataRow = crtcatyp.NewRow()
                    row1(0) = "IS"
                    row1(1) = My.Resources.Search_Crit_IS
                    crtcatyp.Rows.Add(row1)
                    Dim row6 As DataRow = crtcatyp.NewRow()
                    row6(0) = "CONTAINS"
                    row6(1) = My.Resources.Search_Crit_CONTAINS
                    crtcatyp.Rows.Add(row6)
                    Dim row3 As DataRow = crtcatyp.NewRow()
                    row3(0) = ">"
                    row3(1) = My.Resources.Search_Crit_GT
                    crtcatyp.Rows.Add(row3)
                    Dim row4 As DataRow = crtcatyp.NewRow()
                    row4(0) = "<"
                    row4(1) = My.Resources.Search_Crit_LT
                    crtcatyp.Rows.Add(row4)
                    Dim row0 As DataRow = crtcatyp.NewRow()
                    row0(0) = "="
                    row0(1) = My.Resources.Search_Crit_Eq
                    crtcatyp.Rows.Add(row0)
                    crtcatyp.AcceptChanges()
                    cmbCFtname.Properties.DataSource = crtcatyp
                    cmbCFtname.Properties.PopulateColumns()
                    cmbCFtname.Properties.Columns(0).Visible = False
                    cmbCFtname.Properties.DisplayMember = "Reg_Lang"
                    cmbCFtname.Properties.ValueMember = "English"
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a typed value that is not already in the lookup's table as a new row, with the same
    ''' text in both columns. Marking the event handled makes the editor accept it, and the value is
    ''' then validated against the row's criterion.
    ''' </summary>
    Private Sub replkupCFVal_ProcessNewValue(sender As System.Object, e As DevExpress.XtraEditors.Controls.ProcessNewValueEventArgs) Handles replkupCFVal.ProcessNewValue
        Try
            Dim cmbCF As DevExpress.XtraEditors.LookUpEdit = DirectCast(sender, DevExpress.XtraEditors.LookUpEdit)
            If e.DisplayValue <> My.Resources.Search_Any And e.DisplayValue <> "" Then
                If cmbCF.Properties.GetDataSourceRowByDisplayValue(e.DisplayValue) Is Nothing Then
                    Dim dtDS As DataTable = cmbCF.Properties.DataSource
                    Dim newRow As DataRow = dtDS.NewRow
                    newRow(0) = e.DisplayValue
                    newRow(1) = e.DisplayValue
                    dtDS.Rows.Add(newRow)
                    e.Handled = True
                    validate_CFval(e.DisplayValue)
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Exceptions from converting the editor value are logged and leave the property unchanged.
    ''' </summary>
    Private Sub dtDispoDateFrom_EditValueChanged(sender As System.Object, e As System.EventArgs) Handles dtDispoDateFrom.EditValueChanged
        Try
            getStartDate = CDate(dtDispoDateFrom.EditValue)
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub dtDispoDatethrough_EditValueChanged(sender As System.Object, e As System.EventArgs) Handles dtDispoDatethrough.EditValueChanged
        Try
            getEndDate = CDate(dtDispoDatethrough.EditValue)
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the series picker. On OK it replaces dtCollSeries, so a new pick does not add to the
    ''' old one, while Cancel keeps the earlier selection. Names are prepended with a trailing
    ''' comma: rows "HR" and "Tax" give "Tax,HR,", which is shown as "Tax,HR". The text box
    ''' therefore lists the series in reverse table order.
    ''' </summary>
    Private Sub cmdRecSerSelect_Click(sender As System.Object, e As System.EventArgs) Handles cmdRecSerSelect.Click
        Dim strSN As String
        Dim strId As String
        Try
            Using objSelRecSer As frmRTNRecordSeriesSelect = New frmRTNRecordSeriesSelect
            If objSelRecSer.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                dtCollSeries = objSelRecSer.getCollRecordSeries
                For l As Integer = 0 To dtCollSeries.Rows.Count - 1
                    strSN = dtCollSeries.Rows(l)("RECNAME") & "," & strSN
                    strId = dtCollSeries.Rows(l)("RECID") & "," & strId
                Next
                If strSN IsNot Nothing Then
                    txtRecSeries.Text = strSN.Substring(0, strSN.Length - 1)
                    txtRecSeries.ToolTip = strSN.Substring(0, strSN.Length - 1)
                End If
            End If
            End Using
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The index is also read directly by CreateQueryFromCriteria, where 0 and 1 pick the document
    ''' type filter.
    ''' </summary>
    Private Sub cmbsearchfor_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbsearchfor.SelectedIndexChanged
        Try
            getBatchType = cmbsearchfor.SelectedIndex
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub

#End Region
#End Region

End Class
