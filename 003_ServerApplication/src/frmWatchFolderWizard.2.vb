Partial Public Class frmWatchFolderWizard

    ''' <summary>
    ''' Loads watch folder strwfid for editing, the reverse of btnFinish_Click: name, path, options,
    ''' interval, description, destination folder and owner, the index values into the property grid
    ''' and the allowed users/groups into the assigned list (taken out of the lists they came from).
    ''' Runs after SetPropertyGrid and FillUserGropup.
    ''' </summary>
    Private Sub FillWatchFolderData()
        Try
            Dim dtWF As DataTable = WatchFolderTable("SELECT W.*, DBO.NAMEPATH(W.LOCATION,'X') AS LOCATIONPATH FROM WATCHFOLDER W WHERE W.WFID = @WFID")
            If dtWF.Rows.Count = 0 Then Exit Sub
            Dim row As DataRow = dtWF.Rows(0)
            txtName.Text = row("FOLDERNAME").ToString
            txtwatchfolderpath.Text = row("FOLDERPATH").ToString
            chkIncludeSubFolder.Checked = CBool(row("INCLUDESUBFOL"))
            chkOrgDate.Checked = CBool(row("KEEPORIGINALDATE"))
            If CBool(row("KEEPORIGINALOBJ")) Then
                rbtnWFOption.SelectedIndex = 0
            ElseIf CBool(row("DELETEFROMSOURCE")) Then
                rbtnWFOption.SelectedIndex = 2
            Else
                rbtnWFOption.SelectedIndex = 1
            End If
            If Not IsDBNull(row("LASTMODIFYDATETIME")) Then dtLastModfyDate = CDate(row("LASTMODIFYDATETIME"))
            If Not IsDBNull(row("CHECKMINUTES")) Then spnMinutes.EditValue = row("CHECKMINUTES")
            txtFileDesc.Text = row("DESCRIPTION").ToString
            If IsDBNull(row("LOCATION")) Then
                RbtnDestOpt.SelectedIndex = 0
            Else
                RbtnDestOpt.SelectedIndex = 1
                txtLocation.Text = row("LOCATIONPATH").ToString
                txtLocation.Tag = row("LOCATION").ToString.Trim
                If Not IsDBNull(row("IMPORTOWNER")) Then LkpUsers.EditValue = row("IMPORTOWNER").ToString.Trim
                cmdBrowse.Enabled = True
            End If

            For Each prop As DataRow In WatchFolderTable("SELECT P.PROPERTYID, P.PROPERTYNAME, P.DATATYPE, W.PROPERTYVALUE FROM WATCHFOLDERPROPERTY W JOIN PROPERTIES P ON P.PROPERTYID = W.PROPERTYID WHERE W.WFID = @WFID ORDER BY P.PROPERTYNAME").Rows
                dsProperty.Tables(0).Rows.Add(prop("PROPERTYID"), prop("PROPERTYNAME"), prop("DATATYPE"), prop("PROPERTYVALUE"))
            Next

            Dim dtAssuser As New DataTable("ASSUSER")
            dtAssuser.Columns.Add("USERID")
            dtAssuser.Columns.Add("USERNAME")
            dtAssuser.Columns.Add("TYPE")
            dtAssuser.PrimaryKey = New DataColumn() {dtAssuser.Columns(0)}
            If Not dsUser.Tables.Contains("ASSUSER") Then dsUser.Tables.Add(dtAssuser)
            For Each sec As DataRow In WatchFolderTable("SELECT USERID FROM WATCHFOLDERSECURITY WHERE WFID = @WFID").Rows
                Dim id As String = sec("USERID").ToString.Trim
                For Each source As String In New String() {"USER", "GROUPMASTER"}
                    Dim found() As DataRow = dsUser.Tables(source).Select(dsUser.Tables(source).Columns(0).ColumnName & " = '" & id.Replace("'", "''") & "'")
                    If found.Length > 0 Then
                        dsUser.Tables("ASSUSER").Rows.Add(id, found(0)(1), If(source = "USER", "USER", "GROUP"))
                        found(0).Delete()
                        dsUser.Tables(source).AcceptChanges()
                    End If
                Next
            Next
            lstAssignUser.DataSource = dsUser.Tables("ASSUSER").DefaultView
            lstAssignUser.DisplayMember = dsUser.Tables("ASSUSER").Columns(1).Caption
            lstAssignUser.ValueMember = dsUser.Tables("ASSUSER").Columns(0).Caption
            blneditpath = False
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>Runs a query of this watch folder (parameter @WFID = strwfid) on objDB's connection.</summary>
    Private Function WatchFolderTable(ByVal sql As String) As DataTable
        Return objDB.cmdDataTable(sql, New ArrayList From {"WFID"}, New ArrayList From {CInt(strwfid)})
    End Function

End Class
