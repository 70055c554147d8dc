' Remotable across application domains; its one method shows a fixed message box.
Option Strict On
Public Class CallOutsideDLL
    Inherits MarshalByRefObject

    Public Sub DoSomething()
        MsgBox("doing something here55")
    End Sub
End Class
