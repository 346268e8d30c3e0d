''' <summary>
''' Declares the orientation values and the operations every simulator window exposes to the rest of
''' the program: navigation, zoom, rotation, favorites, chrome layout, screenshots, developer tools,
''' and its form and unique ID.
''' </summary>
Public Enum simOrientation
	simPortrait = 1
	simLandscape = 2
End Enum
Public Interface ISimulator
	Sub navigate(ByVal url As String)
	Sub zoomIn(ByVal inc As Double)
	Sub zoomOut(ByVal inc As Double)
	Sub resetZoom()
	Sub rotate()
	Sub loadFavorite(ByVal idx As Integer)
	Sub loadAndPositionChrome(Optional ByVal chromeOnly As Boolean = False, Optional ByVal initialLoad As Boolean = False, Optional ByVal centerForm As Boolean = False)
	Sub updateCaption()
	Sub focusWebView()
	Sub showDeveloperTools()
	Sub loadDev(ByVal id As Integer)
	Sub toggleChrome()
	Sub reload()
	Sub saveQuickScreenShot()
    Function loaded() As Boolean
    Sub close()
    Sub toggleFullScreen()
    Sub saveThumbNail(ByVal c As Integer)
    Function deviceID() As Integer
    ''' <summary>
    ''' Kept as a plain Integer, so callers pass 1 for portrait or 2 for landscape.
    ''' </summary>
    Property orientation() As Integer '-- uses simOrientation
    ReadOnly Property frm() As Form
    ReadOnly Property uniqueID As String
End Interface
