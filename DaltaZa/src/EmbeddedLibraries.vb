''' <summary>
''' The libraries a program of the suite uses beside the framework (2027Bridge.dll; for the installer also
''' System.Resources.Extensions.dll and what it needs) are embedded in it by its build, so that it starts from a folder
''' that holds it alone: the runtime asks here for each one it cannot find. Its Application class calls Load before Main.
''' </summary>
Module EmbeddedLibraries
    Sub Load()
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(sender As Object, e As ResolveEventArgs) As Reflection.Assembly
                ' Once loaded, a library is asked for again by each part that names it: all get the one copy.
                Dim Name = New Reflection.AssemblyName(e.Name).Name
                Dim Loaded = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(Function(A) A.GetName().Name = Name)
                If Loaded IsNot Nothing Then Return Loaded
                Using Library = GetType(EmbeddedLibraries).Assembly.GetManifestResourceStream(Name & ".dll")
                    If Library Is Nothing Then Return Nothing
                    Return Reflection.Assembly.Load(New IO.BinaryReader(Library).ReadBytes(CInt(Library.Length)))
                End Using
            End Function
    End Sub
End Module
