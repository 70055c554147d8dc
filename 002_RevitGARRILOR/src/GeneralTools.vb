''' <summary>
''' Element, parameter and file helpers that the tools of this library share.
''' </summary>
Public Class GeneralTools

End Class
