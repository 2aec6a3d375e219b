' Stand-in for Windows Script Host's WScript.Shell object, which the programs create with
' CreateObject("WScript.Shell"). Only Run is called: it hands the quoted target to the system's
' opener, xdg-open, which opens a URL in the default browser (BROWSER picks the program).
Imports System.Runtime.InteropServices

<ProgId("WScript.Shell")>
Public Class Shell
    Public Sub Run(ByVal command As String)
        System.Diagnostics.Process.Start("xdg-open", command)
    End Sub
End Class
