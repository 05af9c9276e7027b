' Stand-in for the Windows Script Host shell object (ProgId WScript.Shell): a plain stand-in
' that prints the keys it is sent on standard output.

Namespace IWshRuntimeLibrary
    <ProgId("WScript.Shell")>
    Public Class WshShell
        Public Sub SendKeys(ByVal Keys As String, Optional ByVal Wait As Object = Nothing)
            Console.WriteLine("SendKeys " & Keys)
        End Sub
    End Class
End Namespace
