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
        ' Throws if the process has already exited. MainModule below can also throw for processes
        ' that cannot be inspected.
        Dim Task As Process = Process.GetProcessById(hTaskID)

        ProcessName = Task.ProcessName

        Icon = ToImageSource(Task.MainModule.FileName)

    End Sub



    Private Function ToImageSource(ByVal File As String) As ImageSource

        Dim TheIcon = System.Drawing.Icon.ExtractAssociatedIcon(File)
        Dim abitmap As System.Drawing.Bitmap = TheIcon.ToBitmap

        Dim mStream As New MemoryStream()
        abitmap.Save(mStream, System.Drawing.Imaging.ImageFormat.Png)
        ' Rewound so the decoder reads the PNG from the start.
        mStream.Seek(0, SeekOrigin.Begin)

        ' The stream stays open because with the default cache option the frame may still read
        ' from it after return.
        Dim bmpDec As New PngBitmapDecoder(mStream, BitmapCreateOptions.None, BitmapCacheOption.Default)

        Return bmpDec.Frames(0)

    End Function

    Public Sub Show()

        ' 5 shows the window.
        Taskmanagement.ShowWindow(hWnd, 5)

    End Sub

    Public Sub Hide()

        ' 0 hides the window without closing it.
        Taskmanagement.ShowWindow(hWnd, 0)

    End Sub


End Class
