''' <summary>
''' Bound to a simulator's pages as __plumDev. It keeps the view it was made for; the pages call
''' none of its members yet.
''' </summary>
Public Class Debugger
    Private _wv As CefSharp.WinForms.WebView

    Public Sub New(ByVal wv As CefSharp.WinForms.WebView)
        _wv = wv
    End Sub
End Class
