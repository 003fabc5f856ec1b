' A WPF control that stands for one window in the flyout, showing its process name and icon. Four
' buttons ask the shared SidebarContent to move that window from the desktop the control was built
' for to one of four target desktops. The constructor stores the window, sidebar and source
' desktop, and each click passes them unchanged to SendWindowTo.
Imports System.Windows.Controls

Partial Public Class Dragbutton
    Public WindowInformation As WindowInformation
    Public Sidetile As SidebarContent
    Public AppDesk As Integer
    Public Sub New(ByVal AboutHisWindow As WindowInformation, ByVal Tile As SidebarContent, ByVal CurrentDesktop As Integer)
        ' Dieser Aufruf ist für Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.WindowInformation = AboutHisWindow
        Sidetile = Tile
        ' AppDesk is the zero-based source desktop (FlyoutContent passes its loop index) and is
        ' the second argument of every SendWindowTo call.
        AppDesk = CurrentDesktop
    End Sub

    Private Sub Dragbutton_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        lblTitle.Content = WindowInformation.ProcessName
        imgIcon.Source = WindowInformation.Icon
    End Sub

    ''' <summary>
    ''' Buttons 1 to 4 map to zero-based target indexes 0 to 3, so cmdSendTo3 sends the window to
    ''' index 2.
    ''' </summary>
    Private Sub cmdSendTo1_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdSendTo1.Click
        Sidetile.SendWindowTo(WindowInformation, AppDesk, 0)
    End Sub

    Private Sub cmdSendTo2_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdSendTo2.Click
        Sidetile.SendWindowTo(WindowInformation, AppDesk, 1)
    End Sub

    Private Sub cmdSendTo3_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdSendTo3.Click
        Sidetile.SendWindowTo(WindowInformation, AppDesk, 2)
    End Sub

    Private Sub cmdSendTo4_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdSendTo4.Click
        Sidetile.SendWindowTo(WindowInformation, AppDesk, 3)
    End Sub
End Class
