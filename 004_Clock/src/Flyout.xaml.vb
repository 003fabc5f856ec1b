' Drives a WPF flyout that shows an analog clock, a digital time and weekday, and a month calendar
' grid. The constructor draws the current time and builds the calendar, then starts a one-second
' DispatcherTimer whose Tick repeats the same updates. Each visibility change reloads the clock
' images for the current Skin, and becoming visible also picks a random seasonal picture.
' SetupCalendar rebuilds the grid whenever the header text no longer matches the current month and
' year, which is how a month change is detected.
Imports System
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Media.Animation
Imports System.Windows.Threading
Imports System.Math
Imports Microsoft.VisualBasic.FileIO.FileSystem

Public Class Flyout
    Private WithEvents Timer As DispatcherTimer
    Public Skin As String = "Default"
    ''' <summary>
    ''' Folder of the running assembly; skin images are looked up under its Clock.res subfolder.
    ''' </summary>
    Private Path As String = GetFileInfo(Reflection.Assembly.GetExecutingAssembly.Location).DirectoryName

    Public Sub New()
        InitializeComponent()
        Randomize()

        
        ' Each second or minute is 6 degrees (360/60). The hour hand moves 30 degrees per hour
        ' plus half a degree per minute, so 14:30 gives 420 + 15 = 435 degrees, the same position
        ' as 75 degrees.
        S.Angle = DateTime.Now.Second * 6
        M.Angle = DateTime.Now.Minute * 6
        H.Angle = (DateTime.Now.Hour * 30) + (DateTime.Now.Minute * 0.5)
        Time.Text = DateTime.Now.ToString("HH:mm:ss")
        Day.Text = DateTime.Now.ToString("dddd")
        SetupCalendar()


        Timer = New DispatcherTimer
        Timer.Interval = TimeSpan.FromSeconds(1)
        Timer.Start()
    End Sub

    ''' <summary>
    ''' Returns the weekday of the day before the 1st of the current month, with Monday = 1 and
    ''' Sunday = 7. It steps back from today one weekday for each elapsed day of the month. The
    ''' result equals the number of previous-month cells placed before the 1st in a Monday-first
    ''' grid. If the 1st is a Wednesday, it lands on Tuesday and returns 2; if the 1st is a Monday,
    ''' it returns 7.
    ''' </summary>
    Private Function GetFirstDayOfMonth() As Integer
        Dim DayOfWeek As Integer = DateTime.Now.DayOfWeek
        ' DayOfWeek counts Sunday as 0, so remapping it to 7 makes the week run from Monday 1 to
        ' Sunday 7.
        If DayOfWeek = System.DayOfWeek.Sunday Then DayOfWeek = 7
        Dim Day As Integer = DateTime.Now.Day
        While Day >= 1
            If DayOfWeek - 1 = 0 Then
                DayOfWeek = 7
            Else
                DayOfWeek -= 1
            End If
            Day -= 1
        End While
        Return DayOfWeek
    End Function

    Private Sub Flyout_IsVisibleChanged(ByVal sender As Object, ByVal e As System.Windows.DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        ' Only images whose files exist are replaced, so a skin folder missing some parts keeps
        ' the previously loaded images for them. This block runs on hide as well as show.
        If Not Skin = "System" Then
            If Directory.Exists(Path & "\Clock.res\" & Skin) Then
                If File.Exists(Path & "\Clock.res\" & Skin & "\" & Skin & ".png") Then Clock_Main.Source = New BitmapImage(New Uri(Path & "\Clock.res\" & Skin & "\" & Skin & ".png", UriKind.Absolute))
                If File.Exists(Path & "\Clock.res\" & Skin & "\" & Skin & "_dot.png") Then Clock_Dot.Source = New BitmapImage(New Uri(Path & "\Clock.res\" & Skin & "\" & Skin & "_dot.png", UriKind.Absolute))
                If File.Exists(Path & "\Clock.res\" & Skin & "\" & Skin & "_s.png") Then Clock_Second.Source = New BitmapImage(New Uri(Path & "\Clock.res\" & Skin & "\" & Skin & "_s.png", UriKind.Absolute))
                If File.Exists(Path & "\Clock.res\" & Skin & "\" & Skin & "_m.png") Then Clock_Minute.Source = New BitmapImage(New Uri(Path & "\Clock.res\" & Skin & "\" & Skin & "_m.png", UriKind.Absolute))
                If File.Exists(Path & "\Clock.res\" & Skin & "\" & Skin & "_h.png") Then Clock_Hour.Source = New BitmapImage(New Uri(Path & "\Clock.res\" & Skin & "\" & Skin & "_h.png", UriKind.Absolute))
            End If
        Else
            ' The System skin is loaded from resources embedded in the Clock assembly rather than
            ' from disk.
            Clock_Main.Source = New BitmapImage(New Uri("/Clock;component/Resources/System.png", UriKind.Relative))
            Clock_Dot.Source = New BitmapImage(New Uri("/Clock;component/Resources/System_dot.png", UriKind.Relative))
            Clock_Second.Source = New BitmapImage(New Uri("/Clock;component/Resources/System_s.png", UriKind.Relative))
            Clock_Minute.Source = New BitmapImage(New Uri("/Clock;component/Resources/System_m.png", UriKind.Relative))
            Clock_Hour.Source = New BitmapImage(New Uri("/Clock;component/Resources/System_h.png", UriKind.Relative))
        End If
        ' The picture is re-picked only when the flyout becomes visible. Months are grouped in
        ' threes, with December to February using the winter pictures.
        If e.NewValue = True Then
            Select Case DateTime.Now.Month
                Case 1, 2, 12
                    CalPic.Source = New BitmapImage(New Uri("/Clock;component/Resources/WinterPic" & Rand(1, 3) & ".png", UriKind.Relative))
                Case 3, 4, 5
                    CalPic.Source = New BitmapImage(New Uri("/Clock;component/Resources/SpringPic" & Rand(1, 3) & ".png", UriKind.Relative))
                Case 6, 7, 8
                    CalPic.Source = New BitmapImage(New Uri("/Clock;component/Resources/SummerPic" & Rand(1, 3) & ".png", UriKind.Relative))
                Case 9, 10, 11
                    CalPic.Source = New BitmapImage(New Uri("/Clock;component/Resources/FallPic" & Rand(1, 3) & ".png", UriKind.Relative))
            End Select
        End If
        If CalHeader.Text <> DateTime.Now.ToString("MMMM") & " " & DateTime.Now.Year Then SetupCalendar()
    End Sub

    Function Rand(ByVal Low As Long, ByVal High As Long) As Long
        ' Rnd returns a value in [0, 1). For Low 1 and High 3, Int(3 * Rnd) is 0, 1 or 2, so the
        ' result is 1 to 3 inclusive. Randomize in the constructor seeds it.
        Rand = CLng(Int((High - Low + 1) * Rnd())) + Low
    End Function

    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer.Tick
        S.Angle = DateTime.Now.Second * 6
        M.Angle = DateTime.Now.Minute * 6
        H.Angle = (DateTime.Now.Hour * 30) + (DateTime.Now.Minute * 0.5)
        Time.Text = DateTime.Now.ToString("HH:mm:ss")
        Day.Text = DateTime.Now.ToString("dddd")
        ' The calendar is rebuilt only when the month or year text changes, not every second, so
        ' the today highlight is set only at rebuild time.
        If CalHeader.Text <> DateTime.Now.ToString("MMMM") & " " & DateTime.Now.Year Then SetupCalendar()
    End Sub

    Private Sub SetupCalendar()
        ' Cells are added in order, so each cell's position is its child index: seven weekday
        ' headers, then the previous month's tail, the current month, and next-month filler.
        Calendar.Children.Clear()
        CalHeader.Text = DateTime.Now.ToString("MMMM") & " " & DateTime.Now.Year
        Dim Day As TextBlock
        For i As Integer = 1 To 7
            Day = New TextBlock
            Day.VerticalAlignment = Windows.VerticalAlignment.Center
            Day.HorizontalAlignment = Windows.HorizontalAlignment.Center
            Day.Foreground = Brushes.Black
            ' January 1 of year 1 is a Monday, so days 1 to 7 give localized short names from
            ' Monday to Sunday, matching the Monday-first grid.
            Day.Text = (New DateTime(1, 1, i)).ToString("ddd")
            Calendar.Children.Add(Day)
        Next
        ' Counts down so the previous month's last days appear in ascending order. With 2 leading
        ' cells and a 31-day previous month, i = 1 then 0 gives 30 and 31.
        For i As Integer = GetFirstDayOfMonth() - 1 To 0 Step -1
            Day = New TextBlock
            Day.VerticalAlignment = Windows.VerticalAlignment.Center
            Day.HorizontalAlignment = Windows.HorizontalAlignment.Center
            Day.Foreground = Brushes.DarkGray
            ' In January the previous month is December, which has 31 days in any year, so using
            ' the current year gives the right count.
            If DateTime.Now.Month = 1 Then
                Day.Text = DateTime.DaysInMonth(DateTime.Now.Year, 12) - i
            Else
                Day.Text = DateTime.DaysInMonth(DateTime.Now.Year, DateTime.Now.Month - 1) - i
            End If
            Calendar.Children.Add(Day)
        Next
        For i As Integer = 1 To DateTime.DaysInMonth(DateTime.Now.Year, DateTime.Now.Month)
            Day = New TextBlock
            Day.VerticalAlignment = Windows.VerticalAlignment.Center
            Day.HorizontalAlignment = Windows.HorizontalAlignment.Center
            Day.Foreground = Brushes.Black
            If i = DateTime.Now.Day Then Day.Background = Brushes.DarkGray
            Day.Text = i
            Calendar.Children.Add(Day)
        Next
        ' Pads the grid to 49 children, which is 7 headers plus 6 rows of 7, numbering the filler
        ' from 1 as the next month. At most 7 + 7 + 31 = 45 cells exist before this step, so at
        ' least 4 are added.
        For i As Integer = 1 To 49 - Calendar.Children.Count
            Day = New TextBlock
            Day.VerticalAlignment = Windows.VerticalAlignment.Center
            Day.HorizontalAlignment = Windows.HorizontalAlignment.Center
            Day.Foreground = Brushes.DarkGray
            Day.Text = i
            Calendar.Children.Add(Day)
        Next
    End Sub
End Class
