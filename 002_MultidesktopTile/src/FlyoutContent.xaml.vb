' Rebuilds a flyout that lists the windows of four desktops, one Dragbutton per window. Sidebar
' must be set before Update runs.
Imports System.Windows.Controls

Partial Public Class FlyoutContent
    Public Sidebar As SidebarContent
    Public Sub New()
        ' Dieser Aufruf ist für Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    ''' <summary>
    ''' Each panel is cleared before it is refilled, so repeated calls add no duplicates. Panel i
    ''' always pairs with Sidebar.Desktop(i).
    ''' </summary>
    Public Sub Update()
        Dim StackPanels As New ObjectModel.Collection(Of StackPanel)
        StackPanels.Add(StackDesktop1)
        StackPanels.Add(StackDesktop2)
        StackPanels.Add(StackDesktop3)
        StackPanels.Add(StackDesktop4)
        For i = 0 To 3
            StackPanels(i).Children.Clear()
            For Each Window In Sidebar.Desktop(i)
                ' Passing i tells the button which desktop it is on.
                StackPanels(i).Children.Add(New Dragbutton(Window, Sidebar, i))
            Next
        Next
    End Sub
End Class
