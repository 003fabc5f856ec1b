' Polls the toggle state of Num Lock, Caps Lock and Scroll Lock every 100 ms and pushes it into
' three Indicator controls. Load sets the indicators once and starts the timer, each tick repeats
' the same three reads, and the Loaded and Unloaded handlers start and stop the timer as the
' control enters and leaves the screen.
Imports System.Runtime.InteropServices
Imports System.Windows.Threading
Imports System.Windows.Input
Imports System.Windows.Media.Imaging
Imports System.Windows.Controls

Public Class Main
    Private WithEvents Timer As DispatcherTimer
    ''' <summary>
    ''' Returns tile metadata as a positional array: a name, two icon images, several descriptive
    ''' strings and two False flags.
    ''' </summary>
    Public Shared Function GetInfo() As Object()
        Return {"LockStatus",
        New BitmapImage(New Uri("/LockStatus;component/Resources/Icon.png", UriKind.Relative)),
        New BitmapImage(New Uri("/LockStatus;component/Resources/Icon Small.png", UriKind.Relative)),
        "Sample Author", "© 2008", "http://author.example/", "LockStatus Beta 1",
        "Отображает состояние кнопок Caps Lock, Num Lock и Scroll Lock.", False, False}
    End Function

    <DllImport("user32.dll", EntryPoint:="GetKeyState", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function GetKeyState(ByVal keys As Key) As Integer
    End Function

    Public Function Load() As UserControl
        ' Reading the state here makes the indicators correct before the first tick, which comes
        ' 100 ms later.
        NumLockIndicator.Locked = Keyboard.IsKeyToggled(Key.NumLock)
        CapsLockIndicator.Locked = Keyboard.IsKeyToggled(Key.CapsLock)
        ScrollLockIndicator.Locked = Keyboard.IsKeyToggled(Key.Scroll)
        Timer = New DispatcherTimer()
        Timer.Interval = TimeSpan.FromMilliseconds(100)
        Timer.Start()
        Return Me
    End Function

    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick
        NumLockIndicator.Locked = Keyboard.IsKeyToggled(Key.NumLock)
        CapsLockIndicator.Locked = Keyboard.IsKeyToggled(Key.CapsLock)
        ScrollLockIndicator.Locked = Keyboard.IsKeyToggled(Key.Scroll)
    End Sub

    ' The timer runs only while the tile is on screen, so a removed tile is not kept ticking.
    Private Sub Main_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Timer.Start()
    End Sub

    Private Sub Main_Unloaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Unloaded
        Timer.Stop()
    End Sub

End Class
