' Builds a new Main on each Load and returns the control it prepares.
Imports System.Windows.Controls

Public Class BaseTile
    Inherits TileLib.BaseTile

    Private Content As Main

    Public Overrides Function Load() As UserControl
        Content = New Main()
        Return Content.Load()
    End Function

End Class
