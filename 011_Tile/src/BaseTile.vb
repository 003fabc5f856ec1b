' Connects the host's tile base class to the Main control: Load creates and returns it, Unload
' lets it save settings, and ShowOptions hands over its options panel before showing it.
Imports System.Windows.Controls
Imports TileLib
Public Class BaseTile
    Inherits TileLib.BaseTile
    Dim Content As Main
    Public Overrides Function Load() As UserControl
        Content = New Main()
        Return Content.Load
    End Function
    Public Overrides Sub Unload()
        MyBase.Unload()
        Content.UnLoad()
    End Sub
    Public Overrides Sub ShowOptions()
        OptionsContent = Content.GetOptions
        MyBase.ShowOptions()
    End Sub
End Class
