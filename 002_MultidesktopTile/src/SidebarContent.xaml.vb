' Keeps four lists of windows as virtual desktops and swaps between them by hiding every window
' not on the chosen desktop and showing those on it. A timer in Loaded keeps
' TaskManagement.Openwindows filled with the visible taskbar-style windows. Before each switch,
' ChooseDesktop saves that snapshot as the contents of the desktop being left. Since windows on
' the other desktops are hidden, they drop out of the snapshot. SendWindowTo moves one window
' between lists and then redraws. Update and FlyOut.Update redraw the four panes and the flyout
' after each change.
Imports System.Collections.ObjectModel
Imports System.Windows.Controls

Partial Public Class SidebarContent
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Holds one list per desktop, indexed 0 to 3; the lists exist only after Loaded has run, so
    ''' ChooseDesktop and Update fail before then.
    ''' </summary>
    Public Desktop As New Collection(Of Collection(Of WindowInformation))()
    ''' <summary>
    ''' Index of the desktop whose windows are visible; ChooseDesktop reads it as the desktop to
    ''' save before it switches.
    ''' </summary>
    Public Current As Integer = 0
    Public TaskManagement As New Taskmanagement()
    ''' <summary>
    ''' Gets its back-reference to this control in Loaded and is redrawn after every change made
    ''' here.
    ''' </summary>
    Public FlyOut As New FlyoutContent()
    Public Oco As Integer
    Public Time As New System.Windows.Forms.Timer

    ''' <summary>
    ''' Each of the four click handlers marks its own button, label and s element as selected and
    ''' the other three as not, then switches to the desktop with the matching zero-based index.
    ''' </summary>
    Private Sub cmdDesktop1_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdDesktop1.Click

        'Button Selctie
        cmdDesktop1.Background = Resources("Selected")
        cmdDesktop2.Background = Resources("Deselected")
        cmdDesktop3.Background = Resources("Deselected")
        cmdDesktop4.Background = Resources("Deselected")

        'Label Selctie
        l1.Visibility = Windows.Visibility.Visible
        l2.Visibility = Windows.Visibility.Hidden
        l3.Visibility = Windows.Visibility.Hidden
        l4.Visibility = Windows.Visibility.Hidden

        's' Selctie
        s1.Visibility = Windows.Visibility.Visible
        s2.Visibility = Windows.Visibility.Hidden
        s3.Visibility = Windows.Visibility.Hidden
        s4.Visibility = Windows.Visibility.Hidden

        ChooseDesktop(0)

    End Sub

    Private Sub cmdDesktop2_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdDesktop2.Click

        'Button Selctie
        cmdDesktop1.Background = Resources("Deselected")
        cmdDesktop2.Background = Resources("Selected")
        cmdDesktop3.Background = Resources("Deselected")
        cmdDesktop4.Background = Resources("Deselected")

        'Label Selctie
        l1.Visibility = Windows.Visibility.Hidden
        l2.Visibility = Windows.Visibility.Visible
        l3.Visibility = Windows.Visibility.Hidden
        l4.Visibility = Windows.Visibility.Hidden

        's' Selctie
        s1.Visibility = Windows.Visibility.Hidden
        s2.Visibility = Windows.Visibility.Visible
        s3.Visibility = Windows.Visibility.Hidden
        s4.Visibility = Windows.Visibility.Hidden

        ChooseDesktop(1)

    End Sub

    Private Sub cmdDesktop3_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdDesktop3.Click

        'Button Selctie
        cmdDesktop1.Background = Resources("Deselected")
        cmdDesktop2.Background = Resources("Deselected")
        cmdDesktop3.Background = Resources("Selected")
        cmdDesktop4.Background = Resources("Deselected")

        'Label Selctie
        l1.Visibility = Windows.Visibility.Hidden
        l2.Visibility = Windows.Visibility.Hidden
        l3.Visibility = Windows.Visibility.Visible
        l4.Visibility = Windows.Visibility.Hidden

        's' Selctie
        s1.Visibility = Windows.Visibility.Hidden
        s2.Visibility = Windows.Visibility.Hidden
        s3.Visibility = Windows.Visibility.Visible
        s4.Visibility = Windows.Visibility.Hidden

        ChooseDesktop(2)

    End Sub

    Private Sub cmdDesktop4_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdDesktop4.Click

        'Button Selctie
        cmdDesktop1.Background = Resources("Deselected")
        cmdDesktop2.Background = Resources("Deselected")
        cmdDesktop3.Background = Resources("Deselected")
        cmdDesktop4.Background = Resources("Selected")

        'Label Selctie
        l1.Visibility = Windows.Visibility.Hidden
        l2.Visibility = Windows.Visibility.Hidden
        l3.Visibility = Windows.Visibility.Hidden
        l4.Visibility = Windows.Visibility.Visible

        's' Selctie
        s1.Visibility = Windows.Visibility.Hidden
        s2.Visibility = Windows.Visibility.Hidden
        s3.Visibility = Windows.Visibility.Hidden
        s4.Visibility = Windows.Visibility.Visible

        ChooseDesktop(3)

    End Sub

    Private Sub SidebarContent_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        FlyOut.Sidebar = Me

        For Index = 0 To 3

            Desktop.Add(New Collection(Of WindowInformation)())

        Next

        ' Ticks every 100 ms, so Openwindows lags the real window state by at most about that
        ' long.
        Time.Interval = 100
        Time.Enabled = True

        AddHandler Time.Tick, AddressOf Time_Tick

    End Sub

    ''' <summary>
    ''' Re-reads the windows that would appear on the taskbar into a new Openwindows list at each
    ''' tick, so PumpAllTo always finds the current ones.
    ''' </summary>
    Private Sub Time_Tick(ByVal sender As Object, ByVal e As EventArgs)

        ' Needs a fresh collection because the enumeration callback only appends; reusing the old
        ' one would duplicate every handle on each tick.
        TaskManagement.Openwindows = New Collection(Of IntPtr)()
        Taskmanagement.EnumWindows(AddressOf TaskManagement.fEnumWindowsCallBack, 0)

    End Sub

    Public Sub PumpAllTo(ByVal TargetDesktop As Collection(Of WindowInformation))

        ' Rebuilds the list from handles with new WindowInformation objects, so earlier instances
        ' from this desktop are no longer in it.
        TargetDesktop.Clear()

        For Each iD In TaskManagement.Openwindows

            TargetDesktop.Add(New WindowInformation(iD))

        Next

        Update()
        FlyOut.Update()

    End Sub

    Public Sub ShowDesktop(ByVal TargetDesktop As Collection(Of WindowInformation))

        For Each Window In TargetDesktop

            Window.Show()

        Next

    End Sub

    Public Sub HideDesktop(ByVal TargetDesktop As Collection(Of WindowInformation))

        For Each Window In TargetDesktop

            Window.Hide()

        Next

    End Sub

    Public Sub ChooseDesktop(ByVal WhichOne As Integer)

        ' Saves the visible windows as the desktop being left. For example, with Current = 0 and a
        ' click on desktop 2, list 0 becomes whatever is visible now; list 2 is then shown and
        ' lists 0, 1 and 3 are hidden.
        PumpAllTo(Desktop.Item(Current))

        For Index = 0 To 3

            If Index = WhichOne Then

                ShowDesktop(Desktop.Item(Index))

            Else

                HideDesktop(Desktop.Item(Index))

            End If

        Next

        Current = WhichOne

        Update()
        FlyOut.Update()

    End Sub

    Public Sub SendWindowTo(ByVal Window As WindowInformation, ByVal SourceDesk As Integer, ByVal TargetDesk As Integer)

        ' Remove matches with Equals, which WindowInformation does not override, so Window has to
        ' be the same instance held in the source list.
        Desktop.Item(TargetDesk).Add(Window)
        Desktop.Item(SourceDesk).Remove(Window)

        ' ChooseDesktop re-reads the current desktop from Openwindows, which still holds a visible
        ' window being sent away and does not yet hold a hidden one arriving.
        If TargetDesk <> Current Then
            TaskManagement.Openwindows.Remove(Window.hWnd)
        ElseIf SourceDesk <> Current Then
            TaskManagement.Openwindows.Add(Window.hWnd)
        End If
        ' Calling ChooseDesktop with the current index re-saves and re-shows the same desktop.
        ' This hides a window just moved away and shows one just moved in.
        ChooseDesktop(Current)

        Update()
        FlyOut.Update()

        If TargetDesk = Current Then

            Window.Show()

        End If

    End Sub

    ''' <summary>
    ''' Recreates every pane from scratch, so each Dragbutton carries the window and the desktop
    ''' index it belongs to at this moment.
    ''' </summary>
    Public Sub Update()

        Dim Pane As New Collection(Of StackPanel)

        Pane.Add(StackDesktop1)
        Pane.Add(StackDesktop2)
        Pane.Add(StackDesktop3)
        Pane.Add(StackDesktop4)

        For Index = 0 To 3

            Pane.Item(Index).Children.Clear()

            For Each Window In Desktop.Item(Index)

                Pane.Item(Index).Children.Add(New Dragbutton(Window, Me, Index))

            Next

        Next

    End Sub

End Class
