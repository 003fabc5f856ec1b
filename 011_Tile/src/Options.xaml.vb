' Options window that picks an image file for the main window's picture and picks a folder path.
' The constructor keeps a reference to Main and builds both dialogs once. Each click handler
' points its dialog at the path already typed in the box and writes the new path back only on OK.
Imports System.Windows.Media.Imaging

Public Class Options
    Private par As Main
    Dim OpenDialog As Windows.Forms.OpenFileDialog
    Dim FolderDialog As Windows.Forms.FolderBrowserDialog

    Public Sub New(ByRef Main As Main)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        par = Main

        OpenDialog = New Windows.Forms.OpenFileDialog
        OpenDialog.CheckFileExists = True
        OpenDialog.CheckPathExists = True
        OpenDialog.Filter = "All files|*.*|PNG|*.png|JPEG|*.jpg|BMP|*.bmp|GIF|*.gif"

        FolderDialog = New Windows.Forms.FolderBrowserDialog

    End Sub


    Private Sub ChooseFile_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ChooseFile.Click
        ' The dialog object is reused, so it is pointed at the File box's current text before
        ' every open.
        OpenDialog.InitialDirectory = File.Text
        If OpenDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                ' The image loads before File.Text changes, so if the BitmapImage constructor
                ' throws, the empty Catch leaves both the picture and the path text as they were.
                par.UserPic.Source = New BitmapImage(New Uri(OpenDialog.FileName))
                File.Text = OpenDialog.FileName
            Catch

            End Try
        End If
    End Sub

    Private Sub ChooseFolder_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ChooseFolder.Click
        ' Only an OK result copies the chosen path back into the Folder box.
        FolderDialog.SelectedPath = Folder.Text
        If FolderDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Folder.Text = FolderDialog.SelectedPath
        End If
    End Sub
End Class
