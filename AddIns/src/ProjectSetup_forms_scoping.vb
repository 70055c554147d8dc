Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.DirectoryServices.AccountManagement
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.ExtensibleStorage
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Designer container for non-visual components. It stays Nothing unless designer code creates
    ''' it. Components registered with it, such as the ToolTip and Timer fields below, are disposed
    ''' together with it rather than one by one.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Nested ProjectSetup.LevelMap entries. Like the other IList fields, it is Nothing until
    ''' assigned.
    ''' </summary>
    Private LevelsInProject As IList(Of ProjectSetup.LevelMap)
    ''' <summary>
    ''' Window-state values kept as plain Integer constants. With Excel reached only through Object
    ''' fields, they can be passed to late-bound members without referencing any Excel type library.
    ''' </summary>
    Private Const xlNormal As Integer = -4143

    ''' <summary>
    ''' A Declare statement inside a class is implicitly Shared, so both overloads can be called
    ''' without an instance. This one takes the handle as Long, a 64-bit integer that matches the
    ''' size of a window handle in a 64-bit process. Windows may refuse to bring a window to the
    ''' foreground when the calling process is not the foreground one. A zero result means the
    ''' switch did not happen.
    ''' </summary>
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long
    ''' <summary>
    ''' Overload taking IntPtr. A call passing a control's Handle, which is IntPtr, binds here,
    ''' while an integer argument binds to the Long overload. Both resolve to the same user32 entry
    ''' point.
    ''' </summary>
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Long
End Class
