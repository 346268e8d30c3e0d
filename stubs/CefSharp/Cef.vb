' Stand-in for CefSharp (a renderer that runs only on Windows), written from the program's callers.
' CEF is the process-wide start: Initialize, and the scheme registry that every WebView reads
' ("ep" is served by the program's SchemeHandler). BrowserSettings holds what the program sets on
' each view; the stand-in lays out nothing, so it only keeps those values.
Namespace CefSharp

    Public Class Settings
        Public Property CachePath As String
    End Class

    Public Class BrowserSettings
        Public Property Accelerated2dCanvasDisabled As Boolean
        Public Property AcceleratedCompositingEnabled As Boolean
        Public Property AcceleratedFiltersDisabled As Boolean
        Public Property AcceleratedLayersDisabled As Boolean
        Public Property AcceleratedPaintingDisabled As Boolean
        Public Property ApplicationCacheDisabled As Boolean
        Public Property DatabasesDisabled As Boolean
        Public Property DefaultFontSize As Integer
        Public Property DeveloperToolsDisabled As Boolean
        Public Property FileAccessFromFileUrlsAllowed As Boolean
        Public Property HyperlinkAuditingDisabled As Boolean
        Public Property JavaDisabled As Boolean
        Public Property JavaScriptAccessClipboardDisallowed As Boolean
        Public Property JavaScriptDisabled As Boolean
        Public Property LocalStorageDisabled As Boolean
        Public Property PageCacheDisabled As Boolean
        Public Property PluginsDisabled As Boolean
        Public Property SiteSpecificQuirksDisabled As Boolean
        Public Property TabToLinksDisabled As Boolean
        Public Property UniversalAccessFromFileUrlsAllowed As Boolean
        Public Property UserStyleSheetEnabled As Boolean
        Public Property UserStyleSheetLocation As String
        Public Property WebGlDisabled As Boolean
        Public Property WebSecurityDisabled As Boolean
        Public Property XssAuditorEnabled As Boolean
    End Class

    Public NotInheritable Class CEF
        Private Shared ReadOnly _schemes As New Dictionary(Of String, ISchemeHandlerFactory)(StringComparer.OrdinalIgnoreCase)

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The stand-in keeps no cache, so the settings are accepted as they are.
        ''' </summary>
        Public Shared Function Initialize(settings As Settings) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Every WebView reads a URL of this scheme through factory.Create().ProcessRequest.
        ''' </summary>
        Public Shared Sub RegisterScheme(schemeName As String, factory As ISchemeHandlerFactory)
            SyncLock _schemes
                _schemes(schemeName) = factory
            End SyncLock
        End Sub

        Friend Shared Function GetSchemeFactory(schemeName As String) As ISchemeHandlerFactory
            Dim factory As ISchemeHandlerFactory = Nothing
            SyncLock _schemes
                _schemes.TryGetValue(schemeName, factory)
            End SyncLock
            Return factory
        End Function
    End Class

End Namespace
