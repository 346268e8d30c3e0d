''' <summary>
''' Contract for a main form that starts everything through one call.
''' </summary>
Public Interface IMainForm
	Sub launchAll()
End Interface
