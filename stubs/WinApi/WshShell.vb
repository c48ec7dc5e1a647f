' Stand-in for the Windows Script Host's shell object that CreateObject("wscript.shell") makes:
' RegRead reads the registry, which Mono keeps for itself.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

<ComVisible(True), ProgId("wscript.shell")>
Public Class WshShell
    ''' <summary>A name ending in "\" reads its key's default value, any other name the value named
    ''' after its last "\".</summary>
    Public Function RegRead(Name As String) As Object
        Dim i = Name.LastIndexOf("\"c)
        Dim value = Registry.GetValue(Name.Substring(0, i), Name.Substring(i + 1), Nothing)
        If value Is Nothing Then Throw New IOException("Unable to open registry key """ & Name & """ for reading.")
        Return value
    End Function
End Class
