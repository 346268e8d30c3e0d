''' <summary>
''' Contract for a handler that runs scripts and reports user agent and device ID.
''' </summary>
Public Interface IGenericHandler
	Sub executeScript(ByVal script As String)
	Function userAgent() As String
	Function deviceID() As Integer
End Interface
