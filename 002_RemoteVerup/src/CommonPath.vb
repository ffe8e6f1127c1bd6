''' <summary>
''' Finds the folder holding the executing assembly's first module, and builds installer paths by
''' appending a software type name to that folder.
''' </summary>
Public Class CommonPath
    Public Const LibraryFileName As String = "FZ-VBSupport.dll"

    Public Shared ReadOnly Property AssemblyLocation() As String
        Get
            Return IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName)
        End Get
    End Property

    Public Shared Function GetTargetInstallerLocation(ByVal softwareType As String) As String
        Return IO.Path.Combine(AssemblyLocation, softwareType)
    End Function
End Class
