' Stand-in for the Windows Scripting runtime's FileSystemObject (a COM object, not here): the one
' member the code calls, on System.IO.
Namespace Scripting
    Public Class FileSystemObject
        Public Function FileExists(ByVal FileSpec As String) As Boolean
            Return System.IO.File.Exists(FileSpec)
        End Function
    End Class
End Namespace
