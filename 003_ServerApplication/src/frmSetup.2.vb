' Setup form with a constructor that builds its designer controls and four Boolean flags that all
' start False.
Partial Public Class frmSetup
    Inherits DevExpress.XtraEditors.XtraForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Private blnFileStreamExist As Boolean = False
    Private blnNotEmptyDb As Boolean = False
    Private blnVerify As Boolean = False
    Private blnUserInfo As Boolean = False

End Class
