Imports System.IO
Imports System.Data
Imports System.Data.SQLite
Imports System.Web.Script.Serialization
Imports System.Net

' In a namespace of its own (imported project-wide), so that the plain name dataAccess in the
' program's files means the global in PlumGlobals, not this type.
Namespace DataStore
''' <summary>
''' Keeps one SQLite connection to a per-user database file. Through it, the class reads and writes
''' the program's devices, user agents, favorites, resolutions, refresh directories and global
''' preferences, and it makes three JSON-over-HTTP calls whose replies update trial state in
''' PlumGlobals. The constructor must run first: when no database exists yet it copies a seed file
''' into the local application data folder, then it opens the connection, applies schema steps and
''' loads the device list. Every later member reuses that open connection in _conn. Most settings
''' are name/value rows in GlobalPrefs, reached through getGlobalPref and setGlobalPref or through
''' properties that query a fixed PrefName. Two booleans are cached in memory behind dirty flags.
''' </summary>
Public Class DataAccess
    Inherits Object


    Public APP_VERSION As String = "1.1.3"

    ''' <summary>
    ''' Highest step doSchemaUpgradeChecks knows. The loop there stamps each step number into
    ''' schema_version whether or not a Case handled it, so raising this value without adding a
    ''' matching Case still marks the new step as done.
    ''' </summary>
    Private Const SCHEMA_VERSION As Integer = 2


    Public Enum globalPrefs As Integer
        prefAnimateKB = 1
    End Enum


    ''' <summary>
    ''' Filled by getSimdevices. simDevices hands out this same list object, so a caller holding it
    ''' sees it cleared and refilled whenever loadDevice runs.
    ''' </summary>
    Private _devices As New List(Of SimDevice)
    ''' <summary>
    ''' Opened once in the constructor and shared by every query, reader and insert below. It stays
    ''' open until closeDB, and nothing reopens it.
    ''' </summary>
    Private _conn As SQLiteConnection

    ''' <summary>
    ''' Cached value and staleness flag for showFingertipCursors. The flag starts True so the first
    ''' read goes to the database, and setShowFingertipCursors sets it again after each write.
    ''' </summary>
    Private _showFingertipCursors As Boolean = True
    Private _showFingertipCursorsDirty As Boolean = True
    ''' <summary>
    ''' Cached value and staleness flag for simTouchEvents, used in the same way as the fingertip
    ''' pair above.
    ''' </summary>
    Private _simTouchEvents As Boolean = True
    Private _simTouchEventsDirty As Boolean = True

    ''' <summary>
    ''' Backing values for DisableHotKeys, AllowTextSelection and SSEffect. Their getters reread the
    ''' database on every call, so these fields only hold the last value read or written.
    ''' </summary>
    Private _DisableHotKeys As Boolean
    Private _AllowTextSelection As Boolean
    Private _ssEffect As Boolean

    Public Sub New()

        ' The per-user folder built here is the same one getCachePath and getScreenShotPath build
        ' their paths under.
        Dim appDataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Dim ourFolder As String = appDataFolder & "\com.aldebex.ems"

        Try

            If Not My.Computer.FileSystem.DirectoryExists(ourFolder) Then
                My.Computer.FileSystem.CreateDirectory(ourFolder)
            End If

            ' Copies the seed database from the data folder beside the executable only when no
            ' per-user copy exists. An existing database is never overwritten, so edits made in
            ' earlier runs are kept.
            If Not My.Computer.FileSystem.FileExists(ourFolder & "\ems.s3db") Then
                My.Computer.FileSystem.CopyFile(My.Application.Info.DirectoryPath & "\data\ems.s3db",
                                                ourFolder & "\ems.s3db")
            End If

            ' Version=3 selects the SQLite 3 file format for the System.Data.SQLite provider.
            _conn = New SQLiteConnection("Data Source=" & ourFolder & "\ems.s3db;Version=3;")


            ' The connection must be open before the schema steps and the device load, because
            ' both query through _conn.
            _conn.Open()

            ' Schema steps run before the device list is loaded, so device reading happens against
            ' a database already stamped at SCHEMA_VERSION.
            doSchemaUpgradeChecks()
            getSimdevices()

        Catch ex As Exception
            ' A failure in folder creation, copying, opening, upgrading or device loading shows
            ' one message. Application.Exit followed by End then stops the process, so the
            ' constructor never returns a half-built instance.
            MsgBox("Unable to connect to database.", MsgBoxStyle.Exclamation, PlumGlobals.getAppTitle)
            Application.Exit()
            End
        End Try

    End Sub

    ''' <summary>
    ''' Reads schema_version, which getGlobalPref inserts as 0 when it is missing, then runs each
    ''' step from the next number up to SCHEMA_VERSION. Example: a fresh database reads 0, runs step
    ''' 1 (no change) and records 1, then step 2 writes auto_proxy_detect = 0 and records 2. A
    ''' database already at 2 skips the loop entirely.
    ''' </summary>
    Private Sub doSchemaUpgradeChecks()
        Dim v_DB_VERSION As Integer
        v_DB_VERSION = getGlobalPref("schema_version", 0)
        If v_DB_VERSION < SCHEMA_VERSION Then
            For y As Integer = v_DB_VERSION + 1 To SCHEMA_VERSION
                Select Case y
                    Case 1
                        'do nothing, base case
                    Case 2
                        setGlobalPref("auto_proxy_detect", 0)
                End Select
                ' Recording the version after each step means that if a later step throws, the
                ' stored version stays at the last finished step. The next start then resumes from
                ' there instead of repeating earlier steps.
                setGlobalPref("schema_version", y)

            Next

        End If


    End Sub


    ''' <summary>
    ''' Returns the live list, not a copy, so it changes under the caller on the next reload.
    ''' </summary>
    Public ReadOnly Property simDevices() As List(Of SimDevice)
        Get
            Return _devices
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the whole list from the database before searching, so the returned device carries
    ''' the current stored values. It returns Nothing when no loaded device has that ID, and that
    ''' includes rows excluded by the SystemDeviceID filter.
    ''' </summary>
    Public Function loadDevice(ByVal id As Integer) As SimDevice
        getSimdevices()
        For Each d As SimDevice In _devices
            If d.ID = id Then
                Return d
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Clears _devices and adds one SimDevice per Device row whose SystemDeviceID is not 0. Numeric
    ''' and boolean columns go through CInt and CBool, so a NULL in any of them throws and ends the
    ''' load. Text columns are concatenated with an empty string, so a NULL there becomes an empty
    ''' string.
    ''' </summary>
    Private Sub getSimdevices()

        Dim dev As SimDevice = Nothing

        _devices.Clear()

        Using c As New SQLiteCommand
            c.Connection = _conn
            c.CommandText = "SELECT * FROM [Device] where systemdeviceid <> 0"

            Using r As SQLiteDataReader = c.ExecuteReader
                While r.Read

                    ' A fresh object for each row, so list entries never share state.
                    dev = New SimDevice
                    With dev
                        .EnableJavaApplets = CBool(r("EnableJavaApplets"))


                        .ID = CInt(r("ID"))
                        .SystemDevice = CBool(r("SystemDevice"))
                        .SystemDeviceID = CInt(r("SystemDeviceID"))
                        .DeviceName = CStr(r("DeviceName"))
                        ' ThumbNail and DeviceThumbnailImage are both filled from the same
                        ' DeviceThumbnailImage column.
                        .ThumbNail = r("DeviceThumbnailImage") & ""
                        .InitialOrientation = CInt(r("InitialOrientation"))
                        .DeviceThumbnailImage = r("DeviceThumbnailImage") & ""
                        ' Only the device with ID 6 reads Resolution, which is the same row
                        ' ResponsiveRez reads and writes. Every other device leaves Resolution at
                        ' the SimDevice default.
                        If .ID = 6 Then
                            .Resolution = CInt(r("Resolution"))
                        End If

                        ' getUAByID opens its own reader on the shared connection while this
                        ' reader is still open. Val turns an empty or NULL UserAgentID into 0, and
                        ' getUAByID returns an empty string when no UserAgent row has that ID.
                        .UserAgentString = getUAByID(Val(r("UserAgentID") & "")) & ""
                        .UserAgentID = CInt(Val(r("UserAgentID") & ""))
                        .BrowserWindowShowScrollBars = CBool(r("BrowserWindowShowScrollBars"))
                        .AutoHideAddressBar = CBool(r("AutoHideAddressBar"))
                        ' Index 1 holds the portrait column and index 2 the landscape column.
                        ' Every paired property below follows this pattern.
                        .RoundedCornerRadius(1) = CInt(r("RoundedCornerRadiusPortrait"))
                        .RoundedCornerRadius(2) = CInt(r("RoundedCornerRadiusLandscape"))

                        .BrowserWindowX(1) = CInt(r("BrowserWindowXPortrait"))
                        .BrowserWindowX(2) = CInt(r("BrowserWindowXLandscape"))
                        .BrowserWindowY(1) = CInt(r("BrowserWindowYPortrait"))
                        .BrowserWindowY(2) = CInt(r("BrowserWindowYLandscape"))
                        .BrowserWindowWidth(1) = CInt(r("BrowserWindowWidthPortrait"))
                        .BrowserWindowWidth(2) = CInt(r("BrowserWindowWidthLandscape"))
                        .BrowserWindowHeight(1) = CInt(r("BrowserWindowHeightPortrait"))
                        .BrowserWindowHeight(2) = CInt(r("BrowserWindowHeightLandscape"))
                        .ChromeImage(1) = r("BackgroundImagePortrait") & ""
                        .ChromeImage(2) = r("BackgroundImageLandscape") & ""
                        .ChromeWidth(1) = CInt(r("ChromeWidthPortrait"))
                        .ChromeWidth(2) = CInt(r("ChromeWidthLandscape"))
                        .ChromeHeight(1) = CInt(r("ChromeHeightPortrait"))
                        .ChromeHeight(2) = CInt(r("ChromeHeightLandscape"))
                        .BackgroundImageAddressBar(1) = r("BackgroundImageAddressBarPortrait") & ""
                        .BackgroundImageAddressBar(2) = r("BackgroundImageAddressBarLandscape") & ""
                        .AddressBarWidth(1) = CInt(r("AddressBarWidthPortrait"))
                        .AddressBarWidth(2) = CInt(r("AddressBarWidthLandscape"))
                        .AddressBarHeight(1) = CInt(r("AddressBarHeightPortrait"))
                        .AddressBarHeight(2) = CInt(r("AddressBarHeightLandscape"))
                        .AddressBarX(1) = CInt(r("AddressBarXPortrait"))
                        .AddressBarX(2) = CInt(r("AddressBarXLandscape"))
                        .AddressBarY(1) = CInt(r("AddressBarYPortrait"))
                        .AddressBarY(2) = CInt(r("AddressBarYLandscape"))
                        .KeyboardWidth(1) = CInt(r("KeyboardWidthPortrait"))
                        .KeyboardWidth(2) = CInt(r("KeyboardWidthLandscape"))
                        .KeyboardHeight(1) = CInt(r("KeyboardHeightPortrait"))
                        .KeyboardHeight(2) = CInt(r("KeyboardHeightLandscape"))
                        .BackgroundImageKeyboard(1) = r("BackgroundImageKeyboardPortrait") & ""
                        .BackgroundImageKeyboard(2) = r("BackgroundImageKeyboardLandscape") & ""
                        .AddressBarTextFieldX(1) = CInt(r("AddressBarTextFieldXPortrait"))
                        .AddressBarTextFieldX(2) = CInt(r("AddressBarTextFieldXLandscape"))
                        .AddressBarTextFieldY(1) = CInt(r("AddressBarTextFieldYPortrait"))
                        .AddressBarTextFieldY(2) = CInt(r("AddressBarTextFieldYLandscape"))
                        .AddressBarTextFieldWidth(1) = CInt(r("AddressBarTextFieldWidthPortrait"))
                        .AddressBarTextFieldWidth(2) = CInt(r("AddressBarTextFieldWidthLandscape"))
                        .IncludeGoogleSearchBox = CBool(r("IncludeGoogleSearchBox"))
                        .GoogleTextFieldX(1) = CInt(r("GoogleTextFieldXPortrait"))
                        .GoogleTextFieldX(2) = CInt(r("GoogleTextFieldXLandscape"))
                        .GoogleTextFieldY(1) = CInt(r("GoogleTextFieldYPortrait"))
                        .GoogleTextFieldY(2) = CInt(r("GoogleTextFieldYLandscape"))
                        .GoogleTextFieldWidth(1) = CInt(r("GoogleTextFieldWidthPortrait"))
                        .GoogleTextFieldWidth(2) = CInt(r("GoogleTextFieldWidthLandscape"))
                        .BackgroundImageBottom(1) = r("BackgroundImageBottomPortrait") & ""
                        .BackgroundImageBottom(2) = r("BackgroundImageBottomLandscape") & ""
                        .BackButtonX(1) = CInt(r("BackButtonXPortrait"))
                        .BackButtonX(2) = CInt(r("BackButtonXLandscape"))
                        .BackButtonY(1) = CInt(r("BackButtonYPortrait"))
                        .BackButtonY(2) = CInt(r("BackButtonYLandscape"))
                        .BackButtonWidth(1) = CInt(r("BackButtonWidthPortrait"))
                        .BackButtonWidth(2) = CInt(r("BackButtonWidthLandscape"))
                        .BackButtonHeight(1) = CInt(r("BackButtonHeightPortrait"))
                        .BackButtonHeight(2) = CInt(r("BackButtonHeightLandscape"))
                        .FavButtonX(1) = CInt(r("FavButtonXPortrait"))
                        .FavButtonX(2) = CInt(r("FavButtonXLandscape"))
                        .FavButtonY(1) = CInt(r("FavButtonYPortrait"))
                        .FavButtonY(2) = CInt(r("FavButtonYLandscape"))
                        .FavButtonWidth(1) = CInt(r("FavButtonWidthPortrait"))
                        .FavButtonWidth(2) = CInt(r("FavButtonWidthLandscape"))
                        .FavButtonHeight(1) = CInt(r("FavButtonHeightPortrait"))
                        .FavButtonHeight(2) = CInt(r("FavButtonHeightLandscape"))
                        .AddFavButtonX(1) = CInt(r("AddToFavsXPortrait"))
                        .AddFavButtonX(2) = CInt(r("AddToFavsXLandscape"))
                        .AddFavButtonY(1) = CInt(r("AddToFavsYPortrait"))
                        .AddFavButtonY(2) = CInt(r("AddToFavsYLandscape"))
                        .AddFavButtonWidth(1) = CInt(r("AddToFavsWidthPortrait"))
                        .AddFavButtonWidth(2) = CInt(r("AddToFavsWidthLandscape"))
                        .AddFavButtonHeight(1) = CInt(r("AddToFavsHeightPortrait"))
                        .AddFavButtonHeight(2) = CInt(r("AddToFavsHeightLandscape"))
                        .TabsButtonX(1) = CInt(r("TabsButtonXPortrait"))
                        .TabsButtonX(2) = CInt(r("TabsButtonXLandscape"))
                        .TabsButtonY(1) = CInt(r("TabsButtonYPortrait"))
                        .TabsButtonY(2) = CInt(r("TabsButtonYLandscape"))
                        .TabsButtonWidth(1) = CInt(r("TabsButtonWidthPortrait"))
                        .TabsButtonWidth(2) = CInt(r("TabsButtonWidthLandscape"))
                        .TabsButtonHeight(1) = CInt(r("TabsButtonHeightPortrait"))
                        .TabsButtonHeight(2) = CInt(r("TabsButtonHeightLandscape"))
                        .ForwardButtonX(1) = CInt(r("ForwardButtonXPortrait"))
                        .ForwardButtonX(2) = CInt(r("ForwardButtonXLandscape"))
                        .ForwardButtonY(1) = CInt(r("ForwardButtonYPortrait"))
                        .ForwardButtonY(2) = CInt(r("ForwardButtonYLandscape"))
                        .ForwardButtonWidth(1) = CInt(r("ForwardButtonWidthPortrait"))
                        .ForwardButtonWidth(2) = CInt(r("ForwardButtonWidthLandscape"))
                        .ForwardButtonHeight(1) = CInt(r("ForwardButtonHeightPortrait"))
                        .ForwardButtonHeight(2) = CInt(r("ForwardButtonHeightLandscape"))

                        .InitialOrientation = CInt(r("InitialOrientation"))

                        .EnableLandscape = CBool(r("EnableLandscape"))

                        .EnableJavaScript = CBool(r("EnableJavaScript"))
                        .EnablePageCache = CBool(r("EnablePageCache"))
                        .EnableWebGL = CBool(r("EnableWebGL"))
                        .EnableFlash = CBool(r("EnableFlash"))
                        .EnableJavaApplets = CBool(r("EnableJavaApplets"))
                        .AllowJavaScriptClipboardAccess = CBool(r("AllowJavaScriptClipboardAccess"))
                        .DisableSameOriginPolicy = CBool(r("DisableSameOriginPolicy"))
                        .EnableGeoLocation = CBool(r("EnableGeoLocation"))
                        .EnableGraphicsAcceleration = CBool(r("EnableGraphicsAcceleration"))
                        .EnableHTML5AppCache = CBool(r("EnableHTML5AppCache"))
                        .EnableHTML5Databases = CBool(r("EnableHTML5Databases"))
                        .EnableLocalStorage = CBool(r("EnableLocalStorage"))
                        .EnableSessionStorage = CBool(r("EnableSessionStorage"))
                        .EnableDeveloperTools = CBool(r("EnableDeveloperTools"))
                        .DefaultFontSize = CInt(r("DefaultFontSize"))

                    End With

                    _devices.Add(dev)

                End While

            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Dispatches by device ID to a per-device reset. Any ID other than 4, 5 or 6 does nothing.
    ''' </summary>
    Public Sub resetToDefaults(ByVal id As Integer)
        Select Case id
            Case 4
                resetIPhone()
            Case 5
                resetIPad()
            Case 6
                resetResponsive()

        End Select

    End Sub

    Private Sub resetResponsive()

    End Sub

    Private Sub resetIPad()

    End Sub
    Private Sub resetIPhone()

    End Sub

    ''' <summary>
    ''' Runs a statement that returns no rows on the shared connection and disposes the command.
    ''' Exceptions pass to the caller. Callers build the statement text by joining integer IDs and
    ''' values into it.
    ''' </summary>
    Private Sub executeSQL(ByVal sql As String)

        Using c As New SQLiteCommand
            c.Connection = _conn
            c.CommandText = sql
            c.ExecuteNonQuery()
        End Using

    End Sub

    ''' <summary>
    ''' Adds a new clear_cache row on every call, so repeated calls leave several rows.
    ''' clearCacheResetFlag deletes by name and removes all of them at once.
    ''' </summary>
    Public Sub resetCacheOnNextRestart()
        executeSQL("INSERT INTO RestartFlags (FlagName, FlagValue) VALUES ('clear_cache', '1')")
    End Sub

    Public Sub clearCacheResetFlag()
        executeSQL("DELETE FROM RestartFlags WHERE FlagName = 'clear_cache'")
    End Sub

    ''' <summary>
    ''' Scans every RestartFlags row and returns True at the first clear_cache row whose value reads
    ''' as 1. Rows with other names are skipped, and an empty table gives False. Returning from
    ''' inside the Using blocks still disposes the reader and the command.
    ''' </summary>
    Public Function needToClearCache() As Boolean
        Using c As New SQLiteCommand
            c.Connection = _conn
            c.CommandText = "SELECT * FROM RestartFlags"


            Using r As SQLiteDataReader = c.ExecuteReader
                While r.Read()
                    Dim fn As Object = r("FlagName")

                    If fn = "clear_cache" Then
                        If (r("FlagValue") & "") = "1" Then
                            Return True
                        End If

                    End If
                End While

            End Using
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Reads and writes Resolution on the device row with ID 6. A stored 0 reads back as 14, the
    ''' same number loadResolution substitutes for id 0. The getter assumes the row exists: with no
    ''' row, Read returns False and reader(0) throws.
    ''' </summary>
    Public Property ResponsiveRez() As Integer
        Get
            Dim reader As SQLiteDataReader
            reader = executeDataReader("SELECT Resolution FROM Device WHERE ID = " & 6)
            reader.Read()
            Dim rez As Integer
            rez = reader(0)
            If rez = 0 Then
                rez = 14
            End If
            reader.Close()

            Return rez

        End Get
        Set(value As Integer)
            executeSQL("UPDATE Device SET Resolution = " & value & " WHERE ID = " & 6)
        End Set

    End Property
    ''' <summary>
    ''' Returns from the first matching row: True when PrefValue equals 1, False otherwise, and True
    ''' when no animateKB row exists. The setter only updates, so without a row the write changes
    ''' nothing and the getter keeps returning True.
    ''' </summary>
    Public Property animateKB() As Boolean
        Get
            Using c As New SQLiteCommand
                c.Connection = _conn
                c.CommandText = "SELECT * FROM GlobalPrefs WHERE PrefName = 'animateKB'"


                Using r As SQLiteDataReader = c.ExecuteReader
                    While r.Read()

                        If r("PrefValue") = "1" Then
                            Return True
                        Else
                            Return False
                        End If


                    End While

                End Using
            End Using
            Return True
        End Get
        Set(value As Boolean)
            Dim v As String

            If value Then
                v = "'1'"
            Else
                v = "'0'"
            End If

            executeSQL("UPDATE  GlobalPrefs SET PrefValue = " & v & " WHERE PrefName = 'animateKB'")
        End Set
    End Property


    ''' <summary>
    ''' Returns an open reader on the shared connection, positioned before the first row. The caller
    ''' must call Read or check HasRows, and must Close the reader or wrap it in Using.
    ''' </summary>
    Private Function executeDataReader(ByVal sql As String) As SQLiteDataReader
        Dim cmd As SQLiteCommand
        cmd = New SQLiteCommand
        cmd.Connection = _conn
        cmd.CommandText = sql

        Dim reader As SQLiteDataReader
        reader = cmd.ExecuteReader

        Return reader

    End Function

    ''' <summary>
    ''' Returns PrefValue from the first defaultPage row, or an empty string when there is none. The
    ''' loop body returns on its first pass. The setter binds the value as a parameter but only
    ''' updates, so nothing is stored until a defaultPage row exists.
    ''' </summary>
    Public Property defaultPage() As String
        Get
            Using c As New SQLiteCommand
                c.Connection = _conn
                c.CommandText = "SELECT * FROM GlobalPrefs WHERE PrefName = 'defaultPage'"

                Using r As SQLiteDataReader = c.ExecuteReader
                    While r.Read()
                        Return CStr(r("PrefValue"))
                    End While

                End Using

            End Using

            Return ""
        End Get
        Set(value As String)
            Using c As New SQLiteCommand
                c.Connection = _conn
                c.CommandText = "UPDATE  GlobalPrefs SET PrefValue = @v WHERE PrefName = 'defaultPage'"
                c.Parameters.Add(New SQLiteParameter("@v", value))
                c.ExecuteNonQuery()
            End Using
        End Set
    End Property

    Public Function getUserAgents(Optional ByVal customOnly As Boolean = False,
                                  Optional ByVal likeThis As String = "") As List(Of userAgent)

        Dim sql As String
        Dim reader As SQLiteDataReader
        Dim rv As New List(Of userAgent)
        sql = ""
        Dim likeSql As String

        ' Len gives an Integer that If treats as True when it is nonzero. An empty or Nothing
        ' likeThis therefore adds no filter and binds no @L parameter.
        If Len(likeThis) Then
            ' After the System = 0 filter the LIKE clause must join with AND. Without that filter
            ' it has to start the WHERE itself.
            If customOnly Then
                likeSql = "  AND Desc LIKE @L "
            Else
                likeSql = "  WHERE Desc LIKE @L "
            End If
        Else
            likeSql = ""
        End If


        If customOnly Then
            sql = "SELECT * FROM UserAgent WHERE System = 0" & likeSql
        Else
            sql = "SELECT * FROM UserAgent" & likeSql
        End If

        Dim cmd As New SQLiteCommand
        cmd.Connection = _conn
        cmd.CommandText = sql
        If Len(likeThis) Then
            ' The percent signs are added to the bound value, not the SQL text. A percent sign or
            ' underscore typed into likeThis therefore still acts as a wildcard inside the match.
            cmd.Parameters.Add(New SQLiteParameter("@L", "%" & likeThis & "%"))
        End If
        reader = cmd.ExecuteReader

        While reader.Read()
            rv.Add(New userAgent(CInt(reader("id")), CStr(reader("UA")), CStr(reader("Desc"))))
        End While

        reader.Close()

        Return rv

    End Function

    ''' <summary>
    ''' Returns every Favorites row in the order SQLite gives them. loadAllFavs returns the same
    ''' rows sorted by ID.
    ''' </summary>
    Public Function getFavorites() As List(Of favorite)

        Dim sql As String
        Dim reader As SQLiteDataReader
        Dim rv As New List(Of favorite)
        sql = ""
        sql = "SELECT * FROM Favorites"
        reader = executeDataReader(sql)

        While reader.Read()
            rv.Add(New favorite(CInt(reader("id")), CStr(reader("FavName")), CStr(reader("URL"))))
        End While

        reader.Close()

        Return rv

    End Function

    ''' <summary>
    ''' Returns the UA text of the matching row, or an empty string when no row has that ID. HasRows
    ''' gates the column read, so a missing ID never reaches reader("UA").
    ''' </summary>
    Public Function getUAByID(ByVal id As Integer) As String

        Dim reader As SQLiteDataReader
        reader = executeDataReader("SELECT * FROM UserAgent WHERE ID = " & id)
        reader.Read()

        Dim rv As String = ""

        If reader.HasRows Then
            rv = reader("UA")
        End If

        reader.Close()

        Return rv

    End Function
    ''' <summary>
    ''' Stores only the user agent ID. The UA text is looked up again by getSimdevices on the next
    ''' device load.
    ''' </summary>
    Public Sub setuserAgentForDevice(ByVal deviceID As Integer, ByVal userAgentID As Integer)

        executeSQL("UPDATE Device SET UserAgentID = " & userAgentID & " WHERE ID = " & deviceID)

    End Sub

    ''' <summary>
    ''' Writes the orientation number unchanged. getSimdevices reads it back into InitialOrientation
    ''' on the next load.
    ''' </summary>
    Public Sub setOrientationForDevice(ByVal deviceID As Integer, ByVal orient As Integer)

        executeSQL("UPDATE Device SET InitialOrientation = " & orient & " WHERE ID = " & deviceID)

    End Sub

    ''' <summary>
    ''' Writes all eleven options to one Device row in a single UPDATE, storing 1 for True and 0 for
    ''' False. chkPlugins goes into EnableFlash. EnableJavaApplets, EnableHTML5AppCache,
    ''' AllowJavaScriptClipboardAccess and EnableLandscape are not part of the statement and keep
    ''' their stored values.
    ''' </summary>
    Public Sub setBooleanOptionsForDevice(ByVal deviceID As Integer,
                                          ByVal chkJS As Boolean,
                                          ByVal chkSameOrigin As Boolean,
                                          ByVal chkGeo As Boolean,
                                          ByVal chkSQL As Boolean,
                                          ByVal chkLocal As Boolean,
                                          ByVal chkSession As Boolean,
                                          ByVal chkDevTools As Boolean,
                                          ByVal chkPageCache As Boolean,
                                          ByVal chkWebGL As Boolean,
                                          ByVal chkGraphics As Boolean,
                                          ByVal chkPlugins As Boolean)

        Dim stat As String = ""

        stat = stat & " SET EnableJavaScript = " & IIf(chkJS, 1, 0) & ","
        ' This column stores the opposite of its argument: chkSameOrigin True writes 0 and False
        ' writes 1.
        stat = stat & " DisableSameOriginPolicy = " & IIf(chkSameOrigin, 0, 1) & ","
        stat = stat & " EnableGeoLocation = " & IIf(chkGeo, 1, 0) & ","
        stat = stat & " EnableHTML5Databases = " & IIf(chkSQL, 1, 0) & ","
        stat = stat & " EnableLocalStorage = " & IIf(chkLocal, 1, 0) & ","
        stat = stat & " EnableSessionStorage = " & IIf(chkSession, 1, 0) & ","
        stat = stat & " EnablePageCache = " & IIf(chkPageCache, 1, 0) & ","
        stat = stat & " EnableWebGL = " & IIf(chkWebGL, 1, 0) & ","
        stat = stat & " EnableGraphicsAcceleration = " & IIf(chkGraphics, 1, 0) & ","
        stat = stat & " EnableFlash = " & IIf(chkPlugins, 1, 0) & ","

        ' The last assignment has no trailing comma, so the SET list ends cleanly before the WHERE
        ' clause.
        stat = stat & " EnableDeveloperTools = " & IIf(chkDevTools, 1, 0)

        executeSQL("UPDATE Device " & stat & " WHERE ID = " & deviceID)

    End Sub

    ''' <summary>
    ''' Deleting an ID with no row changes nothing and raises no error. A device still pointing at
    ''' the deleted ID gets an empty UA string from getUAByID on its next load.
    ''' </summary>
    Public Sub deleteUA(ByVal id As Integer)

        executeSQL("DELETE FROM UserAgent WHERE ID = " & id)

    End Sub
    ''' <summary>
    ''' Favorites are numbered by position in ID order in getFavAddress, so deleting one shifts the
    ''' numbers of all favorites after it.
    ''' </summary>
    Public Sub deleteFav(ByVal id As Integer)

        executeSQL("DELETE FROM Favorites WHERE ID = " & id)

    End Sub
    ''' <summary>
    ''' loadResolution falls back to the row with ID 1 when asked for an ID that has been deleted
    ''' here.
    ''' </summary>
    Public Sub deleteRez(ByVal id As Integer)

        executeSQL("DELETE FROM Resolutions WHERE ID = " & id)

    End Sub

    ''' <summary>
    ''' HasRows answers without reading a row, so the reader can be closed straight away.
    ''' </summary>
    Public Function userAgentExists(ByVal id As Integer) As Boolean

        Dim reader As SQLiteDataReader
        reader = executeDataReader("SELECT * FROM UserAgent WHERE ID = " & id)
        Dim rv As Boolean = reader.HasRows
        reader.Close()
        Return rv

    End Function

    ''' <summary>
    ''' Returns Nothing when no UserAgent row has that ID, the same check getUAByID makes.
    ''' </summary>
    Public Function loadUA(ByVal id As Integer) As userAgent

        Dim reader As SQLiteDataReader
        reader = executeDataReader("SELECT * FROM UserAgent WHERE ID = " & id)
        reader.Read()

        Dim rv As userAgent = Nothing

        If reader.HasRows Then
            rv = New userAgent(CInt(reader("id")), CStr(reader("ua")), CStr(reader("desc")))
        End If

        reader.Close()

        Return rv

    End Function
    ''' <summary>
    ''' Returns Nothing when no Favorites row has that ID.
    ''' </summary>
    Public Function loadFav(ByVal id As Integer) As favorite

        Dim reader As SQLiteDataReader
        reader = executeDataReader("SELECT * FROM Favorites WHERE ID = " & id)
        reader.Read()

        Dim rv As favorite = Nothing

        If reader.HasRows Then
            rv = New favorite(CInt(reader("id")), CStr(reader("FavName")), CStr(reader("URL")))
        End If

        reader.Close()

        Return rv

    End Function
    ''' <summary>
    ''' Returns every favorite in ascending ID order, or an empty list. This is the order
    ''' getFavAddress counts through, so position n in this list is favorite number n there.
    ''' </summary>
    Public Function loadAllFavs() As List(Of favorite)
        Dim favs As New List(Of favorite)

        Dim reader As SQLiteDataReader
        reader = executeDataReader("SELECT * FROM Favorites ORDER BY ID ASC")

        Dim rv As favorite

        If reader.HasRows Then
            While reader.Read()
                rv = New favorite(CInt(reader("id")), CStr(reader("FavName")), CStr(reader("URL")))
                favs.Add(rv)
            End While

        End If

        reader.Close()

        Return favs

    End Function
    ''' <summary>
    ''' An id of 0 is read as 14, and any id with no Resolutions row falls back to the row with ID
    ''' 1. Example: loadResolution(0) looks up 14, and if 14 has been deleted it returns row 1. If
    ''' row 1 is also missing, the fallback Read finds nothing and the column read throws.
    ''' </summary>
    Public Function loadResolution(ByVal id As Integer) As resolution
        If id = 0 Then
            id = 14
        End If


        Dim reader As SQLiteDataReader
        reader = executeDataReader("SELECT * FROM Resolutions WHERE ID = " & id)
        reader.Read()

        Dim rv As resolution = Nothing

        If reader.HasRows Then
            rv = New resolution(CInt(reader("id")), CInt(reader("Width")), CInt(reader("Height")), reader("Notes") & "", CBool(reader("System")))
        Else
            ' Closes the empty first reader before opening the fallback query. The Close after the
            ' If then closes whichever reader is current.
            reader.Close()
            reader = executeDataReader("SELECT * FROM Resolutions WHERE ID = 1")
            reader.Read()
            rv = New resolution(CInt(reader("id")), CInt(reader("Width")), CInt(reader("Height")), reader("Notes") & "", CBool(reader("System")))

        End If

        reader.Close()

        Return rv

    End Function
    ''' <summary>
    ''' Inserts a user agent with System = 0, the value getUserAgents filters on when customOnly is
    ''' True. Returns True when the insert completes and False on any exception, and the exception
    ''' itself is discarded.
    ''' </summary>
    Public Function addUA(ByVal desc As String,
                          ByVal str As String) As Boolean

        Dim c As SQLiteCommand = New SQLiteCommand
        Dim rv As Boolean = False

        Try
            With c
                .Connection = _conn
                .CommandText = "INSERT INTO UserAgent (Desc, UA, System) VALUES (@D, @U, @S)"

                Dim d As New SQLiteParameter("@D", desc)
                Dim s As New SQLiteParameter("@U", str)
                Dim z As New SQLiteParameter("@S", 0)

                .Parameters.Add(d)
                .Parameters.Add(s)
                .Parameters.Add(z)
                .Prepare()

            End With

            c.ExecuteNonQuery()

            rv = True

        Catch
            rv = False
        Finally
            c = Nothing

        End Try

        Return rv

    End Function
    ''' <summary>
    ''' Returns True when the insert completes and False on any exception. The new row's ID is not
    ''' returned, so callers find the row through getFavorites or loadAllFavs.
    ''' </summary>
    Public Function addFav(ByVal favName As String,
                           ByVal url As String) As Boolean

        Dim c As SQLiteCommand = New SQLiteCommand
        Dim rv As Boolean = False

        Try
            With c
                .Connection = _conn
                .CommandText = "INSERT INTO Favorites (FavName, URL) VALUES (@F, @U)"

                Dim f As New SQLiteParameter("@F", favName)
                Dim u As New SQLiteParameter("@U", url)

                .Parameters.Add(f)
                .Parameters.Add(u)
                .Prepare()

            End With

            c.ExecuteNonQuery()

            rv = True

        Catch
            rv = False
        Finally
            c = Nothing

        End Try

        Return rv

    End Function

    ''' <summary>
    ''' Sets Seq to the current largest ID plus one, inserts the row, then returns MAX(ID) read
    ''' after the insert as the new row's ID. Any failure returns 0. Example: with IDs up to 20, Seq
    ''' becomes 21 and the method returns whatever MAX(ID) then reads. On an empty table MAX(ID) is
    ''' NULL, the assignment to seq throws, and 0 is returned without inserting.
    ''' </summary>
    Public Function addRez(ByVal rezWidth As Integer,
                           ByVal rezHeight As Integer,
                           ByVal rezNotes As String) As Integer
        Dim c As SQLiteCommand = New SQLiteCommand
        Dim r As SQLiteDataReader
        Dim rv As Integer = 0

        Try
            r = executeDataReader("SELECT MAX(ID) FROM Resolutions")
            r.Read()

            Dim seq As Integer
            Dim newID As Integer

            seq = r(0)
            r.Close()
            seq = seq + 1

            With c
                .Connection = _conn
                .CommandText = "INSERT INTO Resolutions (Width, Height, Notes, Seq) VALUES (@W, @H, @N, @S)"

                Dim rW As New SQLiteParameter("@W", rezWidth)
                Dim rH As New SQLiteParameter("@H", rezHeight)
                Dim rN As New SQLiteParameter("@N", rezNotes)
                Dim rS As New SQLiteParameter("@S", seq)

                .Parameters.Add(rW)
                .Parameters.Add(rH)
                .Parameters.Add(rN)
                .Parameters.Add(rS)

                .Prepare()

            End With

            c.ExecuteNonQuery()
            r = executeDataReader("SELECT MAX(ID) FROM Resolutions")
            r.Read()

            newID = r(0)
            r.Close()

            rv = newID

        Catch
            rv = 0
        Finally
            c = Nothing

        End Try

        Return rv

    End Function
    ''' <summary>
    ''' Updates name and URL on the row with that ID, with both values bound as parameters. Only an
    ''' exception gives False, so an ID with no row updates nothing and still returns True.
    ''' </summary>
    Public Function editFav(ByVal id As Integer,
                            ByVal favName As String,
                            ByVal url As String) As Boolean

        Dim c As SQLiteCommand = New SQLiteCommand
        Dim rv As Boolean = False

        Try
            With c
                .Connection = _conn
                .CommandText = "UPDATE Favorites SET FavName = @F, URL = @U WHERE ID = " & id

                Dim f As New SQLiteParameter("@F", favName)
                Dim u As New SQLiteParameter("@U", url)

                .Parameters.Add(f)
                .Parameters.Add(u)
                .Prepare()

            End With

            c.ExecuteNonQuery()

            rv = True

        Catch
            rv = False
        Finally
            c = Nothing

        End Try

        Return rv

    End Function

    ''' <summary>
    ''' Returns every resolution ordered by Seq, the value addRez sets. A NULL in Notes becomes an
    ''' empty string.
    ''' </summary>
    Public Function getResolutions() As List(Of resolution)

        Dim sql As String
        Dim reader As SQLiteDataReader
        Dim rv As New List(Of resolution)
        sql = ""
        sql = "SELECT * FROM Resolutions ORDER BY Seq ASC"
        reader = executeDataReader(sql)

        While reader.Read()
            rv.Add(New resolution(CInt(reader("id")), CInt(reader("Width")), CInt(reader("Height")), CStr(reader("Notes") & ""), CBool(reader("System"))))
        End While

        reader.Close()

        Return rv

    End Function

    ''' <summary>
    ''' Returns the URL of the favNum-th favorite, counting from 1 in ascending ID order, the same
    ''' order as loadAllFavs. Example: with favorites of IDs 3, 7 and 9, favNum 2 returns the URL of
    ''' ID 7. A favNum of 0 or less, or one past the count, sounds the system beep and returns an
    ''' empty string.
    ''' </summary>
    Public Function getFavAddress(ByVal favNum As Integer) As String
        Using r As SQLiteDataReader = executeDataReader("SELECT * FROM Favorites ORDER BY ID ASC")
            Dim i As Integer = 0

            While r.Read
                i += 1
                If i = favNum Then
                    Return CStr(r("URL"))
                End If
            End While
        End Using
        Beep()
        Return ""
    End Function
    ''' <summary>
    ''' Inserts one RefreshDirs row with the path bound as a parameter. Returns True on success and
    ''' False on any exception. The path is stored as given, with no check that the folder exists.
    ''' </summary>
    Public Function addDir(ByVal dir As String) As Boolean
        Dim c As SQLiteCommand = New SQLiteCommand
        Dim rv As Boolean = False

        Try
            With c
                .Connection = _conn

                .CommandText = "INSERT INTO RefreshDirs (Dir) VALUES (@D)"

                Dim d As New SQLiteParameter("@D", dir)

                .Parameters.Add(d)
                .Prepare()

            End With

            c.ExecuteNonQuery()

            rv = True

        Catch
            rv = False
        Finally
            c = Nothing

        End Try

        Return rv

    End Function

    ''' <summary>
    ''' Returns every stored directory with its row ID, which is the ID deleteRefreshDir takes.
    ''' </summary>
    Public Function getRefreshDirs() As List(Of refreshDir)
        Dim rv As New List(Of refreshDir)

        Dim reader As SQLiteDataReader = executeDataReader("SELECT * FROM RefreshDirs")

        While reader.Read
            rv.Add(New refreshDir(CInt(reader("ID")), CStr(reader("Dir"))))
        End While

        reader.Close()

        Return rv

    End Function

    Public Sub deleteRefreshDir(ByVal id As Integer)
        executeSQL("DELETE FROM RefreshDirs WHERE ID = " & id)

    End Sub

    ''' <summary>
    ''' Parses Lat and Lon with the invariant culture, matching how setLatLon writes them, so a
    ''' decimal point round-trips under any system locale. Exceptions are swallowed. If reading Lat
    ''' succeeds but Lon fails, lat is updated and lon keeps the value passed in.
    ''' </summary>
    Public Sub getLatLon(ByRef lat As Double, ByRef lon As Double)
        Try
            Dim reader As SQLiteDataReader = executeDataReader("SELECT PrefValue FROM GlobalPrefs WHERE PrefName = 'Lat'")
            reader.Read()
            lat = Double.Parse(reader("PrefValue"), Globalization.CultureInfo.InvariantCulture)
            reader.Close()
            reader = executeDataReader("SELECT PrefValue FROM GlobalPrefs WHERE PrefName = 'Lon'")
            reader.Read()
            lon = Double.Parse(reader("PrefValue"), Globalization.CultureInfo.InvariantCulture)
            reader.Close()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes both numbers as invariant-culture text, so 1.5 is stored as 1.5 rather than 1,5 under
    ''' a comma locale. Both writes only update, so missing Lat or Lon rows are not created.
    ''' Failures are ignored, and if the first update succeeds but the second throws, only Lat
    ''' changes.
    ''' </summary>
    Public Sub setLatLon(ByVal lat As Double, ByVal lon As Double)
        Try
            executeSQL("UPDATE GlobalPrefs SET PrefValue = " & lat.ToString(Globalization.CultureInfo.InvariantCulture) & " WHERE PrefName = 'Lat'")
            executeSQL("UPDATE GlobalPrefs SET PrefValue = " & lon.ToString(Globalization.CultureInfo.InvariantCulture) & " WHERE PrefName = 'Lon'")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the stored value as an Integer, or 0 when no row exists. The setter only updates, so
    ''' without a ShowScrollBars row the write changes nothing.
    ''' </summary>
    Public Property ShowScrollBars() As Integer
        Get
            Dim rv As Integer = 0
            Using r = executeDataReader("SELECT PrefValue FROM GlobalPrefs WHERE PrefName = 'ShowScrollBars'")
                If r.HasRows Then
                    r.Read()
                    rv = CInt(r(0))
                End If
            End Using
            Return rv


        End Get
        Set(value As Integer)
            executeSQL("UPDATE GlobalPrefs SET PrefValue = " & value & " WHERE PrefName = 'ShowScrollBars'")
        End Set


    End Property

    ''' <summary>
    ''' Returns the stored SSDir when that folder exists, and otherwise the quick_screen_shots
    ''' folder beside the executable. When there is no SSDir row at all it returns the
    ''' getScreenShotPath folder under local application data instead, so the two fallbacks differ.
    ''' The getter never writes.
    ''' </summary>
    Public Property screenShotDir() As String
        Get
            Dim rv As String = ""
            Using r = executeDataReader("SELECT PrefValue FROM GlobalPrefs WHERE PrefName = 'SSDir'")
                If r.HasRows Then
                    r.Read()
                    rv = CStr(r(0))
                    If Not My.Computer.FileSystem.DirectoryExists(rv) Then
                        rv = My.Application.Info.DirectoryPath & "\quick_screen_shots"
                    End If


                Else
                    ' Goes through the global instance in PlumGlobals rather than Me.
                    ' getScreenShotPath reads no instance state, so either instance gives the same
                    ' path.
                    rv = PlumGlobals.dataAccess.getScreenShotPath()
                End If

            End Using


            Return rv
        End Get

        Set(value As String)
            ' Makes sure an SSDir row exists so the UPDATE below has a row to change. It can also
            ' set ssDirWasJustReset when the old folder is gone, even though value replaces the
            ' path right after.
            establishDefaultSSDir()
            Using c As New SQLiteCommand
                c.Connection = _conn
                c.CommandText = "UPDATE GlobalPrefs SET PrefValue = @v WHERE PrefName = 'SSDir'"
                c.Parameters.Add(New SQLiteParameter("@v", value))
                c.ExecuteNonQuery()
            End Using
        End Set

    End Property

    ''' <summary>
    ''' Handles three cases from the stored SSDir. A row naming an existing folder leaves everything
    ''' unchanged. A row naming a missing folder is updated to the quick_screen_shots folder beside
    ''' the executable and sets PlumGlobals.ssDirWasJustReset. With no row, one is inserted with
    ''' that same default and the flag is left alone. Example: an SSDir pointing at a deleted folder
    ''' becomes the default path and the flag turns True.
    ''' </summary>
    Public Sub establishDefaultSSDir()
        Dim reader As SQLiteDataReader
        Dim doUpdate As Boolean = True
        Dim cfgDir As String = ""
        Dim weForced As Boolean = False
        Dim addMode As Boolean = False

        reader = executeDataReader("SELECT PrefValue FROM GlobalPrefs WHERE PrefName = 'SSDir'")
        If reader.HasRows Then
            reader.Read()
            cfgDir = reader(0)
            If My.Computer.FileSystem.DirectoryExists(cfgDir) Then
                doUpdate = False
            Else
                doUpdate = True
                weForced = True
            End If

        Else
            addMode = True
            doUpdate = True
            weForced = False

        End If

        ' The reader is closed before either write below runs on the connection.
        reader.Close()

        If doUpdate Then
            If weForced Then
                PlumGlobals.ssDirWasJustReset = True
            End If
            Dim dir As String
            dir = My.Application.Info.DirectoryPath & "\quick_screen_shots"
            If addMode Then
                Using c As New SQLiteCommand
                    c.Connection = _conn
                    c.CommandText = "INSERT INTO GlobalPrefs (PrefName, PrefValue) VALUES ('SSDir', @d)"
                    c.Parameters.Add(New SQLiteParameter("@d", dir))
                    c.ExecuteNonQuery()
                End Using
            Else
                Using c As New SQLiteCommand
                    c.Connection = _conn
                    c.CommandText = "UPDATE GlobalPrefs SET PrefValue = @d WHERE PrefName = 'SSDir'"
                    c.Parameters.Add(New SQLiteParameter("@d", dir))
                    c.ExecuteNonQuery()
                End Using

            End If


        End If
    End Sub

    ''' <summary>
    ''' After this call, every member that queries fails, because the connection is closed and no
    ''' member reopens it.
    ''' </summary>
    Public Sub closeDB()
        If Not _conn Is Nothing Then
            _conn.Close()
        End If

    End Sub

    ''' <summary>
    ''' Checking first keeps repeated calls from adding more than one Expired row with value 1.
    ''' </summary>
    Public Sub setExpiredFlag()

        If expiredFlagSet() Then
            Return
        End If

        executeSQL("INSERT INTO GlobalPrefs (PrefName, PrefValue) VALUES ('Expired', 1)")

    End Sub

    ''' <summary>
    ''' True only for an Expired row whose value is 1. A row holding any other value counts as
    ''' unset.
    ''' </summary>
    Public Function expiredFlagSet() As Boolean
        Dim reader As SQLiteDataReader
        reader = executeDataReader("SELECT * FROM GlobalPrefs WHERE PrefName = 'Expired' AND PrefValue = 1")
        Dim rv As Boolean = reader.HasRows
        reader.Close()
        Return rv

    End Function

    'VS 2012 integration skip option below
    Public Function skipVS2012Check() As Boolean
        ' True when a SkipVS row with value 1 exists. setVSIntegrationSkipFlag inserts such a row
        ' and clearVSIntegrationSkipFlag deletes every SkipVS row.
        Dim rv As Boolean
        Dim reader As SQLiteDataReader
        reader = executeDataReader("SELECT * FROM GlobalPrefs WHERE PrefName = 'SkipVS' AND PrefValue = 1")
        If reader.HasRows Then
            rv = True
        Else
            rv = False

        End If
        reader.Close()

        Return rv
    End Function

    Public Function skipVS2013Check() As Boolean
        ' Same test as skipVS2012Check, applied to rows named SkipVS2013 and paired with
        ' setVSIntegration2013SkipFlag and clearVSIntegration2013SkipFlag.
        Dim rv As Boolean
        Dim reader As SQLiteDataReader
        reader = executeDataReader("SELECT * FROM GlobalPrefs WHERE PrefName = 'SkipVS2013' AND PrefValue = 1")
        If reader.HasRows Then
            rv = True
        Else
            rv = False

        End If
        reader.Close()

        Return rv
    End Function

    Public Sub setVSIntegrationSkipFlag()
        ' Inserts without checking, so each call adds another SkipVS row. The check stays True
        ' until clearVSIntegrationSkipFlag removes all of them by name.
        executeSQL("INSERT INTO GlobalPrefs (PrefName, PrefValue) VALUES ('SkipVS', 1)")
    End Sub
    Public Sub clearVSIntegrationSkipFlag()
        executeSQL("DELETE FROM GlobalPrefs WHERE PrefName = 'SkipVS'")
    End Sub

    Public Sub setVSIntegration2013SkipFlag()
        ' Also inserts without checking. clearVSIntegration2013SkipFlag deletes every SkipVS2013
        ' row at once.
        executeSQL("INSERT INTO GlobalPrefs (PrefName, PrefValue) VALUES ('SkipVS2013', 1)")
    End Sub
    Public Sub clearVSIntegration2013SkipFlag()
        executeSQL("DELETE FROM GlobalPrefs WHERE PrefName = 'SkipVS2013'")
    End Sub

    ''' <summary>
    ''' Reads the database only on the first call and after setShowFingertipCursors marks the cache
    ''' stale; other calls return the cached value. A missing row means True, and a row means True
    ''' only when its value equals 1. Example: after setShowFingertipCursors(False), the next call
    ''' reads 0, caches False and returns it, and later calls skip the database.
    ''' </summary>
    Public Function showFingertipCursors() As Boolean
        If _showFingertipCursorsDirty Then
            ' The flag is cleared before the query runs. If the query throws, later calls return
            ' the old cached value without trying again.
            _showFingertipCursorsDirty = False
            Using reader As SQLiteDataReader = executeDataReader("SELECT * FROM GlobalPrefs WHERE PrefName = 'ShowFingerCursor'")
                If reader.HasRows Then
                    reader.Read()

                    If reader("PrefValue") = 1 Then
                        _showFingertipCursors = True
                        Return True
                    Else
                        _showFingertipCursors = False
                        Return False
                    End If
                Else
                    _showFingertipCursors = True
                    Return True

                End If
            End Using


        Else
            Return _showFingertipCursors
        End If

    End Function


    ''' <summary>
    ''' Marks the cache stale, then checks for the row and updates it or inserts it with 1 or 0. The
    ''' INSERT lists PrefValue before PrefName, so the value comes first in VALUES.
    ''' </summary>
    Public Sub setShowFingertipCursors(ByVal b As Boolean)
        _showFingertipCursorsDirty = True
        Dim reader As SQLiteDataReader
        reader = executeDataReader("SELECT * FROM GlobalPrefs WHERE PrefName = 'ShowFingerCursor'")
        Dim found As Boolean = reader.HasRows
        reader.Close()
        If found Then
            executeSQL("UPDATE GlobalPrefs SET PrefValue = " & IIf(b, 1, 0) & " WHERE PrefName = 'ShowFingerCursor'")
        Else
            executeSQL("INSERT INTO GlobalPrefs (PrefValue, PrefName) VALUES (" & IIf(b, 1, 0) & "," & "'ShowFingerCursor')")
        End If
    End Sub

    ''' <summary>
    ''' Same upsert and stale marking as setShowFingertipCursors, under the SimTouchEvents name, so
    ''' the next simTouchEvents call rereads the stored value.
    ''' </summary>
    Public Sub setSimTouchEvents(ByVal b As Boolean)
        _simTouchEventsDirty = True
        Dim reader As SQLiteDataReader
        reader = executeDataReader("SELECT * FROM GlobalPrefs WHERE PrefName = 'SimTouchEvents'")
        Dim found As Boolean = reader.HasRows
        reader.Close()
        If found Then
            executeSQL("UPDATE GlobalPrefs SET PrefValue = " & IIf(b, 1, 0) & " WHERE PrefName = 'SimTouchEvents'")
        Else
            executeSQL("INSERT INTO GlobalPrefs (PrefValue, PrefName) VALUES (" & IIf(b, 1, 0) & "," & "'SimTouchEvents')")
        End If
    End Sub


    ''' <summary>
    ''' Same caching as showFingertipCursors, except that a missing row means False instead of True.
    ''' </summary>
    Public Function simTouchEvents() As Boolean
        If _simTouchEventsDirty Then
            _simTouchEventsDirty = False
            Using r As SQLiteDataReader = executeDataReader("SELECT * FROM GlobalPrefs WHERE PrefName = 'SimTouchEvents'")
                If r.HasRows Then
                    r.Read()

                    If r("PrefValue") = 1 Then
                        _simTouchEvents = True
                        Return True
                    Else
                        _simTouchEvents = False
                        Return False
                    End If
                Else
                    _simTouchEvents = False
                    Return False

                End If

            End Using
        Else
            Return _simTouchEvents
        End If

    End Function

    ''' <summary>
    ''' Rereads GlobalPrefs on every get and converts the stored value to Boolean, so 0 gives False
    ''' and any other number gives True. A missing row gives False. The setter keeps its
    ''' existence-check reader open while it updates or inserts 1 or 0, and closes it afterwards.
    ''' </summary>
    Public Property DisableHotKeys() As Boolean
        Get
            Dim reader As SQLiteDataReader
            reader = executeDataReader("SELECT * FROM GlobalPrefs WHERE PrefName = 'DisableHotKeys'")
            If reader.HasRows Then
                reader.Read()

                _DisableHotKeys = reader("PrefValue")


            Else
                _DisableHotKeys = False


            End If
            reader.Close()
            Return _DisableHotKeys
        End Get
        Set(value As Boolean)
            _DisableHotKeys = value
            Dim reader As SQLiteDataReader
            reader = executeDataReader("SELECT * FROM GlobalPrefs WHERE PrefName = 'DisableHotKeys'")
            If reader.HasRows Then
                executeSQL("UPDATE GlobalPrefs SET PrefValue = " & IIf(value, 1, 0) & " WHERE PrefName = 'DisableHotKeys'")
            Else
                executeSQL("INSERT INTO GlobalPrefs (PrefName, PrefValue) VALUES ('DisableHotKeys'," & IIf(value, 1, 0) & ")")
            End If
            reader.Close()

        End Set
    End Property

    ''' <summary>
    ''' Same read and upsert pattern as DisableHotKeys under the AllowTextSelection name, and it
    ''' also reads False when no row exists.
    ''' </summary>
    Public Property AllowTextSelection() As Boolean
        Get
            Dim reader As SQLiteDataReader
            reader = executeDataReader("SELECT * FROM GlobalPrefs WHERE PrefName = 'AllowTextSelection'")
            If reader.HasRows Then
                reader.Read()

                _AllowTextSelection = reader("PrefValue")


            Else
                _AllowTextSelection = False


            End If
            reader.Close()
            Return _AllowTextSelection
        End Get
        Set(value As Boolean)
            _AllowTextSelection = value
            Dim reader As SQLiteDataReader
            reader = executeDataReader("SELECT * FROM GlobalPrefs WHERE PrefName = 'AllowTextSelection'")
            If reader.HasRows Then
                executeSQL("UPDATE GlobalPrefs SET PrefValue = " & IIf(value, 1, 0) & " WHERE PrefName = 'AllowTextSelection'")
            Else
                executeSQL("INSERT INTO GlobalPrefs (PrefName, PrefValue) VALUES ('AllowTextSelection'," & IIf(value, 1, 0) & ")")
            End If
            reader.Close()

        End Set
    End Property

    ''' <summary>
    ''' Same read and upsert pattern under the SSEffect name, except that a missing row reads as
    ''' True.
    ''' </summary>
    Public Property SSEffect() As Boolean
        Get
            Dim reader As SQLiteDataReader
            reader = executeDataReader("SELECT * FROM GlobalPrefs WHERE PrefName = 'SSEffect'")
            If reader.HasRows Then
                reader.Read()
                _ssEffect = reader("PrefValue")


            Else
                _ssEffect = True


            End If
            reader.Close()
            Return _ssEffect
        End Get
        Set(value As Boolean)
            _ssEffect = value
            Dim reader As SQLiteDataReader
            reader = executeDataReader("SELECT * FROM GlobalPrefs WHERE PrefName = 'SSEffect'")
            If reader.HasRows Then
                executeSQL("UPDATE GlobalPrefs SET PrefValue = " & IIf(value, 1, 0) & " WHERE PrefName = 'SSEffect'")
            Else
                executeSQL("INSERT INTO GlobalPrefs (PrefName, PrefValue) VALUES ('SSEffect'," & IIf(value, 1, 0) & ")")
            End If
            reader.Close()
        End Set

    End Property

    ''' <summary>
    ''' Get returns the stored text, or an empty string when there is no email row.
    ''' </summary>
    Public Property email() As String
        Get

            Dim reader As SQLiteDataReader
            reader = executeDataReader("SELECT * FROM GlobalPrefs WHERE PrefName = 'email'")
            Dim rv As String

            If reader.HasRows Then

                reader.Read()
                rv = CStr(reader("PrefValue"))

            Else
                rv = ""

            End If

            reader.Close()

            Return rv

        End Get
        Set(value As String)
            Dim c As SQLiteCommand
            c = New SQLiteCommand
            c.Connection = _conn

            Dim reader As SQLiteDataReader
            reader = executeDataReader("SELECT * FROM GlobalPrefs WHERE PrefName = 'email'")

            ' The existence check chooses between INSERT and UPDATE, so a single email row is
            ' kept. The value is bound as a parameter in both branches and stored exactly as
            ' given.
            If Not reader.HasRows Then

                c.CommandText = "INSERT INTO GlobalPrefs (PrefName, PrefValue) VALUES ('email', @e)"

                Dim e As New SQLiteParameter("@e", value)

                c.Parameters.Add(e)
                c.ExecuteNonQuery()
                c.Dispose()

            Else

                c.CommandText = "UPDATE GlobalPrefs SET PrefValue = @e WHERE PrefName = 'email'"

                Dim e As New SQLiteParameter("@e", value)

                c.Parameters.Add(e)
                c.ExecuteNonQuery()
                c.Dispose()

            End If

            reader.Close()

        End Set
    End Property

    ''' <summary>
    ''' Returns the stored PrefValue. When no row exists, it stores prefDefaultValue under that name
    ''' and returns it, so a later call returns the stored value instead of the default. The value
    ''' comes back as whatever type the provider gives for the column, so callers convert it.
    ''' Example: doSchemaUpgradeChecks asks for schema_version with default 0 and, on a database
    ''' without that row, gets 0 and creates a row holding 0.
    ''' </summary>
    Public Function getGlobalPref(ByVal prefName As String, ByVal prefDefaultValue As Object) As Object

        Dim reader As SQLiteDataReader

        Dim q As New SQLiteCommand
        q.Connection = _conn
        q.CommandText = "SELECT * FROM GlobalPrefs WHERE PrefName = @n"
        q.Parameters.Add(New SQLiteParameter("@n", prefName))
        reader = q.ExecuteReader
        Dim rv As Object

        If reader.HasRows Then

            reader.Read()
            rv = reader("PrefValue")

        Else
            ' The insert runs on the shared connection while the lookup reader is still open; the
            ' reader is closed only after it.
            rv = prefDefaultValue
            Dim c As SQLiteCommand
            c = New SQLiteCommand
            c.Connection = _conn

            c.CommandText = "INSERT INTO GlobalPrefs (PrefName, PrefValue) VALUES (@n, @v)"

            Dim n As New SQLiteParameter("@n", prefName)
            Dim v As New SQLiteParameter("@v", prefDefaultValue)

            c.Parameters.Add(n)
            c.Parameters.Add(v)
            c.ExecuteNonQuery()
            c.Dispose()

        End If

        reader.Close()

        Return rv

    End Function
    ''' <summary>
    ''' Inserts a row when none matches prefname, and otherwise updates every row with that name.
    ''' Name and value are bound as parameters in both branches, so any text or number is stored
    ''' without being joined into the SQL.
    ''' </summary>
    Public Sub setGlobalPref(ByVal prefname As String, ByVal prefValue As Object)

        Dim c As SQLiteCommand
        c = New SQLiteCommand
        c.Connection = _conn

        Dim reader As SQLiteDataReader
        Dim q As New SQLiteCommand
        q.Connection = _conn
        q.CommandText = "SELECT * FROM GlobalPrefs WHERE PrefName = @n"
        q.Parameters.Add(New SQLiteParameter("@n", prefname))
        reader = q.ExecuteReader
        Dim n As SQLiteParameter = Nothing
        Dim v As SQLiteParameter = Nothing


        If Not reader.HasRows Then

            c.CommandText = "INSERT INTO GlobalPrefs (PrefName, PrefValue) VALUES (@n, @v)"

            n = New SQLiteParameter("@n", prefname)
            v = New SQLiteParameter("@v", prefValue)

            c.Parameters.Add(n)
            c.Parameters.Add(v)
            c.ExecuteNonQuery()
            c.Dispose()

        Else

            c.CommandText = "UPDATE GlobalPrefs SET PrefValue = @v WHERE PrefName = @n"

            n = New SQLiteParameter("@n", prefname)
            v = New SQLiteParameter("@v", prefValue)

            c.Parameters.Add(n)
            c.Parameters.Add(v)
            c.ExecuteNonQuery()
            c.Dispose()

        End If

        reader.Close()

    End Sub


    ''' <summary>
    ''' Reads and writes the GlobalPrefs row named serial with the same insert-or-update logic as
    ''' email. An absent row reads as an empty string.
    ''' </summary>
    Public Property aWebKitVersion() As String
        Get

            Dim reader As SQLiteDataReader

            reader = executeDataReader("SELECT * FROM GlobalPrefs WHERE PrefName = 'serial'")
            Dim rv As String

            If reader.HasRows Then

                reader.Read()
                rv = CStr(reader("PrefValue"))

            Else
                rv = ""

            End If

            reader.Close()

            Return rv

        End Get
        Set(value As String)
            Dim c As SQLiteCommand
            c = New SQLiteCommand
            c.Connection = _conn

            Dim reader As SQLiteDataReader
            reader = executeDataReader("SELECT * FROM GlobalPrefs WHERE PrefName = 'serial'")

            If Not reader.HasRows Then

                c.CommandText = "INSERT INTO GlobalPrefs (PrefName, PrefValue) VALUES ('serial', @e)"

                Dim e As New SQLiteParameter("@e", value)

                c.Parameters.Add(e)
                c.ExecuteNonQuery()
                c.Dispose()

            Else

                c.CommandText = "UPDATE GlobalPrefs SET PrefValue = @e WHERE PrefName = 'serial'"

                Dim e As New SQLiteParameter("@e", value)

                c.Parameters.Add(e)
                c.ExecuteNonQuery()
                c.Dispose()

            End If

            reader.Close()

        End Set
    End Property


    ''' <summary>
    ''' Posts the email as JSON and applies the JSON reply to PlumGlobals. Returns False on a non-OK
    ''' status or any exception, and True once a reply has been decoded and applied.
    ''' </summary>
    Public Function checkTrial(ByVal email As String) As Boolean
        Dim serializer As New JavaScriptSerializer()

        Dim m As New CheckTrialMessage

        m.email = email

        Try

            Dim http As WebRequest = WebRequest.Create("http://www.studio-vendor.example/LicenseServer/check_trial.ashx")
            Dim enc As New System.Text.UTF8Encoding

            Dim sz As String = serializer.Serialize(m)

            ' This replaces the process-wide certificate callback for every later HTTPS request,
            ' not just this one. AcceptAllCertifications accepts a certificate only when there are
            ' no policy errors.
            ServicePointManager.ServerCertificateValidationCallback =
                New System.Net.Security.RemoteCertificateValidationCallback(AddressOf AcceptAllCertifications)

            Dim bytes() As Byte = enc.GetBytes(sz)

            With http
                .ContentType = "application/json"
                .Method = "POST"
                .ContentLength = bytes.Length
                ' KeepAlive False asks for the connection to be closed after this single exchange
                ' instead of being kept for reuse.
                DirectCast(http, HttpWebRequest).KeepAlive = False
            End With


            ' The body has to be written and its stream closed before GetResponse, which sends the
            ' request and waits for the reply.
            Using outStream As IO.Stream = http.GetRequestStream()
                outStream.Write(bytes, 0, bytes.Length)
            End Using

            Using respInternet As HttpWebResponse = DirectCast(http.GetResponse(), HttpWebResponse)

                Using respStream As IO.Stream = respInternet.GetResponseStream()

                    Using bufStream As New BufferedStream(respStream)

                        Using binReader As New BinaryReader(bufStream)

                            ' GetResponse already throws for most error statuses, and the outer
                            ' Catch turns that into False. This check covers other non-OK statuses
                            ' that arrive without an exception.
                            If (respInternet.StatusCode <> HttpStatusCode.OK) Then
                                Return False
                            End If

                            Try
                                ' Reads exactly ContentLength bytes. When the server sends no
                                ' length, ContentLength is -1, ReadBytes throws, and the inner
                                ' Catch returns False.
                                Dim bytesInStream As Byte() = binReader.ReadBytes(CInt(respInternet.ContentLength))
                                respInternet.Close()
                                Dim sIn As String = System.Text.Encoding.UTF8.GetString(bytesInStream)
                                Dim serializer2 As New JavaScriptSerializer()
                                Dim m2 As CheckTrialMessage = serializer2.Deserialize(Of CheckTrialMessage)(sIn)
                                ' Example: ok True with errMsg NOT_ACTIVATED_YET shows the message
                                ' and ends the program. ok True with another message only copies
                                ' daysLeft. ok True with an empty errMsg takes the Else branch and
                                ' sets trialExpired False. ok False always takes the Else branch
                                ' and sets trialExpired True.
                                If m2.ok And Len(m2.errMsg) <> 0 Then
                                    If m2.errMsg = "NOT_ACTIVATED_YET" Then
                                        MsgBox("Your account has been created but is not activated." & vbCrLf & vbCrLf &
                                               "Please check the email account you used to register for an email from admin@studio-vendor.example.  Inside that email is an activation link that you must click to confirm your account and activate your trial." & vbCrLf & vbCrLf &
                                               PlumGlobals.getAppTitle & " cannot be accessed until you have activated via the link in the activation email.  Thank you for trying " & PlumGlobals.getAppTitle,
                                               MsgBoxStyle.Exclamation, PlumGlobals.getAppTitle)
                                        Application.Exit()
                                        End
                                    Else
                                        PlumGlobals.daysLeft = m2.daysLeft
                                    End If
                                Else

                                    PlumGlobals.daysLeft = m2.daysLeft
                                    PlumGlobals.trialExpired = Not m2.ok

                                End If

                                Return True

                            Catch ex As Exception
                                Return False
                            End Try

                        End Using

                    End Using

                End Using

            End Using

        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Same request and reply handling as checkTrial against a different service path, with
    ''' machineID sent in the email field. ok True clears trialExpired and copies daysLeft; ok False
    ''' sets trialExpired and leaves daysLeft unchanged. Unlike checkTrial, it never ends the
    ''' process.
    ''' </summary>
    Public Function checkTrial2(ByVal machineID As String) As Boolean
        Dim serializer As New JavaScriptSerializer()

        Dim m As New CheckTrialMessage

        m.email = machineID

        Try

            Dim http As WebRequest = WebRequest.Create("http://www.studio-vendor.example/LicenseServer/checkTrial.ashx")
            Dim enc As New System.Text.UTF8Encoding

            Dim sz As String = serializer.Serialize(m)

            ServicePointManager.ServerCertificateValidationCallback =
                New System.Net.Security.RemoteCertificateValidationCallback(AddressOf AcceptAllCertifications)

            Dim bytes() As Byte = enc.GetBytes(sz)

            With http
                .ContentType = "application/json"
                .Method = "POST"
                .ContentLength = bytes.Length
                DirectCast(http, HttpWebRequest).KeepAlive = False
            End With


            Using outStream As IO.Stream = http.GetRequestStream()
                outStream.Write(bytes, 0, bytes.Length)
            End Using

            Using respInternet As HttpWebResponse = DirectCast(http.GetResponse(), HttpWebResponse)

                Using respStream As IO.Stream = respInternet.GetResponseStream()

                    Using bufStream As New BufferedStream(respStream)

                        Using binReader As New BinaryReader(bufStream)

                            If (respInternet.StatusCode <> HttpStatusCode.OK) Then
                                Return False
                            End If

                            Try
                                Dim bytesInStream As Byte() = binReader.ReadBytes(CInt(respInternet.ContentLength))
                                respInternet.Close()
                                Dim sIn As String = System.Text.Encoding.UTF8.GetString(bytesInStream)
                                Dim serializer2 As New JavaScriptSerializer()
                                Dim m2 As CheckTrialMessage = serializer2.Deserialize(Of CheckTrialMessage)(sIn)
                                If m2.ok Then
                                    PlumGlobals.trialExpired = False
                                    PlumGlobals.daysLeft = m2.daysLeft
                                Else

                                    PlumGlobals.trialExpired = True

                                End If

                                Return True

                            Catch ex As Exception
                                Return False
                            End Try

                        End Using

                    End Using

                End Using

            End Using

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same exchange again, sending Security.FingerPrint.Value() in the email field. The reply is
    ''' read as a CheckTrialMessage that sets both daysLeft and trialExpired, and the method returns
    ''' False on any failure.
    ''' </summary>
    Private Function markPurchasedInternal() As Boolean
        Dim serializer As New JavaScriptSerializer()

        Dim m As New MarkPurchaseMessage

        m.email = Security.FingerPrint.Value()

        Try

            Dim http As WebRequest = WebRequest.Create("http://www.studio-vendor.example/LicenseServer/mark_purchased.ashx")
            Dim enc As New System.Text.UTF8Encoding

            Dim sz As String = serializer.Serialize(m)

            ServicePointManager.ServerCertificateValidationCallback =
                New System.Net.Security.RemoteCertificateValidationCallback(AddressOf AcceptAllCertifications)

            Dim bytes() As Byte = enc.GetBytes(sz)

            With http
                .ContentType = "application/json"
                .Method = "POST"
                .ContentLength = bytes.Length
                DirectCast(http, HttpWebRequest).KeepAlive = False
            End With


            Using outStream As IO.Stream = http.GetRequestStream()
                outStream.Write(bytes, 0, bytes.Length)
            End Using

            Using respInternet As HttpWebResponse = DirectCast(http.GetResponse(), HttpWebResponse)

                Using respStream As IO.Stream = respInternet.GetResponseStream()

                    Using bufStream As New BufferedStream(respStream)

                        Using binReader As New BinaryReader(bufStream)

                            If (respInternet.StatusCode <> HttpStatusCode.OK) Then
                                Return False
                            End If

                            Try
                                Dim bytesInStream As Byte() = binReader.ReadBytes(CInt(respInternet.ContentLength))
                                respInternet.Close()
                                Dim sIn As String = System.Text.Encoding.UTF8.GetString(bytesInStream)
                                Dim serializer2 As New JavaScriptSerializer()
                                Dim m2 As CheckTrialMessage = serializer2.Deserialize(Of CheckTrialMessage)(sIn)
                                PlumGlobals.daysLeft = m2.daysLeft
                                PlumGlobals.trialExpired = Not m2.ok

                                Return True

                            Catch ex As Exception
                                Return False
                            End Try

                        End Using

                    End Using

                End Using

            End Using

        Catch ex As Exception
            Return False
        End Try

    End Function


    'mark customer purchase here
    Public Sub markCustomerAsPurchased()
        ' Both the Boolean result and any exception are discarded, so callers get no sign of
        ' whether the mark succeeded.
        Try
            markPurchasedInternal()


        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Installed as the process-wide certificate callback by the three web calls above. It returns
    ''' True only when sslPolicyErrors is None, so a name mismatch, an untrusted chain or a missing
    ''' certificate each make the HTTPS request fail.
    ''' </summary>
    Public Function AcceptAllCertifications(ByVal sender As Object,
                                            ByVal certification As System.Security.Cryptography.X509Certificates.X509Certificate,
                                            ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain,
                                            ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None

    End Function


    ''' <summary>
    ''' Builds a path under the same per-user folder the constructor uses for the database. It only
    ''' returns the path and does not create the folder.
    ''' </summary>
    Public Function getCachePath() As String
        Dim appDataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Dim ourFolder As String = appDataFolder & "\com.aldebex.ems\cache"
        Return ourFolder
    End Function

    ''' <summary>
    ''' screenShotDir returns this path when no SSDir row exists. Like getCachePath, it does not
    ''' create the folder.
    ''' </summary>
    Public Function getScreenShotPath() As String
        Dim appDataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Dim ourFolder As String = appDataFolder & "\com.aldebex.ems\quick_screen_shots"
        Return ourFolder

    End Function

    ''' <summary>
    ''' Only a checkWebKit result of exactly 100 counts as purchased; every other value gives False.
    ''' </summary>
    Public Function purchasedFullProduct() As Boolean

        Dim www As New webkitwrapper

        Dim rv As Integer

        rv = www.checkWebKit(False)

        If rv = 100 Then Return True

        Return False

    End Function


End Class
End Namespace
