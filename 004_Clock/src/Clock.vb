' Shows an analog clock whose skin images come from a folder beside the running assembly, and
' wraps it in a tile. Load reads the saved skin name, swaps in any skin images found, sets the
' starting angles and starts a one-second timer. Each timer tick raises Tick, which the tile uses
' to refresh its caption, and then recomputes the angles. UnLoad writes the skin name back, so
' Load must run first and UnLoad last.
Imports System.IO
Imports System.Windows, System.Windows.Controls, System.Windows.Media, System.Windows.Media.Imaging
Class Clock
    Inherits UserControl

    ''' <summary>
    ''' Folder of the executing assembly; settings and skins are looked up under its Clock.res
    ''' subfolder.
    ''' </summary>
    Private Path As String = FileIO.FileSystem.GetFileInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).DirectoryName
    Public Skin As String = "Default"
    Public WithEvents Timer As System.Windows.Threading.DispatcherTimer
    'Options
    Private Options As Options
    'Flyout
    Public Flyout As New Flyout()
    '--------------------------------------------------------
    'Implements template definitions.
    Public Shared Function GetInfo() As Object()
        GetInfo = { _
            "Clock", _
            New BitmapImage(New Uri("/Clock;component/Resources/Clock Icon.png", UriKind.Relative)), _
            New BitmapImage(New Uri("/Clock;component/Resources/Clock Small Icon.png", UriKind.Relative)), _
            "Sample Author", _
            "© 2009", _
            "http://author.example/", _
            "Clock RC2", _
            "Отображает время и дату.", _
            True, _
            True _
        }
    End Function
    Public Function Load() As UserControl
        'Создаём настройки
        Options = New Options(Me)
        'Читаем настройки
        Dim ts As String ': Общая переменная
        If System.IO.File.Exists(Path + "\Clock.res\Settings.ini") Then
            ' File number 1 is fixed, so it must be closed before any other code opens number 1.
            FileOpen(1, Path + "\Clock.res\Settings.ini", OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
            While Not (EOF(1))
                'Читаем строку
                ts = LineInput(1)
                'Если в строке нет знака равно, то... пропускаем.
                If InStr(ts, "=") - 1 > 0 Then
                    If Left(ts, InStr(ts, "=") - 1) = "Skin" Then
                        ' The key is cut at the first '=' but the value at the last, so "Skin=a=b"
                        ' yields "b".
                        Skin = Right(ts, ts.Length - InStrRev(ts, "="))
                        Flyout.Skin = Skin
                    End If
                End If
            End While
            FileClose(1)
        End If
        ' "Default" keeps the built-in images, and each missing skin file leaves its image
        ' unchanged.
        If Skin <> "Default" Then
            If Directory.Exists(Path + "\Clock.res\" + Skin) Then
                If File.Exists(Path + "\Clock.res\" + Skin + "\" + Skin + ".png") Then
                    Clock_Main.Source = New BitmapImage(New Uri(Path + "\Clock.res\" + Skin + "\" + Skin + ".png", UriKind.Absolute))
                End If
                If File.Exists(Path + "\Clock.res\" + Skin + "\" + Skin + "_dot.png") Then
                    Clock_Dot.Source = New BitmapImage(New Uri(Path + "\Clock.res\" + Skin + "\" + Skin + "_dot.png", UriKind.Absolute))
                End If
                If File.Exists(Path + "\Clock.res\" + Skin + "\" + Skin + "_s.png") Then
                    Clock_Second.Source = New BitmapImage(New Uri(Path + "\Clock.res\" + Skin + "\" + Skin + "_s.png", UriKind.Absolute))
                End If
                If File.Exists(Path + "\Clock.res\" + Skin + "\" + Skin + "_m.png") Then
                    Clock_Minute.Source = New BitmapImage(New Uri(Path + "\Clock.res\" + Skin + "\" + Skin + "_m.png", UriKind.Absolute))
                End If
                If File.Exists(Path + "\Clock.res\" + Skin + "\" + Skin + "_h.png") Then
                    Clock_Hour.Source = New BitmapImage(New Uri(Path + "\Clock.res\" + Skin + "\" + Skin + "_h.png", UriKind.Absolute))
                End If
            End If
        End If
        ' 360 degrees split into 60 steps gives 6 per second or minute.
        S.Angle = System.DateTime.Now.Second * 6
        M.Angle = System.DateTime.Now.Minute * 6
        ' 30 per hour plus half a degree per minute, e.g. 14:30 gives 420 + 15 = 435.
        H.Angle = System.DateTime.Now.Hour * 30 + System.DateTime.Now.Minute * 0.5
        Grid.ToolTip = System.DateTime.Now.ToLongDateString + " " + System.DateTime.Now.ToString("dddd")
        Timer = New System.Windows.Threading.DispatcherTimer()
        ' Ticks once a second; the handler below takes the new values from the system clock each
        ' time, so it does not count ticks.
        Timer.Interval = TimeSpan.FromSeconds(1D)
        Timer.Start()
        Return Me
    End Function
    Public Function GetFlyout() As UserControl
        Flyout.Width = 450
        Flyout.Height = 275
        Return Flyout
    End Function
    Public Sub UnLoad()
        If Not (Directory.Exists(Path + "\Clock.res")) Then
            Directory.CreateDirectory(Path + "\Clock.res")
        End If
        ' Only the skin line is written, replacing whatever the file held before.
        Dim ts As String = "Skin=" + Skin + vbNewLine ': Общая переменная
        File.WriteAllText(Path + "\Clock.res\Settings.ini", ts)
    End Sub
    Public Function GetOptions() As UserControl
        ' Reuses the Options built in Load, filled with the current skin.
        Options.SkinBox.Text = Skin
        Return Options
    End Function
    Public Event Tick()
    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer.Tick
        ' Raised before the angles are recomputed, so listeners run first on each tick.
        RaiseEvent Tick()
        S.Angle = System.DateTime.Now.Second * 6
        M.Angle = System.DateTime.Now.Minute * 6
        H.Angle = System.DateTime.Now.Hour * 30 + System.DateTime.Now.Minute * 0.5
    End Sub
    ''' <summary>
    ''' Обновляем
    ''' </summary>
    Private Sub Main_SizeChanged(ByVal sender As Object, ByVal e As System.Windows.SizeChangedEventArgs) Handles Me.SizeChanged
        ' At 200 or more the heights are left as they are; below that, each image takes the grid's
        ' smaller side, e.g. a 150 wide, 120 high grid gives 120.
        If Height >= 200.0 Then

        ElseIf Grid.ActualHeight > Grid.ActualWidth Then
            Clock_Second.Height = Grid.ActualWidth
            Clock_Minute.Height = Grid.ActualWidth
            Clock_Hour.Height = Grid.ActualWidth
            Clock_Dot.Height = Grid.ActualWidth
        Else
            Clock_Second.Height = Grid.ActualHeight
            Clock_Minute.Height = Grid.ActualHeight
            Clock_Hour.Height = Grid.ActualHeight
            Clock_Dot.Height = Grid.ActualHeight
        End If
    End Sub
End Class
''' <summary>
''' Создаём виртуальную "плитку"
''' </summary>
Friend Class Tile
    Inherits TileLib.BaseTile
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Created in Load; Unload and the flyout calls depend on it.
    ''' </summary>
    Private WithEvents Content As Clock
    Public Overrides Function Load() As System.Windows.Controls.UserControl
        Content = New Clock()
        ' Set at once so the caption is filled before the first tick arrives.
        Caption = System.DateTime.Now.ToString("HH:mm:ss")
        Return Content.Load
    End Function
    Public Overrides Sub Unload()
        MyBase.Unload()
        ' Timer exists only after Clock.Load, so Unload requires a prior Load.
        Content.Timer.Stop()
        Content.UnLoad()
    End Sub
    Private Sub Content_TimerTick() Handles Content.Tick
        Caption = System.DateTime.Now.ToString("HH:mm:ss")
    End Sub
    Public Overrides Sub ShowFlyout()
        FlyoutContent = Content.GetFlyout()
        MyBase.ShowFlyout()
    End Sub
    Public Overrides Sub ShowOptions()
        ' Built anew on each call, not taken from Clock.GetOptions.
        OptionsContent = New Options(Content)
        MyBase.ShowOptions()
    End Sub
End Class
