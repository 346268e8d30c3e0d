Public Class refreshDir
    Public id As Integer
    Public dir As String

    Public Sub New(ByVal id As Integer, ByVal dir As String)
        Me.id = id
        Me.dir = dir
    End Sub
End Class

Public Class userAgent
    Public id As Integer
    Public ua As String
    Public desc As String
    Public Sub New(ByVal id As Integer, ByVal ua As String, ByVal desc As String)
        Me.id = id
        Me.ua = ua
        Me.desc = desc
    End Sub


    ''' <summary>
    ''' List and combo boxes display ToString, so a user agent is listed by its description rather
    ''' than by the ua string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return desc
    End Function

End Class

Public Class favorite
    Public id As Integer
    Public favName As String
    Public URL As String

    Public Sub New(ByVal id As Integer, ByVal favName As String, ByVal url As String)
        Me.id = id
        Me.favName = favName
        Me.URL = url
    End Sub


End Class

Public Class resolution
    Public id As Integer
    Public width As Integer
    Public height As Integer
    Public notes As String
    Public system As Boolean
    Public Sub New()

    End Sub
    Public Sub New(ByVal id As Integer, ByVal w As Integer, ByVal h As Integer, ByVal notes As String, ByVal system As Boolean)
        Me.id = id
        Me.width = w
        Me.height = h
        Me.notes = notes
        Me.system = system
    End Sub

    Public Overrides Function ToString() As String
        ' Trim runs before the suffix is added, so empty notes leave no trailing space: 320, 480,
        ' "", system False gives "320 x 480 (custom)".
        Return Trim(width.ToString() & " x " & height.ToString() & " " & notes & "") & IIf(Not system, " (custom)", "")
    End Function
End Class

<Serializable()> _
    Public Class MarkPurchaseMessage
    Public email As String
End Class

''' <summary>
''' Serializable lets the framework's formatters turn these messages into bytes, including every
''' field.
''' </summary>
<Serializable()> _
Public Class CheckTrialMessage
    Public ok As Boolean
    Public email As String
    Public daysLeft As Integer
    Public trial_year As Integer
    Public trial_month As Integer
    Public trial_day As Integer
    Public errMsg As String
End Class
