Imports System.Diagnostics
Imports System.IO
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Public Class WindowInformation

    Public ProcessName As String
    Public hWnd As IntPtr
    Public Icon As ImageSource

    Public Sub New(ByVal Handle As IntPtr)

        hWnd = Handle
        ' The API declaration takes Integer, so the handle is narrowed here.
        Dim vhWnd As Int32 = hWnd
        Dim hTaskID As Long

        Taskmanagement.GetWindowThreadProcessId(vhWnd, hTaskID)
        ' A process that has already exited, or whose main module cannot be inspected, leaves the
        ' name or the icon empty; the window is still listed, so it can be shown and hidden.
        Try
            Dim Task As Process = Process.GetProcessById(hTaskID)

            ProcessName = Task.ProcessName

            Icon = ToImageSource(Task.MainModule.FileName)
        Catch ex As ArgumentException
        Catch ex As InvalidOperationException
        Catch ex As System.ComponentModel.Win32Exception
        End Try

    End Sub



    Private Function ToImageSource(ByVal File As String) As ImageSource

        Dim TheIcon = System.Drawing.Icon.ExtractAssociatedIcon(File)
        Dim abitmap As System.Drawing.Bitmap = TheIcon.ToBitmap

        Dim mStream As New MemoryStream()
        abitmap.Save(mStream, System.Drawing.Imaging.ImageFormat.Png)
        abitmap.Dispose()
        TheIcon.Dispose()
        ' Rewound so the decoder reads the PNG from the start.
        mStream.Seek(0, SeekOrigin.Begin)

        ' The stream stays open because with the default cache option the frame may still read
        ' from it after return.
        Dim bmpDec As New PngBitmapDecoder(mStream, BitmapCreateOptions.None, BitmapCacheOption.Default)

        Return bmpDec.Frames(0)

    End Function

    Public Sub Show()

        Taskmanagement.ShowWindow(hWnd, Taskmanagement.WindowShowStyle.Show)

    End Sub

    Public Sub Hide()

        ' Hides the window without closing it.
        Taskmanagement.ShowWindow(hWnd, Taskmanagement.WindowShowStyle.Hide)

    End Sub


End Class
