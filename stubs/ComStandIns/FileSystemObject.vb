' Stand-in for the Windows Script Runtime's Scripting.FileSystemObject: not the real product. Only
' GetExtensionName. Mono's CreateObject("Scripting.FileSystemObject") creates it: it looks through the
' program's assemblies for a class whose ProgId (or full name) is the one asked for.
Namespace Scripting
    <Runtime.InteropServices.ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject
        ''' <summary>The extension of the path's last part, without the dot; "" when it has none.</summary>
        Public Function GetExtensionName(path As String) As String
            Dim name As String = path.Substring(path.LastIndexOfAny({"\"c, "/"c}) + 1)
            Dim i As Integer = name.LastIndexOf("."c)
            Return If(i < 0, "", name.Substring(i + 1))
        End Function
    End Class
End Namespace
