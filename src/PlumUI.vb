''' <summary>
''' Bound to a simulator's pages as __plumui by plumUtils.doStandardTouchRegistration, which sets the
''' two touch settings from the global preferences before registering it.
''' </summary>
Public Class PlumUI
    Public _simTouchEvents As Boolean = False
    Public _showFingertipCursors As Boolean = False

    Private _wv As CefSharp.WinForms.WebView
    Private _handler As IGenericHandler

    Public Sub New(ByVal wv As CefSharp.WinForms.WebView, ByVal handler As IGenericHandler)
        _wv = wv
        _handler = handler
    End Sub
End Class
