' Implements a tile that shows a user picture and buttons that sleep, restart or shut down the
' computer, each launched through ShellExecute. Load builds the Options panel, sets the button
' colours and icons, and reads the picture file and folder paths from a settings file beside the
' assembly; UnLoad writes those paths back. Load must run first, because UnLoad, GetOptions and
' every handler read the Options instance it creates. Dropping an image file on the picture
' replaces the picture and its stored path, and clicking the picture opens the saved folder.
Imports System.Text.Encoding, System.Text.UnicodeEncoding
Imports System.IO.File
Imports System.Windows, System.Windows.Media, System.Windows.Controls, System.Windows.Input, System.Windows.Media.Imaging
Imports System.Windows.Controls.Primitives


Public Class Main
    Inherits UserControl
    ''' <summary>
    ''' Starts with a slash, so appending it to Path gives the assembly directory followed by
    ''' UserTile.res/Settings.ini.
    ''' </summary>
    Const File As String = "/UserTile.res/Settings.ini"
    ''' <summary>
    ''' Strings are marshalled as VB by-reference strings; the handlers below pass ShowCmd 1 to show
    ''' the opened window normally and 0 to hide it.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("shell32.dll", EntryPoint:="ShellExecuteW", ExactSpelling _
    :=False, SetLastError:=True, CharSet:=System.Runtime.InteropServices _
    .CharSet.Auto)> _
    Public Shared Function ShellExecute( _
            ByVal hwnd As Integer, _
            <System.Runtime.InteropServices.MarshalAs _
            (System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> _
            ByRef operation As String, _
            <System.Runtime.InteropServices.MarshalAs _
            (System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> _
            ByRef filename As String, _
            <System.Runtime.InteropServices.MarshalAs _
            (System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> _
            ByRef parameters As String, _
            <System.Runtime.InteropServices.MarshalAs _
            (System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> _
            ByRef Directory As String, _
            ByVal ShowCmd As Integer) _
            As Integer
    End Function
    ''' <summary>
    ''' Directory that holds the executing assembly; the settings folder is created under it.
    ''' </summary>
    Public Shared Path As String = FileIO.FileSystem.GetFileInfo(System.Reflection.Assembly.GetExecutingAssembly.Location()).DirectoryName
    Public Shared Function GetInfo() As Object
        ' And binds tighter than Or, so this means December 29 to 31 or January 1 to 3; for
        ' example, December 30 gives True and January 4 gives False.
        Dim NewYear As Boolean = DateTime.Today.Day > 28 And DateTime.Today.Month = 12 Or DateTime.Today.Day <= 3 And DateTime.Today.Month = 1
        ' The holiday variant differs only in its two icons and an extra line appended to the
        ' description; both variants return ten items in the same order.
        If NewYear Then Return {
            "UserTile",
            New BitmapImage(New Uri("/UserTile;component/Resources/UserTile Icon New Year.png", UriKind.Relative)),
            New BitmapImage(New Uri("/UserTile;component/Resources/UserTile Small Icon New Year.png", UriKind.Relative)),
            "Sample Author", "© 2008", "http://author.example/",
            "UserTile Beta 1",
            "Отображает выбранную пользователем картинку, а также позволяет выключить/перезагрузить компьютер, либо перевести его в спящий режим." & vbCrLf & "P.S. С Новым Годом!",
            True,
            False
            }
        Return {
            "UserTile",
            New BitmapImage(New Uri("/UserTile;component/Resources/UserTile Icon.png", UriKind.Relative)),
            New BitmapImage(New Uri("/UserTile;component/Resources/UserTile Small Icon.png", UriKind.Relative)),
            "Sample Author", "© 2008", "http://author.example/",
            "UserTile Beta 1",
            "Отображает выбранную пользователем картинку, а также позволяет выключить/перезагрузить компьютер, либо перевести его в спящий режим.",
            True,
            False
            }
    End Function
    Dim Options As Options
    Public Function Load() As UserControl
        ' Must come first, because the settings loop below and all later members write to this
        ' panel.
        Options = New Options(Me)
        SleepButton.ForeColor = New SolidColorBrush(Color.FromRgb(255, 255, 0))
        SleepButton.Image = New BitmapImage(New Uri("/UserTile;component/Resources/SleepIcon.png", UriKind.Relative))
        RestartButton.ForeColor = New SolidColorBrush(Color.FromRgb(0, 255, 0))
        RestartButton.Image = New BitmapImage(New Uri("/UserTile;component/Resources/RebootIcon.png", UriKind.Relative))
        ShutdownButton.ForeColor = New SolidColorBrush(Color.FromRgb(255, 0, 0))
        ShutdownButton.Image = New BitmapImage(New Uri("/UserTile;component/Resources/PowerOffIcon.png", UriKind.Relative))
        If Not IO.Directory.Exists(Path & "/UserTile.res") Then IO.Directory.CreateDirectory(Path & "/UserTile.res")
        If IO.File.Exists(Path & File) Then
            Dim Buffer() As String = IO.File.ReadAllLines(Path & File)
            For C As Integer = 0 To (Buffer.Length - 1)
                ' InStr is one-based and returns 0 when there is no '=', so this skips lines
                ' without one, such as [Paths] and [End], and also lines that start with '='.
                If InStr(Buffer(C), "=") - 1 > 0 Then
                    If Left(Buffer(C), InStr(Buffer(C), "=") - 1) = "File" Then
                        ' Keeps the text after the last '='; for "File=C:\a.png" the length is 13
                        ' and the last '=' is at position 5, which leaves the final 8 characters,
                        ' C:\a.png.
                        Options.File.Text = Right(Buffer(C), Buffer(C).Length - InStrRev(Buffer(C), "="))
                        ' A path that cannot be loaded only shows a message box; the path text
                        ' stays in Options and is saved again on UnLoad.
                        Try
                            UserPic.Source = New BitmapImage(New Uri(Options.File.Text))
                        Catch ex As Exception
                            MsgBox(ex.Message)
                        End Try
                    End If
                    If Left(Buffer(C), InStr(Buffer(C), "=") - 1) = "Folder" Then
                        Options.Folder.Text = Right(Buffer(C), Buffer(C).Length - InStrRev(Buffer(C), "="))
                    End If
                End If
            Next
        End If
        Return Me
    End Function
    Public Sub UnLoad()
        ' Makes sure the folder exists, so WriteAllText does not fail on a missing directory.
        If Not IO.Directory.Exists(Path & "/UserTile.res") Then IO.Directory.CreateDirectory(Path & "/UserTile.res")
        Dim ThisSettings As String = "[Paths]" & vbNewLine
        ThisSettings += "File=" + Options.File.Text + vbNewLine
        ' An empty folder falls back to the parent of the Documents folder, the same default the
        ' picture click opens, so the file written here always contains a Folder entry.
        If Not String.IsNullOrEmpty(Options.Folder.Text) Then ThisSettings += "Folder=" + Options.Folder.Text + vbNewLine Else ThisSettings += "Folder=" + IO.Directory.GetParent(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)).FullName + vbNewLine
        ThisSettings += "[End]" & vbNewLine
        ' Saved as UTF-16 with a header line and a trailer line; Load ignores both because neither
        ' contains '='.
        IO.File.WriteAllText(Path & File, ThisSettings, New System.Text.UnicodeEncoding)
    End Sub
    Public Function GetOptions() As UserControl
        Return Options
    End Function
    Private Sub UserPicGrid_Drop(ByVal sender As Object, ByVal e As System.Windows.DragEventArgs) Handles UserPicGrid.Drop
        Try
            ' FileDrop data is an array of paths and only the first one is used; the image is set
            ' before the text, so a path that fails to load leaves Options.File unchanged, and the
            ' error is silently discarded.
            UserPic.Source = New BitmapImage(New Uri(e.Data.GetData(DataFormats.FileDrop, True)(0)))
            Options.File.Text = e.Data.GetData(DataFormats.FileDrop, True)(0)
        Catch
        End Try
    End Sub
    Private Sub UserPicGrid_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles UserPicGrid.MouseLeftButtonUp
        ' Opening a folder path with the open verb shows that folder in a normal window.
        If Not String.IsNullOrEmpty(Options.Folder.Text) Then ShellExecute(0, "open", Options.Folder.Text, Nothing, Nothing, 1) Else ShellExecute(0, "open", IO.Directory.GetParent(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)).FullName, Nothing, Nothing, 1)
    End Sub
    Private Sub SleepButton_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles SleepButton.MouseLeftButtonUp
        ' Calls SetSuspendState from PowrProf.dll through rundll32 in a hidden window.
        ShellExecute(0, "open", Environment.GetFolderPath(Environment.SpecialFolder.System) + "\rundll32.exe", "PowrProf.dll, SetSuspendState", Nothing, 0)
    End Sub
    Private Sub RestartButton_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles RestartButton.MouseLeftButtonUp
        ' The -r switch restarts the computer with a zero-second delay; the shutdown handler below
        ' uses -s to power off the same way.
        ShellExecute(0, "open", "shutdown.exe", "-r -t 00", Nothing, 0)
    End Sub
    Private Sub ShutdownButton_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles ShutdownButton.MouseLeftButtonUp
        ShellExecute(0, "open", "shutdown.exe", "-s -t 00", Nothing, 0)
    End Sub

End Class
