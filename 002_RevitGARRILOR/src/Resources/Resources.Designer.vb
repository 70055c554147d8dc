Namespace My.Resources
    ''' <summary>Typed access to Resources.resx, as the My Project designer writes it: one property per entry.</summary>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("Revit.GARRILOR.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Default_Revit_Keynotes As String
            Get
                Return ResourceManager.GetString("Default_Revit_Keynotes")
            End Get
        End Property
    End Module
End Namespace
