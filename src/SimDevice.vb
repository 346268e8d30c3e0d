''' <summary>
''' Holds one simulated device's settings as plain get/set properties over private fields, with no
''' validation, events or computed values. Scalar properties cover identity, user agent, display
''' values and feature switches. Indexed properties cover layout numbers and image strings for the
''' simulated browser chrome, each backed by its own three-slot array. Indices outside 0 to 2 raise
''' IndexOutOfRangeException. BrowserWindowX is the default property, so an instance can be indexed
''' directly. Unset Integer and Boolean values stay 0 and False, and unset strings stay Nothing.
''' </summary>
Public Class SimDevice

    ''' <summary>
    ''' Identity number, 0 until ID is set; the class never assigns or checks it, so keeping it
    ''' unique across devices is up to the caller.
    ''' </summary>
    Private _ID As Integer
    'Main Device Data
    Private _InitialOrientation As simOrientation
    ''' <summary>
    ''' Stays Nothing until DeviceName is set, so callers that concatenate or compare it should
    ''' allow for Nothing.
    ''' </summary>
    Private _DeviceName As String
    ''' <summary>
    ''' Separate storage from _thumbNail: setting DeviceThumbnailImage leaves ThumbNail untouched
    ''' and the reverse, so the two can hold different strings at once.
    ''' </summary>
    Private _DeviceThumbnailImage As String

    'System Settings
    Private _UserAgentString As String
    ''' <summary>
    ''' Stored apart from _UserAgentString with no link between them; changing one never updates the
    ''' other, so both must be set to keep an ID and its string matching.
    ''' </summary>
    Private _UserAgentID As Integer
    ''' <summary>
    ''' A bare Integer with no unit, range or sign check; 0 until set.
    ''' </summary>
    Private _Resolution As Integer
    ''' <summary>
    ''' Like every Boolean field here, starts False, so a new device has this switch off until
    ''' EnablePageCache is set True.
    ''' </summary>
    Private _EnablePageCache As Boolean
    ''' <summary>
    ''' Starts False like the other switches; only EnableWebGL changes it.
    ''' </summary>
    Private _EnableWebGL As Boolean
    ''' <summary>
    ''' In VB the 2 is the upper bound, not the length, so this array has three slots numbered 0, 1
    ''' and 2; each (2) array below has the same three slots, allocated anew for each instance.
    ''' </summary>
    Private _RoundedCornerRadius(2) As Integer


    'Chrome Image Data
    Private _BrowserWindowX(2) As Integer
    ''' <summary>
    ''' The window values for one slot are spread over four arrays, so the figures for index 1 are
    ''' BrowserWindowX(1), BrowserWindowY(1), BrowserWindowWidth(1) and BrowserWindowHeight(1);
    ''' setting only some leaves the rest at 0.
    ''' </summary>
    Private _BrowserWindowY(2) As Integer
    Private _BrowserWindowWidth(2) As Integer
    Private _BrowserWindowHeight(2) As Integer
    ''' <summary>
    ''' String slots start as Nothing rather than an empty string until ChromeImage(i) is assigned;
    ''' the same holds for the other String arrays.
    ''' </summary>
    Private _ChromeImage(2) As String
    ''' <summary>
    ''' Width and height for a slot are independent arrays; nothing ties them to the ChromeImage
    ''' string in the same slot.
    ''' </summary>
    Private _ChromeWidth(2) As Integer
    Private _ChromeHeight(2) As Integer
    Private _BackgroundImageAddressBar(2) As String
    Private _BackgroundImageBottom(2) As String

    'Nav Settings
        'Buttons
    Private _BackButtonX(2) As Integer
    ''' <summary>
    ''' Back button values follow the same per-slot split as the window arrays: X, Y, width and
    ''' height for slot i live at index i of four separate arrays.
    ''' </summary>
    Private _BackButtonY(2) As Integer
    Private _BackButtonWidth(2) As Integer
    Private _BackButtonHeight(2) As Integer
    ''' <summary>
    ''' Forward button arrays mirror the back button arrays slot for slot; neither set is derived
    ''' from the other.
    ''' </summary>
    Private _ForwardButtonX(2) As Integer
    Private _ForwardButtonY(2) As Integer
    Private _ForwardButtonWidth(2) As Integer
    Private _ForwardButtonHeight(2) As Integer

    ''' <summary>
    ''' Fav and Tabs fields are declared interleaved, but each is its own array and each property
    ''' below reads or writes exactly one of them.
    ''' </summary>
    Private _FavButtonX(2) As Integer
    Private _FavButtonY(2) As Integer
    Private _TabsButtonX(2) As Integer
    Private _TabsButtonY(2) As Integer
    Private _FavButtonWidth(2) As Integer
    Private _FavButtonHeight(2) As Integer
    Private _TabsButtonWidth(2) As Integer
    Private _TabsButtonHeight(2) As Integer
    ''' <summary>
    ''' AddFav arrays are separate from the Fav arrays above; setting FavButtonX(i) does not change
    ''' AddFavButtonX(i).
    ''' </summary>
    Private _AddFavButtonX(2) As Integer
    Private _AddFavButtonY(2) As Integer
    Private _AddFavButtonWidth(2) As Integer
    Private _AddFavButtonHeight(2) As Integer

    'Address Bar
    Private _AddressBarHeight(2) As Integer
    ''' <summary>
    ''' Address bar size and position per slot, all 0 until set; nothing here checks that X plus
    ''' width fits within any other stored value.
    ''' </summary>
    Private _AddressBarWidth(2) As Integer
    Private _AddressBarX(2) As Integer
    Private _AddressBarY(2) As Integer

    'Keyboard
    Private _BackgroundImageKeyboard(2) As String
    ''' <summary>
    ''' Keyboard height and width are stored per slot next to the keyboard image string, with no
    ''' relation enforced between the image and the numbers.
    ''' </summary>
    Private _KeyboardHeight(2) As Integer
    Private _KeyboardWidth(2) As Integer

    'Address Bar TextField Coordinates
    Private _AddressBarTextFieldX(2) As Integer
    ''' <summary>
    ''' The text field arrays keep X, Y and width per slot but no height, so only those three values
    ''' exist for the address bar text field.
    ''' </summary>
    Private _AddressBarTextFieldY(2) As Integer
    Private _AddressBarTextFieldWidth(2) As Integer

    'Google Search Coordinates
    Private _IncludeGoogleSearchBox As Boolean
    ''' <summary>
    ''' These slots hold values whether or not _IncludeGoogleSearchBox is True; the flag and the
    ''' coordinates are stored independently.
    ''' </summary>
    Private _GoogleTextFieldX(2) As Integer
    Private _GoogleTextFieldY(2) As Integer
    Private _GoogleTextFieldWidth(2) As Integer

    ''' <summary>
    ''' A single value, not per slot, so it reads the same whichever index the other properties use.
    ''' </summary>
    Private _BrowserWindowShowScrollBars As Boolean

    ''' <summary>
    ''' Like _BrowserWindowShowScrollBars, these switches are single values rather than arrays, so
    ''' no index applies to them.
    ''' </summary>
    Private _EnableLandscape As Boolean
    Private _EnableJavaScript As Boolean
    Private _EnableFlash As Boolean
    Private _EnableJavaApplets As Boolean
    Private _AllowJavaScriptClipboardAccess As Boolean

    ''' <summary>
    ''' Named as a disable switch, so False here means not disabled, the opposite sense of the
    ''' Enable fields around it.
    ''' </summary>
    Private _DisableSameOriginPolicy As Boolean
    Private _EnableGeoLocation As Boolean
    Private _EnableGraphicsAcceleration As Boolean
    Private _EnableHTML5AppCache As Boolean
    Private _EnableHTML5Databases As Boolean
    Private _EnableLocalStorage As Boolean
    Private _EnableSessionStorage As Boolean

    Private _SystemDevice As Boolean
    ''' <summary>
    ''' Not linked to _SystemDevice; an ID can be set while SystemDevice is False and is kept when
    ''' the flag changes.
    ''' </summary>
    Private _SystemDeviceID As Integer

    Private _EnableDeveloperTools As Boolean

    ''' <summary>
    ''' 0 until set; no minimum or maximum is enforced, so a caller that needs a usable size must
    ''' check it.
    ''' </summary>
    Private _DefaultFontSize As Integer

    ''' <summary>
    ''' Starts False and changes only through AutoHideAddressBar.
    ''' </summary>
    Private _AutoHideAddressBar As Boolean

    ''Thumbnail Image
    Private _thumbNail As String


    ''' <summary>
    ''' Plain pass-through: the getter returns the last value set, with no validation, as do the
    ''' other scalar properties in this class.
    ''' </summary>
    Public Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
        End Set
    End Property

    Public Property DeviceName() As String
        Get
            Return _DeviceName
        End Get
        Set(ByVal value As String)
            _DeviceName = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes _thumbNail only; DeviceThumbnailImage uses a different field.
    ''' </summary>
    Public Property ThumbNail() As String
        Get
            Return _thumbNail
        End Get
        Set(ByVal value As String)
            _thumbNail = value
        End Set
    End Property

    ''' <summary>
    ''' Assignment replaces the stored value directly; nothing here reacts to an orientation change.
    ''' </summary>
    Public Property InitialOrientation() As simOrientation
        Get
            Return _InitialOrientation
        End Get
        Set(ByVal value As simOrientation)
            _InitialOrientation = value
        End Set
    End Property

      Public Property DeviceThumbnailImage() As String
        Get
            Return _DeviceThumbnailImage
        End Get
        Set(ByVal value As String)
            _DeviceThumbnailImage = value
        End Set
    End Property

    '***System Settings***
    Public Property UserAgentString() As String
        Get
            Return _UserAgentString
        End Get
        Set(ByVal value As String)
            _UserAgentString = value
        End Set
    End Property

    ''' <summary>
    ''' Accepts any Integer, including 0 or negative values, because the setter stores the value as
    ''' given.
    ''' </summary>
    Public Property Resolution() As Integer
        Get
            Return _Resolution
        End Get
        Set(ByVal value As Integer)
            _Resolution = value
        End Set
    End Property


    ''' <summary>
    ''' Setting this does not touch UserAgentString; callers must keep the pair consistent.
    ''' </summary>
    Public Property UserAgentID() As Integer
        Get
            Return _UserAgentID
        End Get
        Set(ByVal value As Integer)
            _UserAgentID = value
        End Set
    End Property

    Public Property AutoHideAddressBar() As Boolean
        Get
            Return _AutoHideAddressBar
        End Get

        Set(ByVal value As Boolean)
            _AutoHideAddressBar = value
        End Set
    End Property

    Public Property BrowserWindowShowScrollBars() As Boolean
        Get
            Return _BrowserWindowShowScrollBars
        End Get

        Set(ByVal value As Boolean)
            _BrowserWindowShowScrollBars = value
        End Set
    End Property

    ''' <summary>
    ''' As the Default property, this is what indexing an instance directly resolves to: device(1) =
    ''' 40 stores 40 in _BrowserWindowX(1), and device(1) then returns 40. A class can have only one
    ''' Default property, so every other indexed property must be called by name.
    ''' </summary>
    Default Public Property BrowserWindowX(ByVal index As Integer) As Integer
        Get
            ' No bounds check of its own: index 3 or -1 goes straight to the array and raises
            ' IndexOutOfRangeException, as in each indexed getter and setter here.
            Return _BrowserWindowX(index)
        End Get

        Set(ByVal value As Integer)
            _BrowserWindowX(index) = value
        End Set
    End Property

    Public Property BrowserWindowY(ByVal index As Integer) As Integer
        Get
            Return _BrowserWindowY(index)
        End Get

        Set(ByVal value As Integer)
            _BrowserWindowY(index) = value
        End Set
    End Property


    Public Property BrowserWindowWidth(ByVal index As Integer) As Integer
        Get
            Return _BrowserWindowWidth(index)
        End Get

        Set(ByVal value As Integer)
            _BrowserWindowWidth(index) = value
        End Set
    End Property


    Public Property BrowserWindowHeight(ByVal index As Integer) As Integer
        Get
            Return _BrowserWindowHeight(index)
        End Get

        Set(ByVal value As Integer)
            _BrowserWindowHeight(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing for a slot never assigned, so callers should check before using the string.
    ''' </summary>
    Public Property ChromeImage(ByVal index As Integer) As String
        Get
            Return _ChromeImage(index)
        End Get
        Set(ByVal value As String)
            _ChromeImage(index) = value
        End Set
    End Property


    Public Property BackgroundImageAddressBar(ByVal index As Integer) As String
        Get
            Return _BackgroundImageAddressBar(index)
        End Get

        Set(ByVal value As String)
            _BackgroundImageAddressBar(index) = value
        End Set
    End Property

    Public Property BackgroundImageBottom(ByVal index As Integer) As String
        Get
            Return _BackgroundImageBottom(index)
        End Get

        Set(ByVal value As String)
            _BackgroundImageBottom(index) = value
        End Set
    End Property


    ''' <summary>
    ''' Keyboard image string per slot; independent of KeyboardWidth and KeyboardHeight at the same
    ''' index.
    ''' </summary>
    Public Property BackgroundImageKeyboard(ByVal index As Integer) As String
        Get
            Return _BackgroundImageKeyboard(index)
        End Get

        Set(ByVal value As String)
            _BackgroundImageKeyboard(index) = value
        End Set
    End Property

    Public Property AddressBarTextFieldX(ByVal index As Integer) As Integer
        Get
            Return _AddressBarTextFieldX(index)
        End Get

        Set(ByVal value As Integer)
            _AddressBarTextFieldX(index) = value
        End Set
    End Property

    Public Property AddressBarTextFieldY(ByVal index As Integer) As Integer
        Get
            Return _AddressBarTextFieldY(index)
        End Get

        Set(ByVal value As Integer)
            _AddressBarTextFieldY(index) = value
        End Set
    End Property

    Public Property AddressBarTextFieldWidth(ByVal index As Integer) As Integer
        Get
            Return _AddressBarTextFieldWidth(index)
        End Get

        Set(ByVal value As Integer)
            _AddressBarTextFieldWidth(index) = value
        End Set
    End Property

    ''' <summary>
    ''' The setter parameter omits ByVal, which VB assumes by default, so it behaves like the other
    ''' setters.
    ''' </summary>
    Public Property IncludeGoogleSearchBox() As Boolean
        Get
            Return _IncludeGoogleSearchBox
        End Get
        Set(value As Boolean)
            _IncludeGoogleSearchBox = value
        End Set
    End Property

    ''' <summary>
    ''' Stores a coordinate even when IncludeGoogleSearchBox is False; reading it back does not
    ''' consult the flag.
    ''' </summary>
    Public Property GoogleTextFieldX(ByVal index As Integer) As Integer
        Get
            Return _GoogleTextFieldX(index)
        End Get
        Set(ByVal value As Integer)
            _GoogleTextFieldX(index) = value
        End Set
    End Property

    Public Property GoogleTextFieldY(ByVal index As Integer) As Integer
        Get
            Return _GoogleTextFieldY(index)
        End Get
        Set(ByVal value As Integer)
            _GoogleTextFieldY(index) = value
        End Set
    End Property

    Public Property GoogleTextFieldWidth(ByVal index As Integer) As Integer
        Get
            Return _GoogleTextFieldWidth(index)
        End Get
        Set(ByVal value As Integer)
            _GoogleTextFieldWidth(index) = value
        End Set
    End Property

    '****Enables****

    Public Property EnableLandscape() As Boolean
        Get
            Return _EnableLandscape
        End Get
        Set(ByVal value As Boolean)
            _EnableLandscape = value
        End Set
    End Property

    Public Property EnableJavaScript() As Boolean
        Get
            Return _EnableJavaScript
        End Get
        Set(ByVal value As Boolean)
            _EnableJavaScript = value
        End Set
    End Property

    Public Property EnablePageCache() As Boolean
        Get
            Return _EnablePageCache
        End Get
        Set(ByVal value As Boolean)
            _EnablePageCache = value
        End Set
    End Property

    Public Property EnableWebGL() As Boolean
        Get
            Return _EnableWebGL
        End Get
        Set(ByVal value As Boolean)
            _EnableWebGL = value
        End Set
    End Property

    Public Property EnableFlash() As Boolean
        Get
            Return _EnableFlash
        End Get
        Set(ByVal value As Boolean)
            _EnableFlash = value
        End Set
    End Property

    Public Property EnableJavaApplets() As Boolean
        Get
            Return _EnableJavaApplets
        End Get
        Set(ByVal value As Boolean)
            _EnableJavaApplets = value
        End Set
    End Property

    Public Property AllowJavaScriptClipboardAccess() As Boolean
        Get
            Return _AllowJavaScriptClipboardAccess
        End Get
        Set(ByVal value As Boolean)
            _AllowJavaScriptClipboardAccess = value
        End Set
    End Property

    ''' <summary>
    ''' True means the policy is disabled; keep this inverted sense in mind when setting it
    ''' alongside the Enable properties.
    ''' </summary>
    Public Property DisableSameOriginPolicy() As Boolean
        Get
            Return _DisableSameOriginPolicy
        End Get
        Set(ByVal value As Boolean)
            _DisableSameOriginPolicy = value
        End Set
    End Property

    Public Property EnableGeoLocation() As Boolean
        Get
            Return _EnableGeoLocation
        End Get
        Set(ByVal value As Boolean)
            _EnableGeoLocation = value
        End Set
    End Property

    Public Property EnableGraphicsAcceleration() As Boolean
        Get
            Return _EnableGraphicsAcceleration
        End Get
        Set(ByVal value As Boolean)
            _EnableGraphicsAcceleration = value
        End Set
    End Property

    Public Property EnableHTML5AppCache() As Boolean
        Get
            Return _EnableHTML5AppCache
        End Get
        Set(ByVal value As Boolean)
            _EnableHTML5AppCache = value
        End Set
    End Property

    Public Property EnableHTML5Databases() As Boolean
        Get
            Return _EnableHTML5Databases
        End Get
        Set(ByVal value As Boolean)
            _EnableHTML5Databases = value
        End Set
    End Property

    Public Property EnableLocalStorage() As Boolean
        Get
            Return _EnableLocalStorage
        End Get
        Set(ByVal value As Boolean)
            _EnableLocalStorage = value
        End Set
    End Property

    Public Property EnableSessionStorage() As Boolean
        Get
            Return _EnableSessionStorage
        End Get
        Set(ByVal value As Boolean)
            _EnableSessionStorage = value
        End Set
    End Property

    Public Property EnableDeveloperTools() As Boolean
        Get
            Return _EnableDeveloperTools
        End Get
        Set(ByVal value As Boolean)
            _EnableDeveloperTools = value
        End Set
    End Property

    ''' <summary>
    ''' Flag only; setting it to False does not clear SystemDeviceID.
    ''' </summary>
    Public Property SystemDevice() As Boolean
        Get
            Return _SystemDevice
        End Get
        Set(ByVal value As Boolean)
            _SystemDevice = value
        End Set
    End Property

    Public Property SystemDeviceID() As Integer
        Get
            Return _SystemDeviceID
        End Get
        Set(ByVal value As Integer)
            _SystemDeviceID = value
        End Set
    End Property

    Public Property DefaultFontSize() As Integer
        Get
            Return _DefaultFontSize
        End Get
        Set(ByVal value As Integer)
            _DefaultFontSize = value
        End Set
    End Property

    ''' <summary>
    ''' Three radius slots, one per index; the getter returns 0 for any slot never set.
    ''' </summary>
    Public Property RoundedCornerRadius(ByVal index As Integer) As Integer
        Get
            Return _RoundedCornerRadius(index)
        End Get
        Set(ByVal value As Integer)
            _RoundedCornerRadius(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Per-slot chrome width, kept apart from BrowserWindowWidth at the same index; changing one
    ''' does not change the other.
    ''' </summary>
    Public Property ChromeWidth(ByVal index As Integer) As Integer
        Get
            Return _ChromeWidth(index)
        End Get
        Set(ByVal value As Integer)
            _ChromeWidth(index) = value
        End Set
    End Property

    Public Property ChromeHeight(ByVal index As Integer) As Integer
        Get
            Return _ChromeHeight(index)
        End Get
        Set(ByVal value As Integer)
            _ChromeHeight(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Width and height of the address bar are set separately; a caller changing one must set the
    ''' other for the same index itself.
    ''' </summary>
    Public Property AddressBarWidth(ByVal index As Integer) As Integer
        Get
            Return _AddressBarWidth(index)
        End Get

        Set(ByVal value As Integer)
            _AddressBarWidth(index) = value
        End Set
    End Property

    Public Property AddressBarHeight(ByVal index As Integer) As Integer
        Get
            Return _AddressBarHeight(index)
        End Get

        Set(ByVal value As Integer)
            _AddressBarHeight(index) = value
        End Set
    End Property

    Public Property AddressBarX(ByVal index As Integer) As Integer
        Get
            Return _AddressBarX(index)
        End Get

        Set(ByVal value As Integer)
            _AddressBarX(index) = value
        End Set
    End Property

    Public Property AddressBarY(ByVal index As Integer) As Integer
        Get
            Return _AddressBarY(index)
        End Get

        Set(ByVal value As Integer)
            _AddressBarY(index) = value
        End Set
    End Property

    ''' <summary>
    ''' The back button values for one index come from four properties; reading BackButtonX(i) alone
    ''' gives only the horizontal value.
    ''' </summary>
    Public Property BackButtonX(ByVal index As Integer) As Integer
        Get
            Return _BackButtonX(index)
        End Get

        Set(ByVal value As Integer)
            _BackButtonX(index) = value
        End Set
    End Property

    Public Property BackButtonY(ByVal index As Integer) As Integer
        Get
            Return _BackButtonY(index)
        End Get

        Set(ByVal value As Integer)
            _BackButtonY(index) = value
        End Set
    End Property


    Public Property BackButtonWidth(ByVal index As Integer) As Integer
        Get
            Return _BackButtonWidth(index)
        End Get

        Set(ByVal value As Integer)
            _BackButtonWidth(index) = value
        End Set
    End Property


    Public Property BackButtonHeight(ByVal index As Integer) As Integer
        Get
            Return _BackButtonHeight(index)
        End Get

        Set(ByVal value As Integer)
            _BackButtonHeight(index) = value
        End Set
    End Property

    Public Property ForwardButtonX(ByVal index As Integer) As Integer
        Get
            Return _ForwardButtonX(index)
        End Get

        Set(ByVal value As Integer)
            _ForwardButtonX(index) = value
        End Set
    End Property

    Public Property ForwardButtonY(ByVal index As Integer) As Integer
        Get
            Return _ForwardButtonY(index)
        End Get

        Set(ByVal value As Integer)
            _ForwardButtonY(index) = value
        End Set
    End Property

    Public Property ForwardButtonWidth(ByVal index As Integer) As Integer
        Get
            Return _ForwardButtonWidth(index)
        End Get

        Set(ByVal value As Integer)
            _ForwardButtonWidth(index) = value
        End Set
    End Property

    Public Property ForwardButtonHeight(ByVal index As Integer) As Integer
        Get
            Return _ForwardButtonHeight(index)
        End Get

        Set(ByVal value As Integer)
            _ForwardButtonHeight(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Reads _AddFavButtonX, not _FavButtonX; the two buttons have separate arrays.
    ''' </summary>
    Public Property AddFavButtonX(ByVal index As Integer) As Integer
        Get
            Return _AddFavButtonX(index)
        End Get

        Set(ByVal value As Integer)
            _AddFavButtonX(index) = value
        End Set
    End Property

    Public Property AddFavButtonY(ByVal index As Integer) As Integer
        Get
            Return _AddFavButtonY(index)
        End Get

        Set(ByVal value As Integer)
            _AddFavButtonY(index) = value
        End Set
    End Property

    Public Property AddFavButtonWidth(ByVal index As Integer) As Integer
        Get
            Return _AddFavButtonWidth(index)
        End Get

        Set(ByVal value As Integer)
            _AddFavButtonWidth(index) = value
        End Set
    End Property

    Public Property AddFavButtonHeight(ByVal index As Integer) As Integer
        Get
            Return _AddFavButtonHeight(index)
        End Get

        Set(ByVal value As Integer)
            _AddFavButtonHeight(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Fav and Tabs button properties each map to one array, so FavButtonX(0) and TabsButtonX(0)
    ''' are unrelated values.
    ''' </summary>
    Public Property FavButtonX(ByVal index As Integer) As Integer
        Get
            Return _FavButtonX(index)
        End Get

        Set(ByVal value As Integer)
            _FavButtonX(index) = value
        End Set
    End Property

    Public Property FavButtonY(ByVal index As Integer) As Integer
        Get
            Return _FavButtonY(index)
        End Get

        Set(ByVal value As Integer)
            _FavButtonY(index) = value
        End Set
    End Property

    Public Property TabsButtonX(ByVal index As Integer) As Integer
        Get
            Return _TabsButtonX(index)
        End Get

        Set(ByVal value As Integer)
            _TabsButtonX(index) = value
        End Set
    End Property


    Public Property TabsButtonY(ByVal index As Integer) As Integer
        Get
            Return _TabsButtonY(index)
        End Get

        Set(ByVal value As Integer)
            _TabsButtonY(index) = value
        End Set
    End Property

    Public Property FavButtonWidth(ByVal index As Integer) As Integer
        Get
            Return _FavButtonWidth(index)
        End Get

        Set(ByVal value As Integer)
            _FavButtonWidth(index) = value
        End Set
    End Property

    Public Property FavButtonHeight(ByVal index As Integer) As Integer
        Get
            Return _FavButtonHeight(index)
        End Get

        Set(ByVal value As Integer)
            _FavButtonHeight(index) = value
        End Set
    End Property

    Public Property TabsButtonWidth(ByVal index As Integer) As Integer
        Get
            Return _TabsButtonWidth(index)
        End Get

        Set(ByVal value As Integer)
            _TabsButtonWidth(index) = value
        End Set
    End Property

    Public Property TabsButtonHeight(ByVal index As Integer) As Integer
        Get
            Return _TabsButtonHeight(index)
        End Get

        Set(ByVal value As Integer)
            _TabsButtonHeight(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Last pair of indexed properties; like the rest, width and height accept only indices 0 to 2
    ''' and raise IndexOutOfRangeException on anything else.
    ''' </summary>
    Public Property KeyboardWidth(ByVal index As Integer) As Integer
        Get
            Return _KeyboardWidth(index)
        End Get

        Set(ByVal value As Integer)
            _KeyboardWidth(index) = value
        End Set
    End Property

    Public Property KeyboardHeight(ByVal index As Integer) As Integer
        Get
            Return _KeyboardHeight(index)
        End Get

        Set(ByVal value As Integer)
            _KeyboardHeight(index) = value
        End Set
    End Property

End Class
