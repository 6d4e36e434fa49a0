' Shows a dialog where the user picks a profile and, in index-based mode, one of that profile's
' DATE properties, then checks the choice before handing it back through public fields. Load fills
' the profile lookup from the PROFILE table. Each profile change reloads the property lookup with
' that profile's date properties and enables it only in index-based mode. OK rejects an empty
' profile, a missing property in index-based mode, a profile already in the caller's assigned
' list, or one counted in another record series. Only then are the public fields set and the
' result set to OK.
Imports DevExpress.XtraEditors
Imports DVCommon

Public Class frmRTNProfileIndexes
	Public ProfileID As String = ""
    Public ProfileName As String = ""
    Public PropertyID As String = ""
	Public PropertyName As String = ""

    ''' <summary>
    ''' When non-empty, IsSeriesAssign leaves out rows with this SERIESID, so the series being
    ''' edited is not counted against itself.
    ''' </summary>
    Public SeriesID As String = ""
    ''' <summary>
    ''' Set only by the two-argument constructor and tested in btnOK_Click with a substring Contains
    ''' against the chosen profile ID.
    ''' </summary>
    Private assingedProfilesList As String
    ''' <summary>
    ''' Left at IndexedBased (0) when the parameterless constructor is used.
    ''' </summary>
    Private autoRetentionModeVal As AutoRetentionMode

    ''' <summary>
    ''' IndexedBased requires a date property to be chosen; DocCreatedDate hides the property picker
    ''' and skips that check.
    ''' </summary>
    Enum AutoRetentionMode
        IndexedBased = 0
        DocCreatedDate = 1
    End Enum

    Public Sub New()
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
    End Sub

    Public Sub New(ByVal assingedProfiles As String, ByVal retentionMode As AutoRetentionMode)
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        assingedProfilesList = assingedProfiles
        autoRetentionModeVal = retentionMode
    End Sub

    Private Sub frmRTNProfileIndexes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Text = DVCommon.strDVTitleClient + " - " + My.Resources.SelectProfile
            Me.Icon = My.Resources.Retention_AppIcon
            ' Both lookups start blank, and the property lookup stays disabled until a profile is
            ' chosen.
            Me.lkpProflie.EditValue = ""
            Me.lkpProperty.EditValue = ""
            Me.lkpProperty.Enabled = False
            FillProfiles()

            ' In DocCreatedDate mode the property row is hidden, and the panel and form shrink so
            ' no empty space is left.
            If autoRetentionModeVal = AutoRetentionMode.DocCreatedDate Then
                lblProperty.Visible = False
                lkpProperty.Visible = False
                pnlProfile.Size = New Size(250, 55)
                Me.Size = New Size(291, 148)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub FillProfiles()
        Try
            Dim dtProfile As New DataTable
            dtProfile = objDB.cmdDataTable("SELECT PROFILEID, PROFILENAME FROM PROFILE")

            lkpProflie.Properties.Columns.Clear()
            lkpProflie.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo("PROFILEID"))
            lkpProflie.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo("PROFILENAME"))
            lkpProflie.Properties.DataSource = dtProfile
            lkpProflie.Properties.DisplayMember = "PROFILENAME"
            lkpProflie.Properties.ValueMember = "PROFILEID"
            lkpProflie.Properties.ShowHeader = False
            lkpProflie.Properties.Columns("PROFILEID").Visible = False
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

	Private Sub lkpProflie_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lkpProflie.EditValueChanged
		Try

            ' The property lookup is enabled only in index-based mode with a profile chosen;
            ' otherwise it stays disabled.
            If autoRetentionModeVal = AutoRetentionMode.IndexedBased AndAlso Me.lkpProflie.EditValue <> "" Then
                Me.lkpProperty.Enabled = True
            Else
                Me.lkpProperty.Enabled = False
            End If

            Dim dtProperty As New DataTable
            ' Lists only DATE-typed properties linked to the chosen profile. Single quotes are
            ' doubled so the ID stays inside one SQL literal. The list reloads in both modes.
            dtProperty = objDB.cmdDataTable("SELECT PR.PROPERTYID, PR.PROPERTYNAME FROM PROPERTIES PR INNER JOIN PROFILEPROPERTIES PP ON PP.PROPERTYID = PR.PROPERTYID WHERE PP.PROFILEID = '" + Replace(CStr(Me.lkpProflie.EditValue), "'", "''") + "' AND PR.DATATYPE = 'DATE'")
            Me.lkpProperty.Properties.Columns.Clear()
            Me.lkpProperty.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo("PROPERTYID"))
            Me.lkpProperty.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo("PROPERTYNAME"))
            Me.lkpProperty.Properties.DataSource = dtProperty
            Me.lkpProperty.Properties.DisplayMember = "PROPERTYNAME"
            Me.lkpProperty.Properties.ValueMember = "PROPERTYID"
            Me.lkpProperty.Properties.ShowHeader = False
            Me.lkpProperty.Properties.Columns("PROPERTYID").Visible = False

		Catch ex As Exception
			WriteLog(ex.ToString())
			If show_error Then
				XtraMessageBox.Show(ex.ToString)
			End If
		End Try
	End Sub

	Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
		Try

			' The displayed Text is tested, so an unmatched or cleared selection counts as empty.
			If Me.lkpProflie.Text = "" Then
				XtraMessageBox.Show(Me, Message("RT71"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
				Me.lkpProflie.Focus()
				Exit Sub
			End If


            If autoRetentionModeVal = AutoRetentionMode.IndexedBased Then
                If Me.lkpProperty.Text = "" Then
                    XtraMessageBox.Show(Me, Message("RT72"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.lkpProperty.Focus()
                    Exit Sub
                End If
            End If

			' This is a substring test, so the ID is rejected wherever it occurs inside the
			' assigned list text.
			If assingedProfilesList.Contains(Me.lkpProflie.EditValue) Then
                XtraMessageBox.Show(Me, Message("RT73"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.lkpProflie.Focus()
				Exit Sub
			End If

            ' Any positive count means another series already uses this profile, so the selection
            ' is refused.
            If Me.IsSeriesAssign(Me.lkpProflie.EditValue, Me.lkpProperty.EditValue) > 0 Then
                XtraMessageBox.Show(Me, Message("RT74"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.lkpProflie.Focus()
                Exit Sub
            End If

			' The public fields are written only after every check passes. Setting DialogResult
			' closes a modally shown form.
			Me.ProfileID = Me.lkpProflie.EditValue
			Me.ProfileName = Me.lkpProflie.Text
			Me.PropertyID = Me.lkpProperty.EditValue
			Me.PropertyName = Me.lkpProperty.Text
			Me.DialogResult = DialogResult.OK

		Catch ex As Exception
			WriteLog(ex.ToString())
			If show_error Then
				XtraMessageBox.Show(ex.ToString)
			End If
		End Try
	End Sub

	''' <summary>
	''' Counts RTNRECORDSERIES rows whose PROFILEID contains profID anywhere, through LIKE with
	''' wildcards on both sides, excluding the current series when SeriesID is set.
	''' </summary>
	Private Function IsSeriesAssign(ByVal profID As String, ByVal prId As String) As Integer
        Try
            If Me.SeriesID <> "" Then
                Return objDB.cmdExecuteScalar("SELECT COUNT(*) FROM RTNRECORDSERIES WHERE PROFILEID LIKE '%" + Replace(profID, "'", "''") + "%' AND SERIESID <> '" + Replace(Me.SeriesID, "'", "''") + "'", False)
            Else
                Return objDB.cmdExecuteScalar("SELECT COUNT(*) FROM RTNRECORDSERIES WHERE PROFILEID LIKE '%" + Replace(profID, "'", "''") + "%'", False)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

	''' <summary>
	''' Leaves the public fields untouched, so the caller keeps their prior values.
	''' </summary>
	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		Me.DialogResult = DialogResult.Cancel
	End Sub
End Class
