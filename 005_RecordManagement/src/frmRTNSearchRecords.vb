Imports System.ComponentModel
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors
Imports System.Globalization
Imports DVCommon
Imports RecordManagement.My.Resources
''' <summary>
''' Dialog that collects record-search criteria and turns them into SQL text. The inputs are the
''' name/ID box, the chosen record series, a disposition date range, a hold type, a document-type
''' choice and a grid of custom-field conditions. Clicking Search builds the queries in
''' CreateQueryFromCriteria and leaves them in getUqerString (full result columns) and
''' getUqerStringTemp (FILEID only). It then sets DialogResult OK so the strings can be read after
''' the dialog closes. The grid's editor, criteria and value lists are rebuilt per cell by the grid
''' event handlers further down.
''' </summary>
Public Class frmRTNSearchRecords
   ''' <summary>
   ''' Backing table for the custom-field condition grid, one row per condition. Its columns are
   ''' added in New, and the grid code reads them by these exact names. CONDITION and CRITERIA hold
   ''' the English values (AND/OR, IS/CONTAINS/=/&gt;/&lt;). CFNAME holds the field's CUSTFIELDID,
   ''' or "-00" for the Any row. REMOVE holds the cross icon shown in the remove column.
   ''' </summary>
   Public dtSearchCF As New DataTable
   ''' <summary>
   ''' AND/OR lookup editor for the CONDITION column; its list is rebuilt in
   ''' CustomRowCellEditForEditing, so the first row only offers an empty entry.
   ''' </summary>
   Private WithEvents repCondition As New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
   ''' <summary>
   ''' Criteria lookup editor; SetTableSearchCustomFileds loads all five criteria and ShownEditor
   ''' narrows the list to the ones valid for the row's data type.
   ''' </summary>
   Private WithEvents repCriteria As New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
   ''' <summary>
   ''' Custom-field name lookup; ValueMember is CUSTFIELDID, so the CFNAME cell stores the field ID
   ''' rather than the displayed name.
   ''' </summary>
   Private WithEvents replkupCF As New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
   ''' <summary>
   ''' Value lookup for the CUSTFIELDVALUE column, refilled for each cell with the distinct values
   ''' already stored for the chosen field.
   ''' </summary>
   Private WithEvents replkupCFVal As New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
   ''' <summary>
   ''' Picture editor placed in the REMOVE column; clicking it deletes the focused condition row.
   ''' </summary>
   Private WithEvents reppicremove As New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
   ''' <summary>
   ''' Set to True only by the catch in CreateQueryFromCriteria and reset at its start;
   ''' cmdSearch_Click reads it to decide whether to close with OK.
   ''' </summary>
   Private blnQueryFailed As Boolean = False
   ''' <summary>
   ''' Date editor handed to DATE-typed value cells, with an en-US MM/dd/yyyy mask so typed dates
   ''' match the 101 style used in the SQL.
   ''' </summary>
   Private WithEvents repdateedit As New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
   ''' <summary>
   ''' LIKE pattern built from the name/ID box by cmdSearch_Click and passed to
   ''' CreateQueryFromCriteria.
   ''' </summary>
   Public strSearchQuery As String = ""
   ''' <summary>
   ''' WHERE-clause text built piece by piece in CreateQueryFromCriteria; each filter is appended
   ''' with AND when text is already present, or starts the text when it is empty.
   ''' </summary>
   Dim strSearchFileText As String = ""
   ''' <summary>
   ''' Turned on when a custom-field row adds a condition; it makes CreateQueryFromCriteria add the
   ''' RTNRECORDCFVALUES joins to both queries.
   ''' </summary>
   Dim blnCustomFileds As Boolean = False
   Dim blnLinqCF As Boolean = False
   Dim blnCF As Boolean = False
   ''' <summary>
   ''' Full SELECT statement; CreateQueryFromCriteria sets it to empty and leaves early when no
   ''' filter text at all was produced.
   ''' </summary>
   Dim strsqlFilequery As String
   ''' <summary>
   ''' Field ID of the row being edited, written by the CFNAME and value editor handlers.
   ''' </summary>
   Dim strCFID As String
   ''' <summary>
   ''' Data type of the focused condition row; a STATIC type is stored as Text wherever it is read.
   ''' </summary>
   Dim strDataType As String
   ''' <summary>
   ''' Series chosen in the record-series dialog, one row per series with RECID and RECNAME columns.
   ''' It stays Nothing until a selection is made, and each RECID becomes an OR'ed R.SERIESID test.
   ''' </summary>
   Dim dtCollSeries As DataTable
   Private _getUqerString As String
   ''' <summary>
   ''' Full search query with display columns, assigned at the end of CreateQueryFromCriteria only
   ''' when a query was built.
   ''' </summary>
   Property getUqerString() As String
      Get
         Return _getUqerString
      End Get
      Set(ByVal value As String)
         _getUqerString = value
      End Set
   End Property
   Private _getUqerStringTemp As String
   ''' <summary>
   ''' Companion query returning only R.FILEID with the same joins and WHERE clause, assigned
   ''' together with getUqerString.
   ''' </summary>
   Property getUqerStringTemp() As String
      Get
         Return _getUqerStringTemp
      End Get
      Set(ByVal value As String)
         _getUqerStringTemp = value
      End Set
   End Property
   ''' <summary>
   ''' Creates the condition table's schema before Load binds it to the grid. The grid setup, the
   ''' query builder and the row-adding handlers all look these columns up by name, so renaming one
   ''' here breaks them.
   ''' </summary>
   Public Sub New()
      InitializeComponent()
      dtSearchCF.Columns.Add("CONDITION", Type.GetType("System.String"))
      dtSearchCF.Columns.Add("CFNAME", Type.GetType("System.String"))
      dtSearchCF.Columns.Add("CRITERIA", Type.GetType("System.String"))
      dtSearchCF.Columns.Add("CUSTFIELDVALUE", Type.GetType("System.String"))
      dtSearchCF.Columns.Add("CFDATATYPE", Type.GetType("System.String"))
      dtSearchCF.Columns.Add("REMOVE", Type.GetType("System.Object"))
   End Sub
   ''' <summary>
   ''' Loads the hold types and registers the repository items with the grid. It then binds and
   ''' configures the grid and fills the custom-field lookup. FillCustomFieldsLukups also runs at
   ''' the end of SetTableSearchCustomFileds; it clears replkupCF's columns first, so the second
   ''' call rebuilds the list rather than adding columns twice. Any exception is logged and shown
   ''' only when show_error is on.
   ''' </summary>
   Private Sub frmRTNSearchRecords_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
      Try
         Me.Icon = My.Resources.Retention_AppIcon
         FillHoldType()
         ' The repository items are registered with the grid control before
         ' SetTableSearchCustomFileds assigns them as column editors.
         Me.gdCustomFieldsSearch.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {repCondition, repCriteria, replkupCF, replkupCFVal})
         SetTableSearchCustomFileds()
         FillCustomFieldsLukups()
      Catch ex As Exception
         WriteLog(ex.ToString)
         If show_error = True Then DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString)
      End Try
   End Sub
   ''' <summary>
   ''' Validates the name/ID text, converts it to a LIKE pattern, and builds the queries. When no
   ''' exception marked the build as failed, it closes the dialog with OK.
   ''' </summary>
   Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
      Try
         WaitCursor()
         Dim arrNameParts As String()

         ' The Checkstring test is run on the whole trimmed text, not on arrNameParts(i). Any
         ' non-blank part therefore triggers the same test, and the first True result shows
         ' message RT64 with the character list and leaves without building a query or closing the
         ' dialog.
         If txtNameId.Text.Trim <> "" Then
            arrNameParts = UCase(txtNameId.Text).Trim().Split(CType(" ", Char))
            For i As Int16 = 0 To arrNameParts.Length - 1
               If Not (arrNameParts(i).ToString.Trim = "") Then
                  If (Checkstring(txtNameId.Text.Trim, "/\:<>|" & Chr(34))) Then
                     XtraMessageBox.Show(CType(Me, Windows.Forms.IWin32Window), Message("RT64") & "  /\:<>|" & Chr(34) & " ", strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                     Exit Sub
                  End If
               End If
            Next
         End If
         If txtNameId.Text.Trim <> "" Then


            ' A typed * becomes the % wildcard and no wrapping is added, so "ab*" gives "ab%".
            ' Text without * is wrapped for a substring match, so "abc" gives "%abc%".
            If InStr(txtNameId.Text.Trim, "*") <> 0 Then
               strSearchQuery = Replace(txtNameId.Text.Trim(), "*", "%")
            Else
               strSearchQuery = txtNameId.Text.Trim
               strSearchQuery = "%" + txtNameId.Text.Trim + "%"
            End If
            ' A ? becomes the single-character wildcard _; for example "a?c" gives "%a_c%".
            strSearchQuery = Replace(strSearchQuery, "?", "_")
            ' Each space becomes "% %", so "tax report" wrapped as "%tax report%" turns into
            ' "%tax% %report%", which allows any characters around each word.
            strSearchQuery = strSearchQuery.Replace(" ", "% %")
            arrNameParts = UCase(txtNameId.Text.Trim()).Trim().Split(CType(" ", Char))
         Else
            ' An empty box sends an empty pattern; CreateQueryFromCriteria then adds no file-name
            ' or file-ID test.
            strSearchQuery = ""
         End If
         CreateQueryFromCriteria(strSearchQuery)
         objDB.MemoryRefresh()
         DefaultCursorSB()
         ' DialogResult is set only when CreateQueryFromCriteria finished without hitting its
         ' catch; otherwise the dialog stays open with the previous query properties.
         If Not blnQueryFailed Then Me.DialogResult = Windows.Forms.DialogResult.OK
      Catch ex As Exception
         WriteLog(ex.ToString)
         If show_error = True Then
            MsgBox(ex.ToString)
         End If
      End Try
   End Sub
#Region "custom query"
   ''' <summary>
   ''' Builds the WHERE text in a fixed order: name/ID, record series, disposition dates, hold type,
   ''' then the custom-field group. The document-type test is placed in front of all of it. From
   ''' that text it produces the two SELECT statements. All user-entered literals have single quotes
   ''' doubled before they are placed between quotes in the SQL.
   ''' </summary>
   Public Sub CreateQueryFromCriteria(ByVal STRCOND As String)
      Try
         ' Resetting these two here makes each Search click start from an empty WHERE clause and a
         ' clear failure flag.
         blnQueryFailed = False
         strSearchFileText = ""
         '--replace '
         STRCOND = STRCOND.Replace("'", "''")
         ' The same upper-cased pattern is tested against both FILENAME and FILEID inside one
         ' parenthesised OR. For example, "%tax%" gives ((UPPER(FF.FILENAME) LIKE '%TAX%') OR
         ' (UPPER(FF.FILEID) LIKE '%TAX%')). Any " OR " inside the pattern is expanded into a
         ' further LIKE test on the same column.
         If Not txtNameId.Text = "" Then
            strSearchFileText = "((UPPER(FF.FILENAME) LIKE '" & Trim(STRCOND.Replace(" OR ", "' OR UPPER(FF.FILENAME) LIKE '")).ToUpper & "')"
            strSearchFileText = strSearchFileText.Trim & " OR (UPPER(FF.FILEID) LIKE '" & Trim(STRCOND.Replace(" OR ", "' OR UPPER(FF.FILEID) LIKE '")).ToUpper & "'))"
         End If

         'RECORD SERIES
         If Not dtCollSeries Is Nothing Then
            If dtCollSeries.Rows.Count > 0 Then
               If strSearchFileText = "" Then
                  strSearchFileText = " ((R.SERIESID='" & dtCollSeries.Rows(0).Item("RECID").ToString.Replace("'", "''") & "')"
               Else
                  strSearchFileText += " AND ((R.SERIESID='" & dtCollSeries.Rows(0).Item("RECID").ToString.Replace("'", "''") & "')"
               End If
               For cntrow = 1 To dtCollSeries.Rows.Count - 1
                  strSearchFileText += " OR (R.SERIESID='" & dtCollSeries.Rows(cntrow).Item("RECID").ToString.Replace("'", "''") & "')"
               Next
            End If
            strSearchFileText += ")"
         End If

         'DISPOSITIONDATE
         If Not dtDispoDateFrom.EditValue Is Nothing AndAlso Not dtDispoDatethrough.EditValue Is Nothing Then 'both date is not empty
            ' The dates are written as month-day-year with no zero padding, which CONVERT style
            ' 101 reads. Both bounds are inclusive because the tests use >= and <=.
            Dim strfromdate As String = CDate(dtDispoDateFrom.EditValue).Month & "-" & CDate(dtDispoDateFrom.EditValue).Day & "-" & CDate(dtDispoDateFrom.EditValue).Year
            Dim strtodate As String = CDate(dtDispoDatethrough.EditValue).Month & "-" & CDate(dtDispoDatethrough.EditValue).Day & "-" & CDate(dtDispoDatethrough.EditValue).Year
            If strSearchFileText = "" Then
               strSearchFileText = "(CONVERT(DATE,R.DISPOSITIONDATE,101)>= CONVERT(DATE,'" & strfromdate & "',101) AND CONVERT(DATE,R.DISPOSITIONDATE,101) <=CONVERT(DATE,'" & strtodate & "',101))"
            Else
               strSearchFileText += " AND (CONVERT(DATE,R.DISPOSITIONDATE,101)>= CONVERT(DATE,'" & strfromdate & "',101) AND CONVERT(DATE,R.DISPOSITIONDATE,101) <=CONVERT(DATE,'" & strtodate & "',101))"
            End If
         ElseIf dtDispoDateFrom.EditValue Is Nothing AndAlso Not dtDispoDatethrough.EditValue Is Nothing Then 'from date is empty (dispolsal through date is selected)
            Dim strtodate As String = CDate(dtDispoDatethrough.EditValue).Month & "-" & CDate(dtDispoDatethrough.EditValue).Day & "-" & CDate(dtDispoDatethrough.EditValue).Year
            If strSearchFileText = "" Then
               strSearchFileText = "(CONVERT(DATE,R.DISPOSITIONDATE,101) <=CONVERT(DATE,'" & strtodate & "',101))"
            Else
               strSearchFileText += " AND (CONVERT(DATE,R.DISPOSITIONDATE,101) <=CONVERT(DATE,'" & strtodate & "',101))"
            End If
         ElseIf Not dtDispoDateFrom.EditValue Is Nothing AndAlso dtDispoDatethrough.EditValue Is Nothing Then 'from date is selected and through date is empty
            Dim strfromdate As String = CDate(dtDispoDateFrom.EditValue).Month & "-" & CDate(dtDispoDateFrom.EditValue).Day & "-" & CDate(dtDispoDateFrom.EditValue).Year
            If strSearchFileText = "" Then
               strSearchFileText = "(CONVERT(DATE,R.DISPOSITIONDATE,101) >=CONVERT(DATE,'" & strfromdate & "',101))"
            Else
               strSearchFileText += " AND (CONVERT(DATE,R.DISPOSITIONDATE,101) >=CONVERT(DATE,'" & strfromdate & "',101))"
            End If
         End If

         ' The hold filter is skipped when the Any row is selected; FillHoldType gives that row
         ' Search_Any as its ID. An EditValue of Nothing would raise here, and the catch would
         ' then mark the query as failed.
         If Not LkpHoldtype.EditValue.ToString.ToUpper = Search_Any.ToUpper Then
            If strSearchFileText = "" Then
               strSearchFileText = " (R.HOLDID ='" & LkpHoldtype.EditValue.ToString.Replace("'", "''") & "')"
            Else
               strSearchFileText += " AND  (R.HOLDID ='" & LkpHoldtype.EditValue.ToString.Replace("'", "''") & "')"
            End If
         End If

         Dim datatype As String = ""
         Dim CFINDEXNAME As String
         Dim CFVALUE As String
         Dim CFCRITERIA As String
         Dim CFCONDITION2 As String
         ' 65 is the character code of "A". Each contributing custom-field row takes the next
         ' letter (A, B, C...) as its alias. With a separate join per row, several field
         ' conditions can be met by different value rows of the same file.
         Dim ASCIINO As Integer = 65
         Dim CFDOCTYPE As String
         Dim CFCONDITION As String = ""
         ' Tracks whether the parenthesis that wraps all custom-field conditions has been opened;
         ' it is opened only when the first contributing row is met.
         Dim blnGroupOpen As Boolean = False
         Dim blnRowParen As Boolean
         ' Starts at 1 and rises once per contributing row, so the join loop below creates
         ' CNTRCUSTFILED - 1 joins, one per alias used.
         Dim CNTRCUSTFILED As Integer = 1
         Dim strFileIdQuery As String

         If gvCustomFieldsSearch.RowCount <> 0 Then
            For irow As Integer = 0 To gvCustomFieldsSearch.RowCount - 1
               ' A row left at Any field and Any value adds nothing and uses no alias letter.
               If Not (gvCustomFieldsSearch.GetRowCellValue(irow, "CFNAME").ToString = "-00" And gvCustomFieldsSearch.GetRowCellValue(irow, "CUSTFIELDVALUE").ToString = Search_Any) Then
                  If Not blnGroupOpen Then
                     blnGroupOpen = True
                     If strSearchFileText <> "" Then
                        ' rdgCustomFields index 0 ANDs the custom-field group with the earlier
                        ' filters; any other index ORs it. The group's closing parenthesis is
                        ' added after the loop.
                        If Me.rdgCustomFields.SelectedIndex = 0 Then
                           strSearchFileText += " AND ("
                        Else
                           strSearchFileText += " OR ("
                        End If
                     Else
                        strSearchFileText = "("
                     End If
                     CFCONDITION = ""
                  End If
                  ' This is the row's English AND/OR value, because repCondition's ValueMember is
                  ' the English column.
                  CFCONDITION2 = gvCustomFieldsSearch.GetRowCellValue(irow, "CONDITION").ToString
                  CFINDEXNAME = gvCustomFieldsSearch.GetRowCellValue(irow, "CFNAME").ToString.Replace("'", "''")
                  CFCRITERIA = gvCustomFieldsSearch.GetRowCellValue(irow, "CRITERIA").ToString
                  ' The display text is used, so a DATE value arrives in the M/D/YYYY form set by
                  ' CustomColumnDisplayText, which matches the 101 conversion style.
                  CFVALUE = gvCustomFieldsSearch.GetRowCellDisplayText(irow, "CUSTFIELDVALUE").ToString
                  If CFVALUE <> "" Then
                     CFVALUE = CFVALUE.Replace("'", "''")
                  End If
                  blnRowParen = False
                  ' From the second contributing row on, the row's own AND/OR joins it to the
                  ' earlier conditions and opens a parenthesis that is closed after the row is
                  ' built. The CONDITION of the first contributing row is never used, even after
                  ' earlier rows have been removed.
                  If irow <> 0 Then 'first cond must not include to or from
                     If CFCONDITION <> "" Then
                        CFCONDITION += " " & CFCONDITION2 & " ("
                        blnRowParen = True
                     End If
                  End If
                  ' A named field with value Any only requires that the file has a value row for
                  ' that field ID.
                  If CFINDEXNAME <> "-00" And CFVALUE = Search_Any Then  'search defined customfield with value is empty
                     blnCustomFileds = True
                     If CFCONDITION = "" Then
                        CFCONDITION = " (" & Chr(ASCIINO) & ".CUSTFIELDID='" & CFINDEXNAME & "')"
                     Else
                        CFCONDITION += " (" & Chr(ASCIINO) & ".CUSTFIELDID='" & CFINDEXNAME & "')"
                     End If
                     ASCIINO = ASCIINO + 1
                     CNTRCUSTFILED = CNTRCUSTFILED + 1
                  ElseIf CFINDEXNAME <> "-00" And CFVALUE <> Search_Any Then 'search defined customfield with valuetype is  not empty
                     ' The data type comes from the hidden CFDATATYPE column, which
                     ' replkupCF_EditValueChanged fills from the chosen field (STATIC stored as
                     ' Text).
                     datatype = gvCustomFieldsSearch.GetRowCellValue(irow, "CFDATATYPE")
                     blnCustomFileds = True
                     ' CONTAINS wraps the value in %. IS uses LIKE without added wildcards, so it
                     ' behaves as an equality unless the value itself holds % or _.
                     If datatype.ToUpper(Cl_En) = "TEXT" Then   '(text is contains and is only)
                        If CFCRITERIA.ToUpper(Cl_En) = "CONTAINS" Then   'critria is contains
                           If CFCONDITION = "" Then
                              CFCONDITION = " (" & Chr(ASCIINO) & ".CUSTFIELDID='" & CFINDEXNAME & "' AND " & Chr(ASCIINO) & ".CUSTFIELDVALUE LIKE '%" & CFVALUE & "%')"
                           Else
                              CFCONDITION += " (" & Chr(ASCIINO) & ".CUSTFIELDID='" & CFINDEXNAME & "' AND " & Chr(ASCIINO) & ".CUSTFIELDVALUE LIKE '%" & CFVALUE & "%')"
                           End If
                        ElseIf CFCRITERIA.ToUpper(Cl_En) = "IS" Then 'critria is is
                           If CFCONDITION = "" Then
                              CFCONDITION = " (" & Chr(ASCIINO) & ".CUSTFIELDID='" & CFINDEXNAME & "' AND " & Chr(ASCIINO) & ".CUSTFIELDVALUE LIKE '" & CFVALUE & "')"
                           Else
                              CFCONDITION += " (" & Chr(ASCIINO) & ".CUSTFIELDID='" & CFINDEXNAME & "' AND " & Chr(ASCIINO) & ".CUSTFIELDVALUE LIKE '" & CFVALUE & "')"
                           End If
                        End If
                     ElseIf datatype.ToUpper(Cl_En) = "NUMERIC" Then
                        blnLinqCF = True
                        If CFCRITERIA.ToUpper(Cl_En) = "IS" Then
                           CFCRITERIA = "="
                        End If
                        If CFCONDITION = "" Then
                           CFCONDITION = " (" & Chr(ASCIINO) & ".CUSTFIELDID='" & CFINDEXNAME & "' AND " &
                                                "ISNUMERIC(" & Chr(ASCIINO) & ".CUSTFIELDVALUE+'E0')=1 AND " &
                                                "1=CASE WHEN ISNUMERIC(" & Chr(ASCIINO) & ".CUSTFIELDVALUE+'E0')=1 " &
                                                "THEN CASE WHEN CONVERT(FLOAT," & Chr(ASCIINO) & ".CUSTFIELDVALUE)" & CFCRITERIA & "CONVERT(FLOAT,'" & CFVALUE & "') " &
                                                "THEN 1 ELSE 0 END " &
                                                "ELSE 0 END)"
                        Else
                           CFCONDITION += " (" & Chr(ASCIINO) & ".CUSTFIELDID='" & CFINDEXNAME & "' AND " &
                                             "ISNUMERIC(" & Chr(ASCIINO) & ".CUSTFIELDVALUE+'E0')=1 AND " &
                                                "1=CASE WHEN ISNUMERIC(" & Chr(ASCIINO) & ".CUSTFIELDVALUE+'E0')=1 " &
                                                "THEN CASE WHEN CONVERT(FLOAT," & Chr(ASCIINO) & ".CUSTFIELDVALUE)" & CFCRITERIA & "CONVERT(FLOAT,'" & CFVALUE & "') " &
                                                "THEN 1 ELSE 0 END " &
                                                "ELSE 0 END)"
                        End If
                     ElseIf datatype.ToUpper(Cl_En) = "DATE" Then
                        blnLinqCF = True
                        If CFCRITERIA.ToUpper(Cl_En) = "IS" Then
                           CFCRITERIA = "="
                        End If
                        If CFCONDITION = "" Then
                           CFCONDITION = " (" & Chr(ASCIINO) & ".CUSTFIELDID='" & CFINDEXNAME & "' AND " &
                                             "ISDATE(" & Chr(ASCIINO) & ".CUSTFIELDVALUE)=1 AND " &
                                             "1=CASE WHEN ISDATE(" & Chr(ASCIINO) & ".CUSTFIELDVALUE)=1 " &
                                                "THEN CASE WHEN CONVERT(DATE," & Chr(ASCIINO) & ".CUSTFIELDVALUE,101)" &
                                                CFCRITERIA & " CONVERT(DATE,'" & CFVALUE & "',101) " &
                                                "THEN 1 ELSE 0 END " &
                                                "ELSE 0 END)"
                        Else
                           CFCONDITION += " (" & Chr(ASCIINO) & ".CUSTFIELDID='" & CFINDEXNAME & "' AND " &
                                            "ISDATE(" & Chr(ASCIINO) & ".CUSTFIELDVALUE)=1 AND " &
                                             "1=CASE WHEN ISDATE(" & Chr(ASCIINO) & ".CUSTFIELDVALUE)=1 " &
                                                "THEN CASE WHEN CONVERT(DATE," & Chr(ASCIINO) & ".CUSTFIELDVALUE,101)" &
                                                CFCRITERIA & " CONVERT(DATE,'" & CFVALUE & "',101) " &
                                                "THEN 1 ELSE 0 END " &
                                                "ELSE 0 END)"
                        End If
                     End If
                     ASCIINO = ASCIINO + 1
                     CNTRCUSTFILED = CNTRCUSTFILED + 1
                  ElseIf CFINDEXNAME = "-00" And CFVALUE <> Search_Any Then 'cf.any and cfvalue not equal to any
                     datatype = FindDataType(CFVALUE)
                     blnCustomFileds = True
                     If datatype.ToUpper(Cl_En) = "TEXT" Then   '(text is contains and is only)
                        If CFCRITERIA.ToUpper(Cl_En) = "CONTAINS" Then   'critria is contains
                           If CFCONDITION = "" Then
                              CFCONDITION = " (" & Chr(ASCIINO) & ".CUSTFIELDVALUE LIKE '%" & CFVALUE & "%')"
                           Else
                              CFCONDITION += " (" & Chr(ASCIINO) & ".CUSTFIELDVALUE LIKE '%" & CFVALUE & "%')"
                           End If
                        ElseIf CFCRITERIA.ToUpper(Cl_En) = "IS" Then 'critria is is
                           If CFCONDITION = "" Then
                              CFCONDITION = " (" & Chr(ASCIINO) & ".CUSTFIELDVALUE LIKE '" & CFVALUE & "')"
                           Else
                              CFCONDITION += " (" & Chr(ASCIINO) & ".CUSTFIELDVALUE LIKE '" & CFVALUE & "')"
                           End If
                        End If
                     ElseIf datatype.ToUpper(Cl_En) = "NUMERIC" Then
                        ' Unlike the named-field branches, these numeric and date tests are not
                        ' wrapped in their own parentheses and the first one has no leading space.
                        ' The per-row and group parentheses are the only grouping around them.
                        blnLinqCF = True
                        blnCustomFileds = True
                        If CFCRITERIA.ToUpper(Cl_En) = "IS" Then
                           CFCRITERIA = "="
                        End If
                        If CFCONDITION = "" Then
                           CFCONDITION = "ISNUMERIC(" & Chr(ASCIINO) & ".CUSTFIELDVALUE+'E0')=1 AND " &
                                                "1=CASE WHEN ISNUMERIC(" & Chr(ASCIINO) & ".CUSTFIELDVALUE+'E0')=1 " &
                                                "THEN CASE WHEN CONVERT(FLOAT," & Chr(ASCIINO) & ".CUSTFIELDVALUE)" & CFCRITERIA & "CONVERT(FLOAT,'" & CFVALUE & "') " &
                                                "THEN 1 ELSE 0 END " &
                                                "ELSE 0 END"
                        Else
                           CFCONDITION += " ISNUMERIC(" & Chr(ASCIINO) & ".CUSTFIELDVALUE+'E0')=1 AND " &
                                             "1=CASE WHEN ISNUMERIC(" & Chr(ASCIINO) & ".CUSTFIELDVALUE+'E0')=1 " &
                                                "THEN CASE WHEN CONVERT(FLOAT," & Chr(ASCIINO) & ".CUSTFIELDVALUE)" & CFCRITERIA & "CONVERT(FLOAT,'" & CFVALUE & "') " &
                                                "THEN 1 ELSE 0 END " &
                                                "ELSE 0 END"
                        End If
                     ElseIf datatype.ToUpper(Cl_En) = "DATE" Then
                        blnCustomFileds = True
                        blnLinqCF = True
                        If CFCRITERIA.ToUpper(Cl_En) = "IS" Then
                           CFCRITERIA = "="
                        End If
                        If CFCONDITION = "" Then
                           CFCONDITION = "ISDATE(" & Chr(ASCIINO) & ".CUSTFIELDVALUE)=1 AND " &
                                             "1=CASE WHEN ISDATE(" & Chr(ASCIINO) & ".CUSTFIELDVALUE)=1 " &
                                                "THEN CASE WHEN CONVERT(DATE," & Chr(ASCIINO) & ".CUSTFIELDVALUE,101)" &
                                                CFCRITERIA & " CONVERT(DATE,'" & CFVALUE & "',101) " &
                                                "THEN 1 ELSE 0 END " &
                                                "ELSE 0 END"
                        Else
                           CFCONDITION += " ISDATE(" & Chr(ASCIINO) & ".CUSTFIELDVALUE)=1 AND " &
                                            "1=CASE WHEN ISDATE(" & Chr(ASCIINO) & ".CUSTFIELDVALUE)=1 " &
                                                "THEN CASE WHEN CONVERT(DATE," & Chr(ASCIINO) & ".CUSTFIELDVALUE,101)" &
                                                CFCRITERIA & " CONVERT(DATE,'" & CFVALUE & "',101) " &
                                                "THEN 1 ELSE 0 END " &
                                                "ELSE 0 END"
                        End If
                     End If
                     ASCIINO = ASCIINO + 1
                     CNTRCUSTFILED = CNTRCUSTFILED + 1
                  End If

                  ' Closes the per-row parenthesis opened when the row was prefixed with its
                  ' AND/OR.
                  If blnRowParen Then
                     CFCONDITION += ")"
                  End If
               End If
            Next
            ' Closes the group parenthesis opened with " AND (", " OR (" or "(". For example, rows
            ' (Any field, CONTAINS abc) and then AND (field F1, numeric > 5) produce "
            ' (A.CUSTFIELDVALUE LIKE '%abc%') AND ( (B.CUSTFIELDID='F1' AND ...))".
            If CFCONDITION <> "" Then
               CFCONDITION += ")"
            End If
         End If
         ' Restarting at "A" makes the join aliases match the letters just used in the conditions,
         ' in the same order.
         ASCIINO = 65
         Dim tablejoin As String = ""

         ' One LEFT OUTER JOIN to RTNRECORDCFVALUES is added per alias, each on FILEID. For
         ' example, CNTRCUSTFILED = 3 after two contributing rows gives joins aliased A and B.
         If (blnCustomFileds = True And CNTRCUSTFILED >= 1) Then
            For cntrfield As Int16 = 1 To CNTRCUSTFILED - 1
               If tablejoin Is "" Then
                  If cntrfield = 1 Then
                     tablejoin = " LEFT OUTER JOIN RTNRECORDCFVALUES " & Chr(ASCIINO) & " ON FF.FILEID=" & Chr(ASCIINO) & ".FILEID"
                  End If

               Else
                  tablejoin += " LEFT OUTER JOIN RTNRECORDCFVALUES " & Chr(ASCIINO) & " ON  FF.FILEID = " & Chr(ASCIINO) & ".FILEID"
               End If
               ASCIINO = ASCIINO + 1
            Next
         End If

         strSearchFileText += CFCONDITION
         ' In OR mode the whole text is wrapped so that the OR'ed custom-field group does not bind
         ' loosely with the document-type AND placed in front next.
         If Me.rdgCustomFields.SelectedIndex <> 0 AndAlso CFCONDITION <> "" Then strSearchFileText = "(" & strSearchFileText & ")"
         ' Index 0 allows DOCUMENTTYPE 1 or 2, index 1 only 1, and index 2 only 2. The test is put
         ' in front of the other filters, so it is ANDed with all of them.
         If cmbsearchfor.SelectedIndex = 0 Then
            If strSearchFileText = "" Then
               strSearchFileText = " (FF.DOCUMENTTYPE=1 OR FF.DOCUMENTTYPE=2) " & strSearchFileText
            Else
               strSearchFileText = " (FF.DOCUMENTTYPE=1 OR FF.DOCUMENTTYPE=2) AND " & strSearchFileText
            End If
         ElseIf cmbsearchfor.SelectedIndex = 1 Then
            If strSearchFileText = "" Then
               strSearchFileText = " (FF.DOCUMENTTYPE=1) " & strSearchFileText
            Else
               strSearchFileText = " (FF.DOCUMENTTYPE=1) AND " & strSearchFileText
            End If
         ElseIf cmbsearchfor.SelectedIndex = 2 Then
            If strSearchFileText = "" Then
               strSearchFileText = " (FF.DOCUMENTTYPE=2) " & strSearchFileText
            Else
               strSearchFileText = " (FF.DOCUMENTTYPE=2) AND " & strSearchFileText
            End If
         End If
         ' No filter text means no query; both properties keep their previous values.
         If strSearchFileText = "" Then
            strsqlFilequery = ""
            Exit Sub
         End If
         ' The two variants differ only in the custom-field joins. The GROUP BY over every
         ' selected column merges the duplicate rows that several value rows per file would
         ' produce. Deleted containers and records with a BATCHID are excluded in both variants.
         ' The INNER JOIN to RTNYEARTYPE drops records whose series has no matching duration type.
         If blnCustomFileds Then

            ' ICON is the document type when the file is not checked out and 0 when it is;
            ' CHECKOUTUSER is 2 or 0 on the same condition. Rows are ordered by upper-cased file
            ' name.
            strsqlFilequery = "SELECT CASE WHEN (FF.CHECKOUTBY IS NULL OR FF.CHECKOUTBY='') THEN CAST(FF.DOCUMENTTYPE AS INT) ELSE 0 END ICON,R.FILEID,FF.FILENAME,FF.DOCUMENTTYPE,FF.DOCUMENTEXTENSION,FF.FOLDERID, " &
                      "FF.FILEDESC,CASE WHEN (FF.CHECKOUTBY IS NULL OR FF.CHECKOUTBY='') THEN 2 ELSE 0 END CHECKOUTUSER,FF.CHECKOUTBY,RS.SERIESTITLE," &
                      "R.BASEDATE,R.DISPOSITIONDATE,R.SERIESID,RS.SERIESDESC,RS.BASEDATELABEL,(CONVERT(VARCHAR(4),RS.DURATION) + '  ' +YT.YEARLABEL) YEARLABEL,R.HOLDID,R.HOLDREASON,R.VOLUME,HT.HOLDTYPENAME,DBO.RTNABSOLUTENAMEPATH(FF.FILEID,'N') NAMEPATH FROM RTNRECORDS R " &
                      "LEFT OUTER JOIN CONTAINER FF ON R.FILEID=FF.FILEID LEFT OUTER JOIN RTNRECORDSERIES RS ON R.SERIESID=RS.SERIESID " &
                      "INNER JOIN RTNYEARTYPE YT ON YT.YEARTYPEID=RS.DURATIONTYPE " &
                      "LEFT OUTER JOIN RTNHOLDTYPE HT ON HT.HOLDTYPEID=R.HOLDID " & tablejoin &
                      " WHERE FF.FILEDELETEFLAG <>'Y' AND (R.BATCHID IS NULL OR R.BATCHID='') AND " & strSearchFileText & " " &
                      " GROUP BY R.FILEID,FF.FILENAME,FF.DOCUMENTTYPE,FF.FILEDESC,R.DISPOSITIONDATE,RS.SERIESTITLE,RS.SERIESDESC,RS.BASEDATELABEL,RS.DURATION,YT.YEARLABEL,HT.HOLDTYPENAME,R.HOLDREASON,FF.CHECKOUTBY,R.SERIESID,R.HOLDID,FF.FOLDERID,R.BASEDATE,R.VOLUME,FF.DOCUMENTEXTENSION,DBO.RTNABSOLUTENAMEPATH(FF.FILEID,'N') " &
                      "ORDER BY UPPER(FF.FILENAME)"

            ' Same FROM, joins and WHERE as the full query, but returns only the distinct FILEIDs.
            strFileIdQuery = "SELECT R.FILEID FROM RTNRECORDS R " &
                       "LEFT OUTER JOIN CONTAINER FF ON R.FILEID=FF.FILEID LEFT OUTER JOIN RTNRECORDSERIES RS ON R.SERIESID=RS.SERIESID " &
                       "INNER JOIN RTNYEARTYPE YT ON YT.YEARTYPEID=RS.DURATIONTYPE " &
                       "LEFT OUTER JOIN RTNHOLDTYPE HT ON HT.HOLDTYPEID=R.HOLDID " & tablejoin &
                       " WHERE FF.FILEDELETEFLAG <>'Y' AND (R.BATCHID IS NULL OR R.BATCHID='') AND " & strSearchFileText & " " &
                       " GROUP BY R.FILEID " &
                       "ORDER BY UPPER(R.FILEID)"

         ElseIf blnCustomFileds = False Then
            strsqlFilequery = "SELECT CASE WHEN (FF.CHECKOUTBY IS NULL OR FF.CHECKOUTBY='') THEN CAST(FF.DOCUMENTTYPE AS INT) ELSE 0 END ICON,R.FILEID,FF.FILENAME,FF.DOCUMENTTYPE,FF.DOCUMENTEXTENSION,FF.FOLDERID,FF.FILEDESC,CASE WHEN (FF.CHECKOUTBY IS NULL OR FF.CHECKOUTBY='') THEN 2 ELSE 0 END CHECKOUTUSER,FF.CHECKOUTBY,RS.SERIESTITLE," &
                         "R.BASEDATE,R.DISPOSITIONDATE,R.SERIESID,RS.SERIESDESC,RS.BASEDATELABEL,(CONVERT(VARCHAR(4),RS.DURATION) + '  ' +YT.YEARLABEL) YEARLABEL,R.HOLDID,R.HOLDREASON,R.VOLUME,HT.HOLDTYPENAME,DBO.RTNABSOLUTENAMEPATH(FF.FILEID ,'N') NAMEPATH FROM RTNRECORDS R " &
                         "LEFT OUTER JOIN CONTAINER FF ON R.FILEID=FF.FILEID LEFT OUTER JOIN RTNRECORDSERIES RS ON R.SERIESID=RS.SERIESID " &
                         "INNER JOIN RTNYEARTYPE YT ON YT.YEARTYPEID=RS.DURATIONTYPE " &
                         "LEFT OUTER JOIN RTNHOLDTYPE HT ON HT.HOLDTYPEID=R.HOLDID " &
                         "WHERE FF.FILEDELETEFLAG <>'Y' AND (R.BATCHID IS NULL OR R.BATCHID='') AND " & strSearchFileText & "GROUP BY R.FILEID,FF.FILENAME,FF.DOCUMENTTYPE,FF.FILEDESC,R.DISPOSITIONDATE,RS.SERIESTITLE,RS.SERIESDESC,RS.BASEDATELABEL,RS.DURATION,YT.YEARLABEL,HT.HOLDTYPENAME,R.HOLDREASON,FF.CHECKOUTBY,R.SERIESID,R.HOLDID,FF.FOLDERID,R.BASEDATE,FF.DOCUMENTEXTENSION,R.VOLUME,DBO.RTNABSOLUTENAMEPATH(FF.FILEID,'N') ORDER BY UPPER(FF.FILENAME)"

            strFileIdQuery = "SELECT R.FILEID FROM RTNRECORDS R " &
                         "LEFT OUTER JOIN CONTAINER FF ON R.FILEID=FF.FILEID LEFT OUTER JOIN RTNRECORDSERIES RS ON R.SERIESID=RS.SERIESID " &
                         "INNER JOIN RTNYEARTYPE YT ON YT.YEARTYPEID=RS.DURATIONTYPE " &
                         "LEFT OUTER JOIN RTNHOLDTYPE HT ON HT.HOLDTYPEID=R.HOLDID " &
                         "WHERE FF.FILEDELETEFLAG <>'Y' AND (R.BATCHID IS NULL OR R.BATCHID='') AND " & strSearchFileText & "GROUP BY R.FILEID ORDER BY UPPER(R.FILEID)"
         End If
         ' The properties are set only on this path; on failure or an empty filter the earlier
         ' values stay in place.
         getUqerString = strsqlFilequery
         getUqerStringTemp = strFileIdQuery
      Catch ex As Exception
         ' Marks the build as failed so cmdSearch_Click keeps the dialog open.
         blnQueryFailed = True
         WriteLog(ex.ToString)
         If show_error = True Then MsgBox(ex.ToString)
      End Try
   End Sub

   ''' <summary>
   ''' Guesses a value's type for Any-field rows. Anything IsNumeric accepts is "Numeric". Exactly
   ''' three slash-separated parts that build a valid Date as month/day/year give "Date", while
   ''' "13/01/10" (month 13) or "a/b/c" fall back to "Text". Everything else is "Text". If strval is
   ''' Nothing, Contains raises, the outer catch logs it, and the function returns Nothing.
   ''' </summary>
   Private Function FindDataType(ByVal strval As String) As String
      Dim datatype As String
      Try
         If IsNumeric(strval) Then
            datatype = "Numeric"
         ElseIf strval.Contains("/") And strval.Split("/").Count = 3 Then
            Dim arrdate() As String
            arrdate = strval.Split("/")
            Try
               ' The parts are passed as year = third, month = first, day = second. An
               ' out-of-range or non-numeric part raises, and the inner catch turns that into
               ' "Text".
               Dim dt As Date = New Date(arrdate(2), arrdate(0), arrdate(1))
               datatype = "Date"
            Catch ex As Exception
               datatype = "Text"
            End Try
         Else
            datatype = "Text"
         End If

      Catch ex As Exception
         WriteLog(ex.ToString)
         If show_error = True Then MsgBox(ex.ToString)
      End Try
      Return datatype
   End Function
#End Region
   Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
      Me.Close()
   End Sub

   ''' <summary>
   ''' Loads the hold types through the RTNGETHOLDTYPE procedure into a table named HOLDTYPE. It
   ''' appends an Any row whose ID and name are both Search_Any and binds the lookup to show names
   ''' while storing IDs. The default EditValue is the Any row, which the query builder treats as
   ''' "no hold filter".
   ''' </summary>
   Private Sub FillHoldType()
      Try
         Dim dsholdtype As New DataSet
         arrParam = New ArrayList
         arrValue = New ArrayList
         objDB.storeProcedureDataset("RTNGETHOLDTYPE", dsholdtype, arrParam, arrValue, "HOLDTYPE", Nothing)
         Dim rowHoldtype As DataRow
         rowHoldtype = dsholdtype.Tables(0).NewRow
         rowHoldtype("HOLDTYPEID") = Search_Any : rowHoldtype("HOLDTYPENAME") = Search_Any
         dsholdtype.Tables(0).Rows.Add(rowHoldtype)
         LkpHoldtype.Properties.DataSource = dsholdtype.Tables("HOLDTYPE")
         LkpHoldtype.Properties.Columns.Add(New LookUpColumnInfo(dsholdtype.Tables("HOLDTYPE").Columns("HOLDTYPEID").ToString))
         LkpHoldtype.Properties.Columns.Add(New LookUpColumnInfo(dsholdtype.Tables("HOLDTYPE").Columns("HOLDTYPENAME").ToString))
         LkpHoldtype.Properties.DisplayMember = dsholdtype.Tables("HOLDTYPE").Columns("HOLDTYPENAME").ToString
         LkpHoldtype.Properties.ValueMember = dsholdtype.Tables("HOLDTYPE").Columns("HOLDTYPEID").ToString
         ' The ID column is kept as the value column but hidden, so the drop-down shows only
         ' names.
         LkpHoldtype.Properties.Columns.Item("HOLDTYPEID").Visible = False
         LkpHoldtype.Properties.ShowHeader = False
         LkpHoldtype.Properties.TextEditStyle = TextEditStyles.DisableTextEditor
         LkpHoldtype.EditValue = Search_Any
         arrValue = Nothing
         arrValue = Nothing
         dsholdtype.Dispose()
      Catch ex As Exception
         WriteLog(ex.ToString)
         If show_error = True Then DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString)
      End Try
   End Sub

   ''' <summary>
   ''' Adds a blank condition row, but only when the grid is empty or its last row is not still Any
   ''' field with Any value. This allows at most one untouched row at the end. The first row gets an
   ''' empty CONDITION and later rows default to AND.
   ''' </summary>
   Private Sub btnAddCFCond_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddCFCond.Click

      Dim boolvalid As Boolean = False
      Try
         If Me.gvCustomFieldsSearch.RowCount = 0 Then
            boolvalid = True
         Else
            Dim curRowha As Integer = gvCustomFieldsSearch.RowCount - 1
            If Not (gvCustomFieldsSearch.GetRowCellValue(curRowha, "CFNAME").ToString = "-00" And gvCustomFieldsSearch.GetRowCellValue(curRowha, "CUSTFIELDVALUE").ToString = Search_Any) Then
               boolvalid = True
            Else
               boolvalid = False
            End If
         End If
         If boolvalid = True Then
            Dim newrowcf As DataRow
            newrowcf = dtSearchCF.NewRow
            If gvCustomFieldsSearch.RowCount = 0 Then
               newrowcf("CONDITION") = ""
            Else
               newrowcf("CONDITION") = "AND"
            End If
            newrowcf("CFNAME") = "-00"
            newrowcf("CRITERIA") = "IS"
            newrowcf("CFDATATYPE") = ""
            newrowcf("CUSTFIELDVALUE") = Search_Any
            newrowcf("REMOVE") = My.Resources.icon_cross
            dtSearchCF.Rows.Add(newrowcf)
            ' AcceptChanges leaves the table without pending row states; the grid shows the new
            ' row immediately because it is bound to dtSearchCF.
            dtSearchCF.AcceptChanges()
         End If
      Catch ex As Exception
         WriteLog(ex.ToString)
         If show_error = True Then MsgBox(ex.ToString)
      End Try
   End Sub

   ''' <summary>
   ''' Checking the box enables the custom-field controls and seeds one blank row. Unchecking
   ''' disables them and clears every row, so CreateQueryFromCriteria sees an empty grid and adds no
   ''' custom-field conditions.
   ''' </summary>
   Private Sub chkCFSearch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCFSearch.CheckedChanged
      Try
         If Me.chkCFSearch.Checked = True Then
            Me.btnAddCFCond.Enabled = True
            Me.rdgCustomFields.Enabled = True
            Me.gdCustomFieldsSearch.Enabled = True
            Me.lblNote.Enabled = True
            Dim newrowcf As DataRow
            newrowcf = dtSearchCF.NewRow
            newrowcf("CONDITION") = ""
            newrowcf("CFNAME") = "-00"
            newrowcf("CRITERIA") = "IS"
            newrowcf("CFDATATYPE") = ""
            newrowcf("CUSTFIELDVALUE") = Search_Any
            newrowcf("REMOVE") = My.Resources.icon_cross
            dtSearchCF.Rows.Add(newrowcf)
            dtSearchCF.AcceptChanges()
         Else
            Me.btnAddCFCond.Enabled = False
            Me.rdgCustomFields.Enabled = False
            Me.gdCustomFieldsSearch.Enabled = False
            Me.lblNote.Enabled = False
            dtSearchCF.Rows.Clear()
         End If
      Catch ex As Exception
         WriteLog(ex.ToString)
         If show_error = True Then MsgBox(ex.ToString)
      End Try
   End Sub

#Region "Custom Fields Search code"
   ''' <summary>
   ''' Deletes the focused condition row from the bound table. When the first row is removed, the
   ''' next row's AND/OR is ignored by the query builder, because a first contributing row never
   ''' uses its CONDITION.
   ''' </summary>
   Private Sub reppicremove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles reppicremove.Click
      Try
         Dim row As DataRow = gvCustomFieldsSearch.GetFocusedDataRow()
         If Not row Is Nothing Then
            dtSearchCF.Rows.Remove(row)
            dtSearchCF.AcceptChanges()
         End If
      Catch ex As Exception
         WriteLog(ex.ToString)
         If show_error = True Then MsgBox(ex.ToString)
      End Try
   End Sub
   ''' <summary>
   ''' Binds the condition table to the grid and turns off filtering, sorting, grouping, moving and
   ''' column menus, so row order stays as entered. The query builder relies on that order for its
   ''' AND/OR chain. It then builds the English/localized lookup tables for conditions and criteria.
   ''' Lookups store the English value and show the localized one, so the SQL builder only ever sees
   ''' AND, OR, IS, CONTAINS, =, &gt; and &lt;.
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

         ' CFDATATYPE is hidden but stays in the table because the query builder and the criteria
         ' handlers read it.
         gvCustomFieldsSearch.Columns("CFDATATYPE").Visible = False
         repCondition.TextEditStyle = TextEditStyles.DisableTextEditor
         repCriteria.TextEditStyle = TextEditStyles.DisableTextEditor
         gvCustomFieldsSearch.Columns("CONDITION").ColumnEdit = repCondition
         gvCustomFieldsSearch.Columns("CFNAME").ColumnEdit = replkupCF
         gvCustomFieldsSearch.Columns("CRITERIA").ColumnEdit = repCriteria
         ' The value column gets no fixed editor here; CustomRowCellEditForEditing chooses a date
         ' editor or a value lookup for each cell.
         gvCustomFieldsSearch.Columns("REMOVE").ColumnEdit = reppicremove
         gvCustomFieldsSearch.Columns("REMOVE").Width = 18
         gvCustomFieldsSearch.Columns("REMOVE").Fixed = DevExpress.XtraGrid.Columns.FixedStyle.Right
         gvCustomFieldsSearch.Columns("REMOVE").Caption = ""
         gvCustomFieldsSearch.Columns("REMOVE").OptionsColumn.ShowCaption = False

         gvCustomFieldsSearch.Columns("CONDITION").Caption = Search_GVCF_CONDITION_Cap
         gvCustomFieldsSearch.Columns("CFNAME").Caption = Search_GVCF_INDEXNAME_Cap
         gvCustomFieldsSearch.Columns("CRITERIA").Caption = Search_GVCF_CRITERIA_Cap
         gvCustomFieldsSearch.Columns("CUSTFIELDVALUE").Caption = Search_GVCF_INDEXVAL_Cap
         gvCustomFieldsSearch.Columns("CONDITION").Width = 20
         gvCustomFieldsSearch.Columns("CRITERIA").Width = 30
         Dim dtLang As New DataTable
         Dim dccolEng As New DataColumn("English", Type.GetType("System.String"))
         Dim dccolReg As New DataColumn("Reg_Lang", Type.GetType("System.String"))
         dtLang.Columns.Add(dccolEng) : dtLang.Columns.Add(dccolReg)
         repCondition.TextEditStyle = TextEditStyles.DisableTextEditor
         Dim drEng As DataRow
         drEng = dtLang.NewRow
         drEng(0) = "AND" : drEng(1) = Search_Cond_AND
         dtLang.Rows.Add(drEng)
         Dim drEng1 As DataRow
         drEng1 = dtLang.NewRow
         drEng1(0) = "OR" : drEng1(1) = Search_Cond_OR
         dtLang.Rows.Add(drEng1)
         dtLang.AcceptChanges()
         repCondition.DataSource = dtLang
         repCondition.PopulateColumns()
         repCondition.Columns(0).Visible = False
         repCondition.DisplayMember = "Reg_Lang"
         repCondition.ValueMember = "English"
         repCondition.HotTrackItems = True
         repCondition.SearchMode = SearchMode.AutoFilter
         repCondition.DropDownRows = 2
         repCondition.NullText = ""
         repCondition.ReadOnly = False
         repCondition.ShowFooter = False
         repCondition.ShowHeader = False

         Dim dtcrteria As New DataTable
         Dim Engcrteria As New DataColumn("English", Type.GetType("System.String"))
         Dim Regcol As New DataColumn("Reg_Lang", Type.GetType("System.String"))
         dtcrteria.Columns.Add(Engcrteria) : dtcrteria.Columns.Add(Regcol)

         Dim drIS As DataRow
         drIS = dtcrteria.NewRow
         drIS(0) = "IS" : drIS(1) = Search_Crit_IS
         dtcrteria.Rows.Add(drIS)

         Dim drCon As DataRow
         drCon = dtcrteria.NewRow
         drCon(0) = "CONTAINS" : drCon(1) = Search_Crit_CONTAINS
         dtcrteria.Rows.Add(drCon)

         Dim drEqualto As DataRow
         drEqualto = dtcrteria.NewRow
         drEqualto(0) = "=" : drEqualto(1) = Search_Crit_Eq
         dtcrteria.Rows.Add(drEqualto)

         Dim drGreaterthan As DataRow
         drGreaterthan = dtcrteria.NewRow
         drGreaterthan(0) = ">" : drGreaterthan(1) = Search_Crit_GT
         dtcrteria.Rows.Add(drGreaterthan)

         Dim drLessthan As DataRow
         drLessthan = dtcrteria.NewRow
         drLessthan(0) = "<" : drLessthan(1) = Search_Crit_LT
         dtcrteria.Rows.Add(drLessthan)

         ' This full five-entry list is the starting list; ShownEditor replaces it with the subset
         ' that fits the focused row's data type.
         repCriteria.DataSource = dtcrteria
         repCriteria.PopulateColumns()
         repCriteria.Columns(0).Visible = False
         repCriteria.DisplayMember = "Reg_Lang"
         repCriteria.ValueMember = "English"
         repCriteria.HotTrackItems = True
         repCriteria.SearchMode = SearchMode.AutoFilter
         repCriteria.NullText = ""
         repCriteria.ReadOnly = False
         repCriteria.ShowFooter = False
         repCriteria.ShowHeader = False
         repCriteria.TextEditStyle = TextEditStyles.DisableTextEditor
         FillCustomFieldsLukups()
      Catch ex As Exception
         WriteLog(ex.ToString)
         If show_error = True Then MsgBox(ex.ToString)
      End Try
   End Sub

   ''' <summary>
   ''' This will Fill all custom fields
   ''' </summary>
   Public Sub FillCustomFieldsLukups()
      Try
         replkupCF.Columns.Clear()
         ' Fields are read in CFORDER, and an Any row with ID "-00" is inserted at the top.
         ' Because ValueMember is CUSTFIELDID, the grid stores the field ID in CFNAME, and the
         ' query builder compares that ID with CUSTFIELDID.
         Dim ds As DataSet = objDB.cmdDataset("SELECT CUSTFIELDID ,CFNAME,CFDATATYPE FROM RTNCUSTOMFIELDS ORDER BY CFORDER")
         Dim rowrec As DataRow = ds.Tables(0).NewRow
         rowrec("CUSTFIELDID") = "-00"
         rowrec("CFNAME") = Search_Any
         rowrec("CFDATATYPE") = ""
         ds.Tables(0).Rows.InsertAt(rowrec, 0)
         replkupCF.DataSource = ds.Tables(0)
         replkupCF.PopulateColumns()
         replkupCF.Columns("CUSTFIELDID").Visible = False
         replkupCF.Columns("CFDATATYPE").Visible = False
         replkupCF.Columns("CFNAME").Caption = ""
         replkupCF.DisplayMember = ds.Tables(0).Columns("CFNAME").ColumnName
         replkupCF.ValueMember = ds.Tables(0).Columns("CUSTFIELDID").ColumnName
         replkupCF.TextEditStyle = TextEditStyles.DisableTextEditor
         replkupCF.HotTrackItems = True
         replkupCF.SearchMode = SearchMode.AutoComplete
         replkupCF.NullText = ""
         replkupCF.ReadOnly = False
         replkupCF.ShowFooter = False
         replkupCF.ShowHeader = False
         ' Index 1 is CFNAME in the populated column order (CUSTFIELDID, CFNAME, CFDATATYPE), so
         ' the drop-down sorts by name.
         replkupCF.SortColumnIndex = 1
      Catch ex As Exception
         WriteLog(ex.ToString)
         If show_error = True Then MsgBox(ex.ToString)
      End Try
   End Sub

   ''' <summary>
   ''' When the criteria changes, the row's current value is checked again against the row's data
   ''' type and criteria. Empty and Any values are skipped.
   ''' </summary>
   Private Sub repCriteria_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles repCriteria.EditValueChanged
      Try
         Dim cfval As String
         cfval = gvCustomFieldsSearch.GetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CUSTFIELDVALUE")
         If Not cfval = Search_Any And Not cfval = "" Then
            validate_CFval(cfval)
         End If
      Catch ex As Exception
         WriteLog(ex.ToString)
         If show_error = True Then MsgBox(ex.ToString)
      End Try
   End Sub

   ''' <summary>
   ''' When a named field is picked, the field's data type is copied into the hidden CFDATATYPE
   ''' column, with STATIC treated as Text. The value is reset to Any so a value chosen for another
   ''' field is not carried over. Picking the Any row ("-00") clears the data type so it is later
   ''' guessed from the value.
   ''' </summary>
   Private Sub replkupCF_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles replkupCF.EditValueChanged
      Try
         Dim replkCF As DevExpress.XtraEditors.LookUpEdit = DirectCast(sender, DevExpress.XtraEditors.LookUpEdit)
         If replkCF.EditValue <> "-00" Then
            Dim displayvalue As String = replkCF.Text.ToString
            If Not displayvalue = "-00" AndAlso Not displayvalue = "" Then
               Dim dataRowView As DataRowView = Me.replkupCF.GetDataSourceRowByKeyValue(replkCF.EditValue)
               strCFID = dataRowView("CUSTFIELDID").ToString
               strDataType = dataRowView("CFDATATYPE").ToString
               If strDataType.ToUpper(Cl_En) = "STATIC" Then
                  strDataType = "Text"
               End If
               gvCustomFieldsSearch.SetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CFDATATYPE", strDataType)
               gvCustomFieldsSearch.SetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CUSTFIELDVALUE", Search_Any)
            End If
         Else
            gvCustomFieldsSearch.SetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CFDATATYPE", "")
         End If
      Catch ex As Exception
         WriteLog(ex.ToString)
         If show_error = True Then MsgBox(ex.ToString)
      End Try
   End Sub

   ''' <summary>
   ''' Each concrete value picked in the value lookup is checked against the row's criteria; Any and
   ''' empty are skipped.
   ''' </summary>
   Private Sub replkupCFVal_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles replkupCFVal.EditValueChanged
      Try
         Dim replkCF As DevExpress.XtraEditors.LookUpEdit = DirectCast(sender, DevExpress.XtraEditors.LookUpEdit)
         If replkCF.EditValue <> Search_Any And replkCF.EditValue <> "" Then
            validate_CFval(replkCF.EditValue)
         End If
      Catch ex As Exception
         WriteLog(ex.ToString)
         If show_error = True Then MsgBox(ex.ToString)
      End Try
   End Sub

   ''' <summary>
   ''' Reports and corrects a criteria that does not fit the row's type. The type is the row's
   ''' CFDATATYPE, or FindDataType's guess for the Any field. DATE or NUMERIC with IS/CONTAINS shows
   ''' RT65 or RT66 and switches to "=". TEXT with =, &gt; or &lt; shows RT67 and switches to "Is",
   ''' which the query builder still matches because it upper-cases the criteria.
   ''' </summary>
   Private Sub validate_CFval(ByVal displayvalue As String)
      Try
         Dim datatype As String
         If (gvCustomFieldsSearch.GetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CFNAME")).ToString.ToUpper(Cl_En) <> "-00" Then
            datatype = (gvCustomFieldsSearch.GetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CFDATATYPE")).ToString.ToUpper(Cl_En)
         Else
            datatype = FindDataType(displayvalue).ToUpper(Cl_En)
         End If
         Dim criteria As String = (gvCustomFieldsSearch.GetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CRITERIA")).ToString.ToUpper(Cl_En)
         If (datatype = "DATE" Or datatype = "NUMERIC") And (criteria = "IS" Or criteria = "CONTAINS") Then
            If datatype = "DATE" Then
               XtraMessageBox.Show(CType(Me, Windows.Forms.IWin32Window), Message("RT65"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf datatype = "NUMERIC" Then
               XtraMessageBox.Show(CType(Me, Windows.Forms.IWin32Window), Message("RT66"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            gvCustomFieldsSearch.SetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CRITERIA", "=")
         ElseIf datatype = "TEXT" And (criteria = "=" Or criteria = ">" Or criteria = "<") Then
            XtraMessageBox.Show(CType(Me, Windows.Forms.IWin32Window), Message("RT67"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
            gvCustomFieldsSearch.SetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CRITERIA", "Is")
         End If
      Catch ex As Exception
         WriteLog(ex.ToString)
         If show_error = True Then MsgBox(ex.ToString)
      End Try
   End Sub

   ''' <summary>
   ''' Keeps strDataType in step with the focused row. When the field column changes, it resets the
   ''' criteria to a default that fits the new type: "=" for DATE and NUMERIC, "IS" for everything
   ''' else. It uses the CFDATATYPE value that replkupCF_EditValueChanged writes.
   ''' </summary>
   Private Sub gvCustomFieldsSearch_CellValueChanged(ByVal sender As System.Object, ByVal e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles gvCustomFieldsSearch.CellValueChanged
      Try
         Dim View As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
         strDataType = gvCustomFieldsSearch.GetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CFDATATYPE").ToString
         If strDataType.ToUpper(Cl_En) = "STATIC" Then
            strDataType = "Text"
         End If
         If e.Column.FieldName.ToUpper(Cl_En) = "CFNAME" Then
            Dim CFCRITERIA As String = (View.GetRowCellValue(View.FocusedRowHandle, "CFDATATYPE")).ToString
            If CFCRITERIA.ToUpper(Cl_En) = "DATE" Or CFCRITERIA.ToUpper(Cl_En) = "NUMERIC" Then   'critria is =
               gvCustomFieldsSearch.SetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CRITERIA", "=")
            Else
               gvCustomFieldsSearch.SetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CRITERIA", "IS")
            End If
         End If
      Catch ex As Exception
         WriteLog(ex.ToString)
         If show_error = True Then MsgBox(ex.ToString)
      End Try
   End Sub

   ''' <summary>
   ''' Shows DATE values as M/D/YYYY with no zero padding. CDate uses the current culture to read
   ''' the stored text. Empty or null values keep their default display text, and so do Any values
   ''' and values of other types.
   ''' </summary>
   Private Sub gvCustomFieldsSearch_CustomColumnDisplayText(ByVal sender As System.Object, ByVal e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs) Handles gvCustomFieldsSearch.CustomColumnDisplayText
      Try
         If e.Column Is gvCustomFieldsSearch.Columns("CUSTFIELDVALUE") And Not e.DisplayText = Search_Any Then
            Dim datatype As String = CType(gvCustomFieldsSearch.GetListSourceRowCellValue(e.ListSourceRowIndex, gvCustomFieldsSearch.Columns("CFDATATYPE")), String)
            Dim dtmCustomdate As Date
            dtmCustomdate = New Date
            If datatype.ToUpper(Cl_En) = "DATE" Then
               If Not IsDBNull(gvCustomFieldsSearch.GetListSourceRowCellValue(e.ListSourceRowIndex, e.Column)) Then
                  If Not gvCustomFieldsSearch.GetListSourceRowCellValue(e.ListSourceRowIndex, e.Column) = "" Then
                     dtmCustomdate = CDate(gvCustomFieldsSearch.GetListSourceRowCellValue(e.ListSourceRowIndex, e.Column))
                  Else
                     Exit Sub
                  End If
               Else
                  Exit Sub
               End If
               e.DisplayText = dtmCustomdate.Month & "/" & dtmCustomdate.Day & "/" & dtmCustomdate.Year
            End If
         End If
      Catch ex As Exception
         WriteLog(ex.ToString)
         If show_error = True Then MsgBox(ex.ToString)
      End Try
   End Sub

   ''' <summary>
   ''' Chooses each cell's editor as it opens. CONDITION cells on rows after the first get the
   ''' AND/OR list, and the first row gets a list with only an empty entry. Value cells get the
   ''' masked date editor for DATE fields; otherwise they get a lookup of the distinct values
   ''' already stored for that field ID in RTNRECORDCFVALUES.
   ''' </summary>
   Private Sub gvCustomFieldsSearch_CustomRowCellEditForEditing(ByVal sender As System.Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles gvCustomFieldsSearch.CustomRowCellEditForEditing
      Try
         Dim gridView As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
         If gridView.FocusedColumn.FieldName = "CONDITION" Then
            Dim dtLang As New DataTable
            Dim dccolEng As New DataColumn("English", Type.GetType("System.String"))
            Dim dccolReg As New DataColumn("Reg_Lang", Type.GetType("System.String"))
            dtLang.Columns.Add(dccolEng) : dtLang.Columns.Add(dccolReg)
            If e.RowHandle <> 0 Then
               repCondition.TextEditStyle = TextEditStyles.DisableTextEditor
               Dim drEng As DataRow
               drEng = dtLang.NewRow
               drEng(0) = "AND" : drEng(1) = Search_Cond_AND
               dtLang.Rows.Add(drEng)
               Dim drEng1 As DataRow
               drEng1 = dtLang.NewRow
               drEng1(0) = "OR" : drEng1(1) = Search_Cond_OR
               dtLang.Rows.Add(drEng1)
               dtLang.AcceptChanges()
               repCondition.DataSource = dtLang
               repCondition.PopulateColumns()
               repCondition.Columns(0).Visible = False
               repCondition.DisplayMember = "Reg_Lang"
               repCondition.ValueMember = "English"
               repCondition.HotTrackItems = True
               repCondition.SearchMode = SearchMode.AutoFilter
               repCondition.DropDownRows = 2
               repCondition.NullText = ""
               repCondition.ReadOnly = False
               repCondition.ShowFooter = False
               repCondition.ShowHeader = False
               e.RepositoryItem = repCondition
            Else
               Dim drEng As DataRow
               drEng = dtLang.NewRow
               drEng(0) = "" : drEng(1) = ""
               dtLang.Rows.Add(drEng)
               dtLang.AcceptChanges()
               repCondition.DataSource = dtLang
               repCondition.PopulateColumns()
               repCondition.Columns(0).Visible = False
               repCondition.DisplayMember = "Reg_Lang"
               repCondition.ValueMember = "English"
               repCondition.HotTrackItems = True
               repCondition.SearchMode = SearchMode.AutoFilter
               repCondition.NullText = ""
               repCondition.ReadOnly = False
               repCondition.ShowFooter = False
               repCondition.ShowHeader = False
               e.RepositoryItem = repCondition
            End If
         End If

         If gridView.FocusedColumn.FieldName = "CUSTFIELDVALUE" Then
            Dim FieldName As String = gridView.GetRowCellValue(gridView.FocusedRowHandle, "CFNAME")
            Dim dtrgDT As String = (gridView.GetRowCellValue(e.RowHandle, "CFDATATYPE")).ToString
            ' FieldName is the CUSTFIELDID stored in the CFNAME cell, since replkupCF stores IDs.
            If Not FieldName = "-00" Or Not FieldName = "" Then
               If dtrgDT.ToUpper(Cl_En) = "DATE" Then
                  repdateedit.Mask.Culture = New System.Globalization.CultureInfo("en-US")
                  repdateedit.Mask.EditMask = "MM/dd/yyyy"
                  repdateedit.EditMask = "d"
                  repdateedit.Mask.UseMaskAsDisplayFormat = True
                  repdateedit.CharacterCasing = Windows.Forms.CharacterCasing.Upper
                  e.RepositoryItem = repdateedit
               Else
                  strCFID = gridView.GetRowCellValue(gridView.FocusedRowHandle, "CUSTFIELDID")
                  Dim ds4 As New DataSet
                  objDB.cmdDataset("SELECT DISTINCT(CUSTFIELDVALUE),CUSTFIELDVALUE CFVAL FROM RTNRECORDCFVALUES WHERE CUSTFIELDID ='" & FieldName.Trim.Replace("'", "''") & "' UNION SELECT DISTINCT(CUSTFIELDVALUE),CUSTFIELDVALUE CFVAL FROM RTNRECORDCFVALUES WHERE CUSTFIELDID ='" & FieldName.Trim.Replace("'", "''") & "' ORDER BY CUSTFIELDVALUE", ds4, "CFVAL1")

                  ' Any is inserted at the top. A current value that is not among the stored
                  ' values is inserted second, so the lookup can still find and show it.
                  Dim rowrec As DataRow = ds4.Tables(0).NewRow
                  rowrec("CFVAL") = Search_Any
                  rowrec("CUSTFIELDVALUE") = Search_Any
                  ds4.Tables("CFVAL1").Rows.InsertAt(rowrec, 0)
                  Dim valcusf As String = gvCustomFieldsSearch.GetRowCellValue(e.RowHandle, e.Column)
                  If valcusf <> Search_Any Then
                     If ds4.Tables("CFVAL1").Select("CFVAL='" & valcusf.Replace("'", "''") & "'").Count = 0 Then
                        Dim newrowcusv As DataRow = ds4.Tables(0).NewRow
                        newrowcusv("CFVAL") = valcusf
                        newrowcusv("CUSTFIELDVALUE") = valcusf
                        ds4.Tables("CFVAL1").Rows.InsertAt(newrowcusv, 1)
                     End If
                  End If
                  ds4.Tables("CFVAL1").AcceptChanges()
                  Me.replkupCFVal.DataSource = Nothing
                  Me.replkupCFVal.DataSource = ds4.Tables("CFVAL1")
                  replkupCFVal.PopulateColumns()
                  replkupCFVal.Columns("CFVAL").Visible = False
                  replkupCFVal.Columns("CUSTFIELDVALUE").Caption = CF_Value
                  Me.replkupCFVal.ValueMember = ds4.Tables(0).Columns("CFVAL").ColumnName
                  Me.replkupCFVal.DisplayMember = ds4.Tables(0).Columns("CUSTFIELDVALUE").ColumnName
                  ' A Standard text style lets the user type a value that is not in the list;
                  ' replkupCFVal_ProcessNewValue then adds it to the list.
                  Me.replkupCFVal.TextEditStyle = TextEditStyles.Standard
                  Me.replkupCFVal.ImmediatePopup = False
                  Me.replkupCFVal.AutoHeight = False
                  Me.replkupCFVal.CaseSensitiveSearch = False
                  Me.replkupCFVal.HotTrackItems = True
                  Me.replkupCFVal.NullText = ""
                  Me.replkupCFVal.SearchMode = SearchMode.AutoComplete
                  Me.replkupCFVal.ReadOnly = False
                  Me.replkupCFVal.ShowFooter = False
                  Me.replkupCFVal.ShowHeader = False
                  Me.replkupCFVal.SortColumnIndex = 1
                  e.RepositoryItem = replkupCFVal
               End If
            Else
               gvCustomFieldsSearch.SetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CFDATATYPE", "")
            End If
         End If
      Catch ex As Exception
         WriteLog(ex.ToString)
         If show_error = True Then MsgBox(ex.ToString)
      End Try
   End Sub

   ''' <summary>
   ''' Blocks editing of the first row's CONDITION, since there is no earlier condition for it to
   ''' join to.
   ''' </summary>
   Private Sub gvCustomFieldsSearch_ShowingEditor(ByVal sender As System.Object, ByVal e As CancelEventArgs) Handles gvCustomFieldsSearch.ShowingEditor
      Try
         Dim cfview As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
         If cfview.FocusedColumn.FieldName = "CONDITION" And cfview.FocusedRowHandle = 0 Then
            e.Cancel = True
         End If
      Catch ex As Exception
         WriteLog(ex.ToString)
         If show_error = True Then MsgBox(ex.ToString)
      End Try
   End Sub

   ''' <summary>
   ''' Refreshes editor lists when an editor opens. The field editor is reloaded from
   ''' RTNCUSTOMFIELDS, sorted by name, with the Any row on top. The criteria editor offers
   ''' IS/CONTAINS for TEXT, =, &gt;, &lt; for NUMERIC and DATE, and all five when the type is
   ''' empty. An empty type is what the Any field has, whose type is only guessed from its value
   ''' later.
   ''' </summary>
   Private Sub gvCustomFieldsSearch_ShownEditor(ByVal sender As System.Object, ByVal e As EventArgs) Handles gvCustomFieldsSearch.ShownEditor
      Try
         Dim tmpView As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
         If tmpView.FocusedColumn.FieldName = "CFNAME" AndAlso TypeOf tmpView.ActiveEditor Is DevExpress.XtraEditors.LookUpEdit Then
            Dim editor As DevExpress.XtraEditors.LookUpEdit = DirectCast(tmpView.ActiveEditor, DevExpress.XtraEditors.LookUpEdit)
            Dim ds4 As DataSet = objDB.cmdDataset("SELECT  CF.CUSTFIELDID, CF.CFNAME, CF.CFDATATYPE " & " FROM RTNCUSTOMFIELDS CF ORDER BY CF.CFNAME")
            Dim rowrec As DataRow = ds4.Tables(0).NewRow
            rowrec("CUSTFIELDID") = "-00"
            rowrec("CFNAME") = Search_Any
            rowrec("CFDATATYPE") = ""
            ds4.Tables(0).Rows.InsertAt(rowrec, 0)
            editor.Properties.DataSource = Nothing
            editor.Properties.DataSource = ds4.Tables(0)
            editor.Properties.PopulateColumns()
            editor.Properties.Columns("CUSTFIELDID").Visible = False
            editor.Properties.Columns("CFDATATYPE").Visible = False
            editor.Properties.Columns("CFNAME").Caption = ""
            editor.Properties.DisplayMember = ds4.Tables(0).Columns("CFNAME").ColumnName
            editor.Properties.ValueMember = ds4.Tables(0).Columns("CUSTFIELDID").ColumnName
         ElseIf tmpView.FocusedColumn.FieldName = "CRITERIA" AndAlso TypeOf tmpView.ActiveEditor Is DevExpress.XtraEditors.LookUpEdit Then
            Dim editor As DevExpress.XtraEditors.LookUpEdit = DirectCast(tmpView.ActiveEditor, DevExpress.XtraEditors.LookUpEdit)
            strDataType = tmpView.GetRowCellValue(tmpView.FocusedRowHandle, "CFDATATYPE").ToString
            If strDataType.ToUpper(Cl_En) = "STATIC" Then
               strDataType = "Text"
            End If
            Dim dtcrteria As New DataTable
            Dim Engcrteria As New DataColumn("English", Type.GetType("System.String"))
            Dim Regcol As New DataColumn("Reg_Lang", Type.GetType("System.String"))
            dtcrteria.Columns.Add(Engcrteria) : dtcrteria.Columns.Add(Regcol)
            ' Writes the normalized type back, so a STATIC field is stored as Text before the
            ' query builder reads it.
            gvCustomFieldsSearch.SetRowCellValue(gvCustomFieldsSearch.FocusedRowHandle, "CFDATATYPE", strDataType)
            If strDataType.ToUpper(Cl_En) = "TEXT" Then
               editor.Properties.Columns.Clear()
               Dim drIS As DataRow
               drIS = dtcrteria.NewRow
               drIS(0) = "IS" : drIS(1) = Search_Crit_IS
               dtcrteria.Rows.Add(drIS)

               Dim drCon As DataRow
               drCon = dtcrteria.NewRow
               drCon(0) = "CONTAINS" : drCon(1) = Search_Crit_CONTAINS
               dtcrteria.Rows.Add(drCon)


               dtcrteria.AcceptChanges()
               editor.Properties.DataSource = dtcrteria
               editor.Properties.PopulateColumns()
               editor.Properties.Columns(0).Visible = False
               editor.Properties.DisplayMember = "Reg_Lang"
               editor.Properties.ValueMember = "English"
            ElseIf strDataType.ToUpper(Cl_En) = "NUMERIC" Or strDataType.ToUpper(Cl_En) = "DATE" Then
               editor.Properties.Columns.Clear()

               Dim drEqualto As DataRow
               drEqualto = dtcrteria.NewRow
               drEqualto(0) = "=" : drEqualto(1) = Search_Crit_Eq
               dtcrteria.Rows.Add(drEqualto)

               Dim drGreaterthan As DataRow
               drGreaterthan = dtcrteria.NewRow
               drGreaterthan(0) = ">" : drGreaterthan(1) = Search_Crit_GT
               dtcrteria.Rows.Add(drGreaterthan)

               Dim drLessthan As DataRow
               drLessthan = dtcrteria.NewRow
               drLessthan(0) = "<" : drLessthan(1) = Search_Crit_LT
               dtcrteria.Rows.Add(drLessthan)


               editor.Properties.DataSource = dtcrteria
               editor.Properties.PopulateColumns()
               editor.Properties.Columns(0).Visible = False
               editor.Properties.DisplayMember = "Reg_Lang"
               editor.Properties.ValueMember = "English"
            Else
               editor.Properties.Columns.Clear()
               Dim drIS As DataRow
               drIS = dtcrteria.NewRow
               drIS(0) = "IS" : drIS(1) = Search_Crit_IS
               dtcrteria.Rows.Add(drIS)
               Dim drCon As DataRow
               drCon = dtcrteria.NewRow
               drCon(0) = "CONTAINS" : drCon(1) = Search_Crit_CONTAINS
               dtcrteria.Rows.Add(drCon)
               Dim drGreaterthan As DataRow
               drGreaterthan = dtcrteria.NewRow
               drGreaterthan(0) = ">" : drGreaterthan(1) = Search_Crit_GT
               dtcrteria.Rows.Add(drGreaterthan)

               Dim drLessthan As DataRow
               drLessthan = dtcrteria.NewRow
               drLessthan(0) = "<" : drLessthan(1) = Search_Crit_LT
               dtcrteria.Rows.Add(drLessthan)
               Dim drEqualto As DataRow
               drEqualto = dtcrteria.NewRow
               drEqualto(0) = "=" : drEqualto(1) = Search_Crit_Eq
               dtcrteria.Rows.Add(drEqualto)
               dtcrteria.AcceptChanges()
               editor.Properties.DataSource = dtcrteria
               editor.Properties.PopulateColumns()
               editor.Properties.Columns(0).Visible = False
               editor.Properties.DisplayMember = "Reg_Lang"
               editor.Properties.ValueMember = "English"
            End If

         End If
      Catch ex As Exception
         WriteLog(ex.ToString)
         If show_error = True Then MsgBox(ex.ToString)
      End Try
   End Sub

   ''' <summary>
   ''' Adds a typed value that is not yet in the list to the lookup's table, filling both columns
   ''' with the typed text. Setting Handled tells the editor the new value is accepted. The value is
   ''' then checked against the row's criteria.
   ''' </summary>
   Private Sub replkupCFVal_ProcessNewValue(ByVal sender As Object, ByVal e As ProcessNewValueEventArgs) Handles replkupCFVal.ProcessNewValue
      Try
         Dim combo As DevExpress.XtraEditors.LookUpEdit = DirectCast(sender, DevExpress.XtraEditors.LookUpEdit)
         If e.DisplayValue <> Search_Any And e.DisplayValue <> "" Then
            If combo.Properties.GetDataSourceRowByDisplayValue(e.DisplayValue) Is Nothing Then

               Dim dt As DataTable = DirectCast(combo.Properties.DataSource, DataTable)
               Dim row As DataRow = dt.NewRow()
               row(0) = e.DisplayValue
               row(1) = e.DisplayValue
               dt.Rows.Add(row)
               e.Handled = True
               validate_CFval(CType(e.DisplayValue, String))
            End If
         End If
      Catch ex As Exception
         WriteLog(ex.ToString)
         If show_error = True Then MsgBox(ex.ToString)
      End Try
   End Sub
   ''' <summary>
   ''' Opens the record-series picker. On OK it replaces dtCollSeries and shows the selected names,
   ''' joined by commas, in txtRecSeries and its tooltip. Names are put in front of the text one at
   ''' a time, so rows X then Y give "Y,X," and the trailing comma is cut off. With no rows, the
   ''' text box keeps its earlier contents.
   ''' </summary>
   Private Sub cmdRecSerSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRecSerSelect.Click
      Try
         Using frmRS As New frmRTNRecordSeriesSelect
         If frmRS.ShowDialog() = Windows.Forms.DialogResult.OK Then
            dtCollSeries = frmRS.getCollRecordSeries
            Dim strrecname, strrecid As String
            For cntrow = 0 To dtCollSeries.Rows.Count - 1
               strrecname = dtCollSeries.Rows(cntrow).Item("RECNAME") & "," & strrecname
               strrecid = dtCollSeries.Rows(cntrow).Item("RECID") & "," & strrecid
            Next
            If Not strrecname Is Nothing Then
               txtRecSeries.Text = strrecname.Substring(0, strrecname.Length - 1)
               txtRecSeries.ToolTip = strrecname.Substring(0, strrecname.Length - 1)
            End If
         End If
         End Using
      Catch ex As Exception
         WriteLog(ex.ToString)
         If show_error = True Then
            MsgBox(ex.ToString)
         End If
      End Try
   End Sub
#End Region
End Class
