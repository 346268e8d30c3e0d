Imports CefSharp

Public Class SchemeHandler
    Implements ISchemeHandler, ISchemeHandlerFactory

    'These are the resource folders in the project.  There must exist folders for each
    'as in the Add method here for the exe file to compile and we don't want subfolders
    'for app developers
    'Folders are html, css, js, img

    Public Function ProcessRequest(ByVal request As IRequest, ByRef mimeType As String, ByRef stream As System.IO.Stream) As Boolean Implements ISchemeHandler.ProcessRequest

        Dim src As String
        Dim segs() As String
        Dim uri As New Uri(request.Url)

        'Grab the filename from the requested Uri
        segs = uri.Segments()
        src = segs(segs.Length - 1)

        ' Test scheme url = ep://test
        ' url does not include a resource name

        If uri.Host = "test" OrElse uri.Host = "test.html" Then
            src = "test.html"
        End If


        Dim tmpUrl As String
        tmpUrl = request.Url.ToLower


        ' Hard coded URL routing, this makes it so if they say window.open('ep://support.html') 
        ' the support site opens in the default browser instead
        Select Case tmpUrl
            ' This compares the lowercased full URL, including the trailing slash. Returning False
            ' serves no content for the request.
            Case "ep://support.html/".ToLower
                System.Diagnostics.Process.Start("http://support.vendor.example/home")
                mimeType = "text/html"
                Return (False)
            Case "ep://PLUM_HOME.html/".ToLower
                System.Diagnostics.Process.Start("http://www.vendor.example")
                mimeType = "text/html"
                Return (False)
        End Select


        If src = "/" Then
            src = Replace(request.Url, "ep://", "")
            src = Replace(src, "/", "")
        End If

        ' The first match wins and InStr finds the extension anywhere in the name, so .json maps
        ' to text/javascript. Unknown types fall back to text/html.
        Select Case True
            Case InStr(src.ToLower, ".html") <> 0
                mimeType = "text/html"
            Case InStr(src.ToLower, ".css") <> 0
                mimeType = "text/css"
            Case InStr(src.ToLower, ".js") <> 0
                mimeType = "text/javascript"
            Case InStr(src.ToLower, ".png") <> 0
                mimeType = "image/png"

            Case InStr(src.ToLower, ".jpg") <> 0
                mimeType = "image/jpeg"
            Case InStr(src.ToLower, ".gif") <> 0
                mimeType = "image/gif"

            Case Else
                mimeType = "text/html"
        End Select

        ' The resource name lookup is case-sensitive, and src keeps the URL's case.
        If System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("GalbeVik." & src) IsNot Nothing Then
            stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("GalbeVik." & src)
            Return (True)
        Else 'Return a 404 on else
            Return (False)
        End If
    End Function

    ''' <summary>
    ''' One instance handles every request, and ProcessRequest keeps state only in locals.
    ''' </summary>
    Public Function Create() As CefSharp.ISchemeHandler Implements CefSharp.ISchemeHandlerFactory.Create
        Return Me
    End Function
End Class
