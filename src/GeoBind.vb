' Reads a latitude and longitude pair from the shared data access object and passes it to the
' script callback `__pg.cb` as a position object with accuracy 100 and null altitude, heading and
' speed.
Imports System.Globalization

Public Class GeoBind
    Private _core As IGenericHandler

    Public Sub New(ByVal core As IGenericHandler)
        _core = core
    End Sub
    Public Sub geo()

        Dim lat, lon As Double

        lat = 0
        lon = 0

        PlumGlobals.dataAccess.getLatLon(lat, lon)
        ' Formatting with "R" and the invariant culture writes a dot decimal separator and
        ' round-trip precision, so 48.5 becomes "48.5" in the script even under cultures that
        ' would write "48,5".
        _core.executeScript("var __p = {}; __p.coords = {};__p.coords.altitude = null;__p.coords.accuracy = 100,__p.coords.heading = null,__p.coords.speed = null;__p.coords.latitude = " & lat.ToString("R", CultureInfo.InvariantCulture) & ";__p.coords.longitude = " & lon.ToString("R", CultureInfo.InvariantCulture) & ";__pg.cb(__p);")
    End Sub


End Class
