' Supplies a skin-based tab view info whose client area is resized by the skin pane's content
' margins, plus a registrator that returns this view info for any tab control built with it.
Imports DevExpress.Skins
Imports DevExpress.XtraTab
Imports DevExpress.XtraTab.ViewInfo
Imports DevExpress.XtraTab.Painting
Friend Class CustomSkinTabControlViewInfo
    Inherits SkinTabControlViewInfo

    Public Sub New(ByVal tabControl As IXtraTab)
        MyBase.New(tabControl)
    End Sub

    Protected Overrides Function CalcClientBounds(ByVal g As Graphics, ByVal bounds As Rectangle) As Rectangle
        Dim clientBounds As Rectangle = MyBase.CalcClientBounds(g, bounds)
        ' Width grows by the right margin minus the left margin: with Left 2 and Right 5 it grows
        ' by 3, equal margins leave it unchanged, and a larger left margin shrinks it.
        clientBounds.Width += SkinPane.ContentMargins.Right - SkinPane.ContentMargins.Left
        clientBounds.Height += SkinPane.ContentMargins.Bottom - SkinPane.ContentMargins.Top
        Return clientBounds
    End Function
End Class

Friend Class CustomSkinViewInfoRegistrator
    Inherits DevExpress.XtraTab.Registrator.SkinViewInfoRegistrator

    Public Sub New()
        MyBase.New()
    End Sub


    Public Overrides Function CreateViewInfo(ByVal tabControl As IXtraTab) As BaseTabControlViewInfo
        Return New CustomSkinTabControlViewInfo(tabControl)
    End Function
End Class
