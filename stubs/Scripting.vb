' Stand-in for the COM Scripting Runtime's FileSystemObject (scrrun.dll), which Mono cannot activate: the path-name members that clsCoreCrypto.fso callers use.
Namespace Scripting
    Public Class FileSystemObject
        ' Both "\" and "/" separate folders, as the program's paths use either.
        Public Function GetFileName(ByVal Path As String) As String
            Return Path.Substring(Math.Max(Path.LastIndexOf("\"c), Path.LastIndexOf("/"c)) + 1)
        End Function

        Public Function GetBaseName(ByVal Path As String) As String
            Dim Name As String = GetFileName(Path)
            Dim Dot As Integer = Name.LastIndexOf("."c)
            If Dot < 0 Then Return Name
            Return Name.Substring(0, Dot)
        End Function

        ' The extension comes without its dot; "" when there is none.
        Public Function GetExtensionName(ByVal Path As String) As String
            Dim Name As String = GetFileName(Path)
            Dim Dot As Integer = Name.LastIndexOf("."c)
            If Dot < 0 Then Return ""
            Return Name.Substring(Dot + 1)
        End Function
    End Class
End Namespace
