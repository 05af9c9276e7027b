' Stand-in for SHDocVw (Microsoft Internet Controls): a plain stand-in for the Internet Explorer
' browser. It shows nothing; Navigate prints the address it is given on standard output.

Namespace SHDocVw
    Public Enum tagREADYSTATE
        READYSTATE_COMPLETE = 4
    End Enum

    Public Interface IWebBrowser2
        Property Visible As Boolean
        Sub Navigate(ByVal URL As String)
    End Interface

    <ProgId("InternetExplorer.Application")>
    Public Class InternetExplorer
        Implements IWebBrowser2

        Public Property Visible As Boolean Implements IWebBrowser2.Visible
        Public ReadOnly Property HWND As Integer = 0
        Public ReadOnly Property Busy As Boolean = False
        Public ReadOnly Property ReadyState As tagREADYSTATE = tagREADYSTATE.READYSTATE_COMPLETE

        Public Sub Navigate(ByVal URL As String) Implements IWebBrowser2.Navigate
            Console.WriteLine("Navigate " & URL)
        End Sub
    End Class
End Namespace
