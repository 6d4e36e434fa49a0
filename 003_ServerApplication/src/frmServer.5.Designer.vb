Partial Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents gcExport As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cmdArchive As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents rbtnArchive As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents lblArchive As System.Windows.Forms.Label
    Friend WithEvents tpUsers As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents tcUsers As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents tpADUsers As DevExpress.XtraTab.XtraTabPage
    Public WithEvents tpAllUsers As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents cmdAddUser As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdEditUser As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdDeleteUser As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tcProfileProperty As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents cmdAddProf As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdEditProf As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdDeleteProf As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gdProfile As DevExpress.XtraGrid.GridControl
    Friend WithEvents XtraTabPage3 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents cmdAddProp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdEditProp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdDelProp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gdProperty As DevExpress.XtraGrid.GridControl
    Friend WithEvents tpClient As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents gpUser As DevExpress.XtraEditors.GroupControl
    Friend WithEvents gdUserList As DevExpress.XtraGrid.GridControl
    Friend WithEvents tpLicence As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents cmdActivate As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents grpLicenceinfo As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents lblInUse As System.Windows.Forms.Label
    Friend WithEvents lblTotalUser As System.Windows.Forms.Label
    Friend WithEvents lbllicenseTo As System.Windows.Forms.Label
    Friend WithEvents lblLicenseKey As System.Windows.Forms.Label
    Friend WithEvents lblDays As System.Windows.Forms.Label
    Friend WithEvents lblDaysRemaing As System.Windows.Forms.Label
    Friend WithEvents gvProfile As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gvProperty As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gvUserList As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents tpOthers As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents btnDelete As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GrpService As DevExpress.XtraEditors.GroupControl
    Friend WithEvents tpProfile As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents lblkey As System.Windows.Forms.Label
    Friend WithEvents popHelp As DevExpress.XtraBars.BarButtonItem
End Class
