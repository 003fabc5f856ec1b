' Supplies a tile that has a flyout by setting the base flag and exposing one sidebar view plus
' that view's own flyout element.
Imports Applications.Sidebar

Public Class Tile
    Inherits BaseTile

    Private flyout As New FlyoutContent
    Private sidebarTile As New SidebarContent

    Sub New()
        MyBase.hasFlyout = True
    End Sub

    Public Overrides ReadOnly Property FlyoutContent As System.Windows.FrameworkElement
        Get
            ' Taken from the sidebar instance itself, so both contents come from one object.
            Return sidebarTile.FlyOut
        End Get

    End Property

    Public Overrides ReadOnly Property SidebarContent As System.Windows.FrameworkElement
        Get
            Return sidebarTile
        End Get
    End Property
End Class
