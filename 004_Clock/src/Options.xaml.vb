' Builds a skin picker window for a clock whose skins are folders under Clock.res beside the
' running executable, each holding PNG layers named after the folder. The constructor lists only
' folders that CheckSkin accepts and preselects the parent clock's current skin. Choosing an entry
' runs LoadSkin, which swaps the images both in this window's preview and in the parent Clock
' passed in, then records the choice on the parent and its Flyout.
Imports System.Windows.Media
Imports System.Windows.Media.Effects
Imports System.Windows.Media.Imaging
Imports System.IO
Partial Public Class Options
    ''' <summary>
    ''' Directory of the running assembly; every skin path is built from it as
    ''' Path\Clock.res\name\name*.png.
    ''' </summary>
    Private Path As String = FileIO.FileSystem.GetFileInfo(Reflection.Assembly.GetExecutingAssembly.Location).DirectoryName
    Private gr As New LinearGradientBrush
    Private par As Clock
    Dim GLEffect As New OuterGlowBitmapEffect
    Public Sub New(ByRef Main As Clock)
        ' This call is required by the designer.
        InitializeComponent()
        ' The parent must be stored before any skin is loaded, since LoadSkin writes its images
        ' and Skin values through par.
        par = Main
        ' Without a Clock.res folder the list gets no items and the current skin is not
        ' preselected.
        If Directory.Exists(Path & "\Clock.res") Then
            For i = 0 To Directory.GetDirectories(Path & "\Clock.res").Length - 1
                ' Only the folder's short name is listed, and it is only listed when CheckSkin
                ' finds all five layer files.
                If CheckSkin(FileIO.FileSystem.GetDirectoryInfo(Directory.GetDirectories(Path & "\Clock.res")(i)).Name) Then
                    SkinBox.Items.Add(FileIO.FileSystem.GetDirectoryInfo(Directory.GetDirectories(Path & "\Clock.res")(i)).Name)
                End If
            Next
            ' Preselects the skin the parent clock already reports as its own.
            SkinBox.Text = par.Skin
        End If
        gr.GradientStops.Add(New GradientStop(Color.FromRgb(255, 255, 255), 0.0))
        gr.GradientStops.Add(New GradientStop(Color.FromRgb(255, 0, 0), 1.0))
        
    End Sub
    ''' <summary>
    ''' A folder named Blue, for example, passes only if Blue.png, Blue_dot.png, Blue_s.png,
    ''' Blue_m.png and Blue_h.png all exist in Clock.res\Blue. The non-short-circuit And evaluates
    ''' all five checks.
    ''' </summary>
    Private Function CheckSkin(ByVal name As String) As Boolean
        If Directory.Exists(Path & "\Clock.res\" & name) Then
            If File.Exists(Path & "\Clock.res\" & name & "\" & name & ".png") _
                             And File.Exists(Path & "\Clock.res\" & name & "\" & name & "_dot.png") _
                             And File.Exists(Path & "\Clock.res\" & name & "\" & name & "_s.png") _
                             And File.Exists(Path & "\Clock.res\" & name & "\" & name & "_m.png") _
                             And File.Exists(Path & "\Clock.res\" & name & "\" & name & "_h.png") _
                            Then
                Return True
            End If
        End If
        Return False
    End Function
    Private Sub LoadSkin(ByVal name As String)
        ' "Default" is served from images built into the Clock assembly rather than from disk.
        If Not name = "Default" Then
            If Directory.Exists(Path & "\Clock.res\" & name) Then
                ' Each layer is replaced only if its file exists, so a partial folder updates some
                ' layers and keeps the rest.
                If File.Exists(Path & "\Clock.res\" & name & "\" & name & ".png") Then
                    Clock_Main.Source = New BitmapImage(New Uri(Path & "\Clock.res\" & name & "\" & name & ".png", UriKind.Absolute))
                    par.Clock_Main.Source = New BitmapImage(New Uri(Path & "\Clock.res\" & name & "\" & name & ".png", UriKind.Absolute))
                End If
                If File.Exists(Path & "\Clock.res\" & name & "\" & name & "_dot.png") Then
                    Clock_Dot.Source = New BitmapImage(New Uri(Path & "\Clock.res\" & name & "\" & name & "_dot.png", UriKind.Absolute))
                    par.Clock_Dot.Source = New BitmapImage(New Uri(Path & "\Clock.res\" & name & "\" & name & "_dot.png", UriKind.Absolute))
                End If
                If File.Exists(Path & "\Clock.res\" & name & "\" & name & "_s.png") Then
                    Clock_Second.Source = New BitmapImage(New Uri(Path & "\Clock.res\" & name & "\" & name & "_s.png", UriKind.Absolute))
                    par.Clock_Second.Source = New BitmapImage(New Uri(Path & "\Clock.res\" & name & "\" & name & "_s.png", UriKind.Absolute))
                    ' The preview hands get a fixed pose about the same pivot (6.5, 65). If zero
                    ' degrees is twelve o'clock, 270 and 150 degrees at 6 degrees per step give 45
                    ' seconds and 25 minutes, and 72.5 is the hour angle for 2:25 (2 × 30 + 25 ×
                    ' 0.5).
                    Clock_Second.RenderTransform = New RotateTransform(270, 6.5, 65)
                End If
                If File.Exists(Path & "\Clock.res\" & name & "\" & name & "_m.png") Then
                    Clock_Minute.Source = New BitmapImage(New Uri(Path & "\Clock.res\" & name & "\" & name & "_m.png", UriKind.Absolute))
                    par.Clock_Minute.Source = New BitmapImage(New Uri(Path & "\Clock.res\" & name & "\" & name & "_m.png", UriKind.Absolute))
                    Clock_Minute.RenderTransform = New RotateTransform(150, 6.5, 65)
                End If
                If File.Exists(Path & "\Clock.res\" & name & "\" & name & "_h.png") Then
                    Clock_Hour.Source = New BitmapImage(New Uri(Path & "\Clock.res\" & name & "\" & name & "_h.png", UriKind.Absolute))
                    par.Clock_Hour.Source = New BitmapImage(New Uri(Path & "\Clock.res\" & name & "\" & name & "_h.png", UriKind.Absolute))
                    Clock_Hour.RenderTransform = New RotateTransform(72.5, 6.5, 65)
                End If
                ' The choice is recorded from the list's selection, not from name, and only when
                ' the folder exists.
                par.Skin = SkinBox.SelectedItem
                par.Flyout.Skin = SkinBox.SelectedItem
            End If

        Else
            Clock_Main.Source = New BitmapImage(New Uri("/Clock;component/Resources/Default.png", UriKind.Relative))
            par.Clock_Main.Source = New BitmapImage(New Uri("/Clock;component/Resources/Default.png", UriKind.Relative))

            Clock_Dot.Source = New BitmapImage(New Uri("/Clock;component/Resources/Default_dot.png", UriKind.Relative))
            par.Clock_Dot.Source = New BitmapImage(New Uri("/Clock;component/Resources/Default_dot.png", UriKind.Relative))

            Clock_Second.Source = New BitmapImage(New Uri("/Clock;component/Resources/Default_s.png", UriKind.Relative))
            par.Clock_Second.Source = New BitmapImage(New Uri("/Clock;component/Resources/Default_s.png", UriKind.Relative))

            Clock_Minute.Source = New BitmapImage(New Uri("/Clock;component/Resources/Default_m.png", UriKind.Relative))
            par.Clock_Minute.Source = New BitmapImage(New Uri("/Clock;component/Resources/Default_m.png", UriKind.Relative))

            Clock_Hour.Source = New BitmapImage(New Uri("/Clock;component/Resources/Default_h.png", UriKind.Relative))
            par.Clock_Hour.Source = New BitmapImage(New Uri("/Clock;component/Resources/Default_h.png", UriKind.Relative))
            ' The built-in skin is recorded under the fixed name "Default" on both the parent and
            ' its Flyout.
            par.Skin = "Default"
            par.Flyout.Skin = "Default"
        End If
    End Sub

    Private Sub SkinBox_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles SkinBox.SelectionChanged
        ' The selected item is an Object and is converted to the String parameter when passed to
        ' LoadSkin.
        LoadSkin(SkinBox.SelectedItem)
    End Sub

    
End Class
