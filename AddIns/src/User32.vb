''' <summary>
''' The user32 window calls with which the export form finds the host's pop-up windows and presses their buttons.
''' </summary>
Public Class User32
    Public Const BM_SETSTATE As Integer = &HF3
    Public Const WM_LBUTTONDOWN As Integer = &H201
    Public Const WM_LBUTTONUP As Integer = &H202
    Public Delegate Function EnumWindowsProc(hwnd As Integer, lParam As Integer) As Boolean
    Public Declare Function EnumWindows Lib "user32" (lpEnumFunc As EnumWindowsProc, lParam As Integer) As Boolean
    Public Declare Function EnumChildWindows Lib "user32" (hWndParent As Integer, lpEnumFunc As EnumWindowsProc, lParam As Integer) As Boolean
    Public Declare Ansi Function GetWindowText Lib "user32" Alias "GetWindowTextA" (hwnd As Integer, lpString As System.Text.StringBuilder, cch As Integer) As Integer
    Public Declare Function SendMessage Lib "user32" (hwnd As Integer, wMsg As Integer, wParam As Integer, lParam As Integer) As Integer
End Class
