' Wraps user32 calls that list and show windows. fEnumWindowsCallBack is passed to EnumWindows and
' appends each visible, titled, taskbar-style top-level window handle to the shared Openwindows
' list. The callback never clears that list, so the caller must replace it before enumerating.
' GetAllProcesses gathers processes that have a main window title into the reused Processen
' collection.
Imports System.Diagnostics
Imports System.Windows.Forms.Screen
Imports System.Runtime.InteropServices
Imports System.Collections.ObjectModel
Public Class Taskmanagement

    ''' <summary>
    ''' Values passed as nCmdShow to ShowWindow; Maximize and ShowMaximized share the value 3.
    ''' </summary>
    Public Enum WindowShowStyle As UInteger

        Hide = 0
        ShowNormal = 1
        ShowMinimized = 2
        ShowMaximized = 3
        Maximize = 3
        ShowNormalNoActivate = 4
        Show = 5
        Minimize = 6
        ShowMinNoActivate = 7
        ShowNoActivate = 8
        Restore = 9
        ShowDefault = 10
        ForceMinimized = 11

    End Enum

    Public Delegate Sub ProcessAddedEventHandler(ByVal Process As Process)
    Public Processen As New Collection(Of Process)

    Public Event ProcessAdded As ProcessAddedEventHandler

    Public Const SW_SHOW As Integer = 5
    Public Const SW_RESTORE As Integer = 9
    Public Const GW_OWNER = 4
    Public Const GWL_HWNDPARENT = (-8)
    Public Const GWL_EXSTYLE As Int32 = (-20)
    Public Const WS_EX_TOOLWINDOW As Int32 = &H80
    Public Const WS_EX_APPWINDOW As Int32 = &H40000
    Delegate Function CallBack(ByVal hwnd As Integer, ByVal lParam As Integer) As Boolean


    Function GetAllProcesses() As Collection(Of Process)

        ' Processen is cleared and refilled in place, so every call returns the same collection
        ' object and earlier results change with it.
        Processen.Clear()

        For Each Proces In Process.GetProcesses()
            ' Processes whose main window title is empty are left out.
            If Proces.MainWindowTitle.Length > 0 Then
                Processen.Add(Proces)
            End If
        Next

        GetAllProcesses = Processen
    End Function


    Declare Function ShowWindow Lib "user32" ( _
     ByVal hWnd As IntPtr, _
     ByVal nCmdShow As Integer) As Boolean

    Public Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Long, ByVal lpString As String, ByVal cch As Long) As Long
    Public Declare Function GetWindowTextLength Lib "user32" Alias "GetWindowTextLengthA" (ByVal hwnd As Long) As Long
    Public Declare Function EnumWindows Lib "user32.dll" (ByVal lpEnumFunc As IntPtr, ByVal lParam As Long) As Long
    Public Declare Function IsIconic Lib "user32" (ByVal hwnd As Long) As Long
    Public Declare Function GetParent Lib "user32" (ByVal hwnd As Long) As Long
    Public Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Long, ByVal nIndex As Long) As Long
    Public Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hwnd As Integer, ByRef lpdwProcessId As Integer) As Integer
    Public Declare Function EnumThreadWindows Lib "user32" (ByVal dwThreadId As Integer, ByVal lpfn As Integer, ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' This overload takes the CallBack delegate and is the one chosen when AddressOf is passed,
    ''' since the IntPtr overload cannot accept it.
    ''' </summary>
    Public Declare Function EnumWindows Lib "user32" (ByVal lpEnumFunc As CallBack, ByVal lParam As Integer) As Integer
    Public Declare Function GetForegroundWindow Lib "user32" () As Integer
    Public Declare Function GetParent Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function GetWindow Lib "user32" (ByVal hwnd As Integer, ByVal wCmd As Integer) As Integer
    Public Declare Function GetWindowInteger Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer) As Integer
    Public Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Public Declare Function IsIconic Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function IsWindowVisible Lib "user32" (ByVal hwnd As Integer) As Integer

    Public Openwindows As New Collection(Of IntPtr)

    Public Function fEnumWindowsCallBack(ByVal hwnd As Integer, ByVal lParam As Integer) As Boolean

        Dim isOwner As Boolean
        Dim exStyle As Integer
        Dim length As Integer
        Dim title As String

        ' Hidden windows are skipped, which keeps windows parked on other desktops out of the
        ' list.
        If IsWindowVisible(hwnd) AndAlso GetParent(hwnd) = 0 Then

            ' isOwner is True when GetWindow reports no owner window.
            isOwner = GetWindow(hwnd, GW_OWNER) = 0

            exStyle = GetWindowInteger(hwnd, GWL_EXSTYLE)

            ' Keeps unowned windows without the tool-window style, or owned windows with the
            ' app-window style. For example, an unowned window with exStyle &H80 fails the first
            ' test and has no &H40000 bit, so it is skipped.
            If (((exStyle And WS_EX_TOOLWINDOW) = 0) And isOwner) Or ((exStyle And WS_EX_APPWINDOW) And (Not isOwner)) Then
                title = New String(" ", 256)
                ' A 256-character buffer is used, and a length of zero means the window has no
                ' title and is not added; only the handle is stored.
                length = GetWindowText(hwnd, title, title.Length)
                If length Then
                    title = title.Trim()
                    Openwindows.Add(hwnd)
                End If
            End If
        End If

        ' Returning True tells EnumWindows to continue with the next window.
        fEnumWindowsCallBack = True

    End Function


End Class
