''' <summary>
''' Reprojection as a user calls it, checked against cs2cs (PROJ 9.1.1). The texts given to cs2cs are
''' the ones of clsCoordinateSystems.GetProj4String, with +datum=potsdam written out as
''' +towgs84=598.1,73.7,418.2,0.202,0.045,-2.455,6.7; the source is Proj4_WGS84.
''' </summary>
Public Class ProjektionTests

    Private Const Utm32 As String = "+proj=utm +zone=32 +ellps=GRS80 +units=m +no_defs +datum=WGS84"
    Private ReadOnly Projektion As New clsProjection

    Private Shared Sub Nahe(Erwartet As Double, Wert As Double, Toleranz As Double)
        Assert.InRange(Wert, Erwartet - Toleranz, Erwartet + Toleranz)
    End Sub

    ' A square of 1 km in UTM zone 32 in Hannover
    Private Shared Function Quadrat() As Geometry
        Return New clsGeometryFactory().Factory.CreatePolygon({New Coordinate(550000, 5802000), New Coordinate(551000, 5802000),
            New Coordinate(551000, 5803000), New Coordinate(550000, 5803000), New Coordinate(550000, 5802000)})
    End Function

    ' One row per member of eKnownEPSGSystems: a point in Germany inside the system's area and cs2cs's result
    <Theory>
    <InlineData(3034, 9.732, 52.3705, 3982367.8267, 2839851.7187)>
    <InlineData(3035, 9.732, 52.3705, 4302746.4532, 3251259.2378)>
    <InlineData(3035, 10.0, 52.0, 4321000.0, 3210000.0)>
    <InlineData(2397, 10.2, 51.0, 3584363.7705, 5652922.9621)>
    <InlineData(2398, 12.37, 51.34, 4525909.9967, 5690123.0223)>
    <InlineData(2399, 14.3, 51.76, 5451795.1912, 5737013.7226)>
    <InlineData(3398, 12.9, 50.8, 4563554.444, 5629779.1952)>
    <InlineData(3399, 14.3, 51.1, 5451104.2688, 5662995.3948)>
    <InlineData(4178, 12.37, 51.34, 12.371822304, 51.340414941)>
    <InlineData(4314, 9.732, 52.3705, 9.733173898, 52.371915504)>
    <InlineData(4258, 9.732, 52.3705, 9.732, 52.3705)>
    <InlineData(4326, 9.732, 52.3705, 9.732, 52.3705)>
    <InlineData(31466, 6.96, 50.94, 2567518.1082, 5645411.0963)>
    <InlineData(31467, 9.732, 52.3705, 3549928.127, 5804382.3005)>
    <InlineData(31468, 12.37, 51.34, 4525887.5728, 5689534.8293)>
    <InlineData(31469, 14.3, 51.76, 5451804.6995, 5736426.6457)>
    <InlineData(25831, 5.95, 51.0, 706981.3588, 5653967.5158)>
    <InlineData(25832, 9.732, 52.3705, 549835.9357, 5802499.7085)>
    <InlineData(25833, 13.4, 52.52, 391440.0321, 5820079.6669)>
    <InlineData(325833, 13.4, 52.52, 3391440.0321, 5820079.6669)>
    <InlineData(5650, 13.4, 52.52, 33391440.0321, 5820079.6669)>
    <InlineData(4647, 9.732, 52.3705, 32549835.9357, 5802499.7085)>
    <InlineData(3068, 13.4, 52.52, 24698.2042, 21457.206)>
    <InlineData(3857, 9.732, 52.3705, 1083361.2844, 6867395.8491)>
    <InlineData(6933, 9.732, 52.3705, 939004.4794, 5805139.6695)>
    Public Sub VonWgs84UndZurueck(EPSG As Integer, Lon As Double, Lat As Double, X As Double, Y As Double)
        Dim Toleranz = If(New clsCoordinateSystems().IsMetrisch(EPSG), 0.05, 0.000001)
        Dim PX = Lon, PY = Lat
        Assert.True(Projektion.ProjectPointUngerundet(PX, PY, 4326, EPSG))
        Nahe(X, PX, Toleranz)
        Nahe(Y, PY, Toleranz)
        Assert.True(Projektion.ProjectPointUngerundet(PX, PY, EPSG, 4326))
        Nahe(Lon, PX, 0.000001)
        Nahe(Lat, PY, 0.000001)
    End Sub

    ' Parameter order, letter case and numbers written differently do not matter; utm equals its tmerc
    <Theory>
    <InlineData("+zone=32 +proj=utm +datum=WGS84 +ellps=GRS80 +units=m +no_defs", 25832)>
    <InlineData("+proj=tmerc +lat_0=0 +lon_0=9 +k=1 +x_0=3500000 +y_0=0 +ellps=bessel +datum=potsdam +units=m +no_defs", 31467)>
    <InlineData("+proj=tmerc +lon_0=9 +k=0.9996 +x_0=500000 +ellps=GRS80 +datum=WGS84", 25832)>
    <InlineData("+PROJ=LongLat +Ellps=Bessel +TOWGS84=598.1,73.7,418.2,0.202,0.045,-2.455,6.7", 4314)>
    <InlineData("+proj=tmerc +lon_0=10 +k=0.9996 +x_0=500000 +ellps=GRS80 +datum=WGS84", 0)>
    <InlineData("+proj=robin +datum=WGS84", 0)>
    Public Sub EpsgAusProj4(Proj4 As String, Erwartet As Integer)
        Assert.Equal(Erwartet, New clsCoordinateSystems().GetEPSGFromProj4String(Proj4))
    End Sub

    <Fact>
    Public Sub GleicheDaten()
        Dim Systeme As New clsCoordinateSystems
        Assert.True(Systeme.IsEqualData(Utm32, "+proj=tmerc +lat_0=0 +lon_0=9 +k=0.9996 +x_0=500000 +y_0=0 +ellps=GRS80 +datum=WGS84 +units=m"))
        Assert.True(Systeme.IsEqualData(3857, 900913))
        ' Other false easting, other datum, other ellipsoid
        Assert.False(Systeme.IsEqualData(25832, 4647))
        Assert.False(Systeme.IsEqualData(31468, 3398))
        Assert.False(Systeme.IsEqualData(4258, 4326))
        ' Two unlisted systems are not equal for resolving to the same 0.
        Assert.False(Systeme.IsEqualData("+proj=utm +zone=35 +ellps=GRS80 +units=m +no_defs", "+proj=utm +zone=36 +ellps=GRS80 +units=m +no_defs"))
    End Sub

    <Fact>
    Public Sub GeometrieUndVektorsatzNachWgs84()
        Dim Flaeche = Quadrat()
        Assert.True(Projektion.ProjectGeometry(Flaeche, 25832, 4326))
        Nahe(9.734335097, Flaeche.Coordinates(0).X, 0.000001)
        Nahe(52.365992844, Flaeche.Coordinates(0).Y, 0.000001)

        Dim Satz As New Vektorsatz
        Satz.Hinzufuegen(Quadrat())
        Assert.True(Projektion.ProjectFeatureSet(Satz, Utm32, clsCoordinateSystems.Proj4_WGS84))
        Nahe(9.749172532, Satz(0).Geometrie.Coordinates(2).X, 0.000001)
        Nahe(52.374890306, Satz(0).Geometrie.Coordinates(2).Y, 0.000001)
        Assert.Equal(Satz(0).Ausdehnung, Satz.Ausdehnung)
    End Sub

    <Fact>
    Public Sub RasterzellenInHannover()
        Dim Funktionen As New clsFunctions
        Assert.Equal("3624", Funktionen.GetTK25Item(549835.9357, 5802499.7085, Utm32).Value)

        Dim Zelle = Funktionen.GetLAEA10ItemWGS84(9.732, 52.3705, clsCoordinateSystems.Proj4_WGS84)
        Assert.Equal("10kmE430N325", Zelle.Name)
        ' Corners sorted clockwise from the top left
        Nahe(9.691129793, Zelle.X1, 0.000001)
        Nahe(52.44895351, Zelle.Y1, 0.000001)
        Nahe(9.838537885, Zelle.X3, 0.000001)
        Nahe(52.359375659, Zelle.Y3, 0.000001)
    End Sub

    ' The buffer is drawn in LAEA (EPSG 3035), where 100 m are 100 m; back in UTM, whose scale here is
    ' 0.99963, they span 99.96 m.
    <Fact>
    Public Sub PufferUmQuadrat()
        Dim Flaeche = Quadrat()
        Assert.True(New clsFunctions().BufferGeometry(Flaeche, 25832, 100))
        Nahe(549900.04, Flaeche.EnvelopeInternal.MinX, 0.02)
        Nahe(551099.96, Flaeche.EnvelopeInternal.MaxX, 0.02)
        Nahe(5801900.04, Flaeche.EnvelopeInternal.MinY, 0.02)
        Nahe(5803099.96, Flaeche.EnvelopeInternal.MaxY, 0.02)
    End Sub

    ' Half the diagonal, measured in LAEA (EPSG 3035) for a square given in UTM
    <Fact>
    Public Sub GroessterAbstandZurMitte()
        Nahe(707.1, New clsFunctions().GetMaxDistanceToCenter(Quadrat(), 25832), 0.5)
    End Sub

    ' In UTM the square is measured as it is; in WGS84 it is measured in LAEA, where cs2cs's corners
    ' give 1000737.812 m² and 4001.4754 m.
    <Fact>
    Public Sub FlaecheUndUmfang()
        Dim Funktionen As New clsFunctions
        Dim Flaeche, Umfang As Double
        Assert.True(Funktionen.GetAreaAndLength(Quadrat(), 25832, Flaeche, Umfang))
        Assert.Equal(1000000, Flaeche, 6)
        Assert.Equal(4000, Umfang, 6)

        Dim Wgs84 = Quadrat()
        Projektion.ProjectGeometry(Wgs84, 25832, 4326)
        Assert.True(Funktionen.GetAreaAndLength(Wgs84, 4326, Flaeche, Umfang))
        Nahe(1000737.812, Flaeche, 1)
        Nahe(4001.4754, Umfang, 0.01)
    End Sub

    ' 1 km north of Hannover, laid out in Gauss-Krüger zone 3 (rounded to whole metres there)
    <Fact>
    Public Sub VektorpunktNachNorden()
        Dim Punkt = New clsFunctions().GetVectorPoint(9.732, 52.3705, 0, 1000)
        Nahe(9.732146818, Punkt.X, 0.000001)
        Nahe(52.379483367, Punkt.Y, 0.000001)
    End Sub

    <Fact>
    Public Sub PunktreihenMitEpsgAlsText()
        Dim X = {9.732}, Y = {52.3705}, Z = {0.0}
        Assert.True(Projektion.ProjectPoints(X, Y, Z, "4326", "25832"))
        Nahe(549835.9357, X(0), 0.05)
        Nahe(5802499.7085, Y(0), 0.05)
    End Sub

    <Fact>
    Public Sub Proj4NachWgs84()
        Dim X = 3549928.127, Y = 5804382.3005
        Assert.True(Projektion.ProjectPointProj4NachWGS84(X, Y, "+proj=tmerc +lat_0=0 +lon_0=9 +k=1 +x_0=3500000 +y_0=0 +ellps=bessel +datum=potsdam"))
        Nahe(9.732, X, 0.000001)
        Nahe(52.3705, Y, 0.000001)
    End Sub

    ' An unknown EPSG, an unsupported proj4 text and a point off the map fail and leave the point as it was
    <Fact>
    Public Sub FehlschlagLaesstPunktStehen()
        Dim X = 9.732, Y = 52.3705
        Assert.False(Projektion.ProjectPointUngerundet(X, Y, 4326, 9999))
        Assert.False(Projektion.ProjectPointProj4NachWGS84(X, Y, "+proj=robin +datum=WGS84"))
        Assert.Equal(9.732, X)
        Assert.Equal(52.3705, Y)
        Y = 10000000
        Assert.False(Projektion.ProjectPointUngerundet(X, Y, 6933, 4326))
        Assert.Equal(10000000, Y)
        ' A geometry with one point off the map fails as a whole.
        Dim Linie As Geometry = New GeometryFactory().CreateLineString({New Coordinate(1000000, 1000000), New Coordinate(0, 10000000)})
        Assert.False(Projektion.ProjectGeometry(Linie, 6933, 4326))
        Assert.Equal(1000000, Linie.Coordinates(0).X)
    End Sub

End Class
