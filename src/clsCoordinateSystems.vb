Imports NORNERIO.Standard.WebTile
Imports NORNERIO.Standard.WebTile.Projektion
Imports System.Text
Imports System.IO

''' <summary>
''' Each instance builds its own ESRI-string, name and alias tables in the constructor. The
''' Bezugssystem cache, the Proj4 result cache and the set of reported systems are shared by all
''' instances and threads.
''' </summary>
Public Class clsCoordinateSystems
    ''' <summary>
    ''' Ein Bezugssystem, dessen ESRI-String nicht als unterstütztes
    ''' Referenzsystem erkannt wurde, wird nicht verwendet - eine Umrechnung
    ''' fände sonst in einem System statt, das hier nie geprüft wurde. Diese
    ''' Stelle wird mit der gelesenen Angabe und der Herkunft (z. B. Name der
    ''' Quelldatei) unterrichtet.
    ''' </summary>
    Public Shared Property Meldestelle As Action(Of String)

    Private Shared ReadOnly _Bezugssysteme As New Dictionary(Of Integer, Bezugssystem)
    Private Shared ReadOnly _EPSGAusProj4 As New Dictionary(Of String, Integer)

    Private _ESRIStrings As Dictionary(Of Integer, String)
    Private _Names As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Every lookup by number replaces an alias key by its target first.
    ''' </summary>
    Private _EPSGAlias As Dictionary(Of Integer, Integer)

    ''' <summary>
    ''' IsKnownSystem, the report list, Proj4 recognition and the candidate list all iterate these
    ''' members. A new member needs a Proj4 text, a name and an ESRI string to be found by all of
    ''' them. Unbekannt must stay 0, since several loops skip members by the value 0.
    ''' </summary>
    Public Enum eKnownEPSGSystems
        Unbekannt = 0
        LCC_ETRS_89 = 3034
        LAEA_ETRS_89 = 3035
        Gauß_Krueger_Pulkovo_194283_Zone_3 = 2397
        Gauß_Krueger_Pulkovo_194283_Zone_4 = 2398
        Gauß_Krueger_Pulkovo_194283_Zone_5 = 2399
        Gauß_Krueger_RD_83_Zone_4 = 3398
        Gauß_Krueger_RD_83_Zone_5 = 3399
        Geogr_Koordinaten_Pulkovo_1942_83 = 4178
        Geogr_Koordinaten_Bessel_Potsdamer_Datum = 4314
        Geogr_Koordinaten_ETRS_89 = 4258
        Geogr_Koordinaten_WGS_84 = 4326
        Gauß_Krueger_Bessel_2_Streifen = 31466
        Gauß_Krueger_Bessel_3_Streifen = 31467
        Gauß_Krueger_Bessel_4_Streifen = 31468
        Gauß_Krueger_Bessel_5_Streifen = 31469
        UTM_ETRS_89_Zone_31_N = 25831
        UTM_ETRS_89_Zone_32_N = 25832
        UTM_ETRS_89_Zone_33_N = 25833
        UTM_ETRS_89_Zone_33_N_BB = 325833
        UTM_ETRS_89_Zone_33_N_MV = 5650
        UTM_ETRS_89_Zone_32_N_MM = 4647
        Soldner_Berlin_DHDN = 3068
        WebTileServer_WGS84_Web_Mercator = 3857
        NSIDC_EASE_Grid_20_Global = 6933
    End Enum

    ''' <summary>
    ''' Über diese Routine können Systeme, die nicht als unterstütztes
    ''' Referenzsystem erkannt wurden, an die festgelegte Meldestelle gemeldet
    ''' werden. Meldestelle erhält dann eine aufbereitete Mitteilung mit der
    ''' gelesenen Angabe, der Herkunft (z. B. Name der Quelldatei) und der
    ''' Liste der unterstützten Systeme. Diese Meldung darf nicht zum Abbruch
    ''' führen: sie wird übergangen, falls keine Meldestelle festgelegt wurde
    ''' oder sie fehlschlägt.
    ''' </summary>
    Public Shared Sub MeldeUnbekanntesSystem(Angabe As String, Herkunft As String)
        ' Read once, so a concurrent reset to Nothing between the test and the call has no effect.
        Dim oStelle = Meldestelle
        If oStelle Is Nothing Then Exit Sub

        Try
            Dim sAngabe = (If(Angabe, "")).Trim
            Dim sHerkunft = (If(Herkunft, "")).Trim
            ' Both parts are trimmed, so inputs that differ only in surrounding spaces count as
            ' one. With both parts empty the key is "|".
            Dim sSchluessel = sAngabe & "|" & sHerkunft

            ' Nur je unbekanntem System und Herkunft einmal melden.
            ' Ein Fehler bei der Mitteilung darf nichts anderes abbrechen.
            SyncLock _Gemeldet
                If _Gemeldet.Contains(sSchluessel) Then Exit Sub
                ' The key is recorded before the callback runs, so a pair whose callback threw is
                ' still never reported again. Entries are never removed, so each pair is reported
                ' at most once per process.
                _Gemeldet.Add(sSchluessel)
            End SyncLock

            Dim oText As New StringBuilder
            oText.AppendLine("Das angegebene Bezugssystem gehört zu keinem der unterstützten Referenzsysteme.")
            oText.AppendLine("Es wird deshalb nicht verwendet - eine Umrechnung fände sonst in einem System")
            oText.AppendLine("statt, das hier nie geprüft wurde.")
            oText.AppendLine()
            If sHerkunft <> "" Then oText.AppendLine("Herkunft: " & sHerkunft)
            oText.AppendLine("Gelesene Angabe:")
            oText.AppendLine(sAngabe)
            oText.AppendLine()
            oText.AppendLine("Unterstützt werden:")
            ' NamenDerSysteme uses a fresh instance, so the list shows the built-in names, not a
            ' Names dictionary replaced on some other instance.
            oText.Append(NamenDerSysteme())

            oStelle.Invoke(oText.ToString)
        Catch ex As Exception
            ' Die Meldung darf selbst nichts abbrechen
        End Try

    End Sub

    ''' <summary>
    ''' Merkt sich, welche unbekannten Systeme bereits gemeldet wurden
    ''' </summary>
    Private Shared ReadOnly _Gemeldet As New HashSet(Of String)

    ''' <summary>
    ''' Die Namen der unterstützten Systeme, ohne Doppelte und sortiert.
    ''' </summary>
    Private Shared Function NamenDerSysteme() As String
        ' Skips 0 and members without a name and drops duplicate names. The list is sorted with
        ' the default string comparer of the current culture.
        Dim oListe As New List(Of String)
        Dim oHelp As New clsCoordinateSystems

        For Each eKnown As Integer In [Enum].GetValues(GetType(eKnownEPSGSystems))
            If eKnown = 0 Then Continue For
            Dim sName = oHelp.GetName(eKnown)
            If sName.Trim = "" Then Continue For
            If Not oListe.Contains(sName) Then oListe.Add(sName)
        Next
        oListe.Sort()

        Return String.Join(", ", oListe)

    End Function
    Public Shared ReadOnly Property Proj4_NSIDC_EASE_Grid_20_Global As String
        Get
            Return "+proj=cea +lat_ts=30 +lon_0=0 +x_0=0 +y_0=0 +datum=WGS84 +units=m +no_defs +type=crs"
        End Get
    End Property
    Public Shared ReadOnly Property Proj4_TK25 As String
        Get
            Return "+proj=longlat +ellps=bessel +datum=potsdam +no_defs"
        End Get
    End Property
    ''' <summary>
    ''' This is the number returned when Proj4_TK25 is matched exactly, so both must describe the
    ''' same system.
    ''' </summary>
    Public Shared ReadOnly Property EPSG_TK25 As Integer
        Get
            Return 4314
        End Get
    End Property
    ''' <summary>
    ''' Also serves as an exact-match text when recognising Proj4 input and as the text returned for
    ''' 3035. A change here affects both.
    ''' </summary>
    Public Shared ReadOnly Property Proj4_LAEA As String
        Get
            Return "+proj=laea +lat_0=52 +lon_0=10 +x_0=4321000 +y_0=3210000 +ellps=GRS80 +units=m +no_defs"
        End Get
    End Property
    ''' <summary>
    ''' The trailing space is trimmed before every comparison.
    ''' </summary>
    Public Shared ReadOnly Property Proj4_WGS84 As String
        Get
            Return "+proj=longlat +ellps=WGS84 +datum=WGS84 +no_defs "
        End Get
    End Property
    Public Shared ReadOnly Property Proj4_31468 As String
        Get
            Return "+proj=tmerc +lat_0=0 +lon_0=12 +k=1.000000 +x_0=4500000 +y_0=0 +ellps=bessel +units=m +no_defs +datum=potsdam"
        End Get
    End Property
    Public Shared ReadOnly Property Proj4_WebMercator As String
        Get
            Return "+proj=merc +a=6378137 +b=6378137 +lat_ts=0.0 +lon_0=0.0 +x_0=0.0 +y_0=0 +k=1.0 +units=m +nadgrids=@null +no_defs"
        End Get
    End Property
    Public Shared ReadOnly Property Proj4_25832 As String
        Get
            Return "+proj=utm +zone=32 +ellps=GRS80 +units=m +no_defs +datum=WGS84"
        End Get
    End Property
    ''' <summary>
    ''' Replacing the dictionary affects only this instance's GetESRIString and its recognition of
    ''' ESRI texts. A Nothing value would make both throw.
    ''' </summary>
    Public Property ESRIStrings As Dictionary(Of Integer, String)
        Get
            Return _ESRIStrings
        End Get
        Set(value As Dictionary(Of Integer, String))
            _ESRIStrings = value
        End Set
    End Property
    ''' <summary>
    ''' Replacing the dictionary affects only this instance.
    ''' </summary>
    Public Property Names As Dictionary(Of Integer, String)
        Get
            Return _Names
        End Get
        Set(value As Dictionary(Of Integer, String))
            _Names = value
        End Set
    End Property

    ''' <summary>
    ''' Dictionary.Add throws on a duplicate key, so each number may appear only once per table.
    ''' </summary>
    Public Sub New()
        _ESRIStrings = New Dictionary(Of Integer, String)
        _ESRIStrings.Add(6933, "PROJCS[""WGS_1984_EASE-Grid_2.0_Global"",GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_1984"",6378137.0,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]],PROJECTION[""Behrmann""],PARAMETER[""False_Easting"",0.0],PARAMETER[""False_Northing"",0.0],PARAMETER[""Central_Meridian"",0.0],PARAMETER[""Standard_Parallel_1"",30.0],UNIT[""Meter"",1.0]]") '#Ja
        _ESRIStrings.Add(5650, "PROJCS[""ETRS_1989_UTM_Zone_33N_zE-N"",GEOGCS[""GCS_ETRS_1989"",DATUM[""D_ETRS_1989"",SPHEROID[""GRS_1980"",6378137.0,298.257222101]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]],PROJECTION[""Transverse_Mercator""],PARAMETER[""False_Easting"",33500000.0],PARAMETER[""False_Northing"",0.0],PARAMETER[""Central_Meridian"",15.0],PARAMETER[""Scale_Factor"",0.9996],PARAMETER[""Latitude_Of_Origin"",0.0],UNIT[""Meter"",1.0]]") '#Ja
        _ESRIStrings.Add(4647, "PROJCS[""ETRS_1989_UTM_Zone_32N_MM"",GEOGCS[""GCS_ETRS_1989"",DATUM[""D_ETRS_1989"",SPHEROID[""GRS_1980"",6378137.0,298.257222101]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]],PROJECTION[""Transverse_Mercator""],PARAMETER[""False_Easting"",32500000.0],PARAMETER[""False_Northing"",0.0],PARAMETER[""Central_Meridian"",9.0],PARAMETER[""Scale_Factor"",0.9996],PARAMETER[""Latitude_Of_Origin"",0.0],UNIT[""Meter"",1.0]]") '#Ja
        _ESRIStrings.Add(900913, "PROJCS[""Mercator_2SP"",GEOGCS[""unnamed ellipse"",DATUM[""D_unknown"",SPHEROID[""Unknown"",6378137.0,0.0]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.017453292519943295]],PROJECTION[""Mercator_2SP""],PARAMETER[""Standard_Parallel_1"",0.0],PARAMETER[""Central_Meridian"",0.0],PARAMETER[""False_Easting"",0.0],PARAMETER[""False_Northing"",0.0],UNIT[""Meter"",1.0]]")
        _ESRIStrings.Add(3857, "PROJCS[""WGS 84 / Pseudo-Mercator"",GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_1984"",6378137.0,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.017453292519943295]],PROJECTION[""Mercator""],PARAMETER[""central_meridian"",0.0],PARAMETER[""scale_factor"",1.0],PARAMETER[""false_easting"",0.0],PARAMETER[""false_northing"",0.0],UNIT[""Meter"",1.0]]")
        _ESRIStrings.Add(325833, "PROJCS[""ETRS_1989_UTM_Zone_33N_BB"",GEOGCS[""ETRS89"",DATUM[""D_ETRS_1989"",SPHEROID[""GRS_1980"",6378137.0,298.257222101]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]],PROJECTION[""Transverse_Mercator""],PARAMETER[""False_Easting"",3500000.0],PARAMETER[""False_Northing"",0.0],PARAMETER[""Central_Meridian"",15.0],PARAMETER[""Scale_Factor"",0.9996],PARAMETER[""Latitude_Of_Origin"",0.0],UNIT[""Meter"",1.0]]")
        _ESRIStrings.Add(25831, "PROJCS[""ETRS_1989_UTM_Zone_31N"",GEOGCS[""ETRS89"",DATUM[""D_ETRS_1989"",SPHEROID[""GRS_1980"",6378137.0,298.257222101]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.017453292519943295]],PROJECTION[""Transverse_Mercator""],PARAMETER[""latitude_of_origin"",0.0],PARAMETER[""central_meridian"",3.0],PARAMETER[""scale_factor"",0.9996],PARAMETER[""false_easting"",500000.0],PARAMETER[""false_northing"",0.0],UNIT[""Meter"",1.0]]")
        _ESRIStrings.Add(25832, "PROJCS[""ETRS_1989_UTM_Zone_32N"",GEOGCS[""ETRS89"",DATUM[""D_ETRS_1989"",SPHEROID[""GRS_1980"",6378137.0,298.257222101]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.017453292519943295]],PROJECTION[""Transverse_Mercator""],PARAMETER[""latitude_of_origin"",0.0],PARAMETER[""central_meridian"",9.0],PARAMETER[""scale_factor"",0.9996],PARAMETER[""false_easting"",500000.0],PARAMETER[""false_northing"",0.0],UNIT[""Meter"",1.0]]")
        _ESRIStrings.Add(25833, "PROJCS[""ETRS_1989_UTM_Zone_33N"",GEOGCS[""ETRS89"",DATUM[""D_ETRS_1989"",SPHEROID[""GRS_1980"",6378137.0,298.257222101]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.017453292519943295]],PROJECTION[""Transverse_Mercator""],PARAMETER[""latitude_of_origin"",0.0],PARAMETER[""central_meridian"",15.0],PARAMETER[""scale_factor"",0.9996],PARAMETER[""false_easting"",500000.0],PARAMETER[""false_northing"",0.0],UNIT[""Meter"",1.0]]")
        _ESRIStrings.Add(31466, "PROJCS[""DHDN / Gauss-Kruger zone 2"",GEOGCS[""DHDN"",DATUM[""D_Deutsches_Hauptdreiecksnetz"",SPHEROID[""Bessel_1841"",6377397.155,299.1528128]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.017453292519943295]],PROJECTION[""Transverse_Mercator""],PARAMETER[""latitude_of_origin"",0.0],PARAMETER[""central_meridian"",6.0],PARAMETER[""scale_factor"",1.0],PARAMETER[""false_easting"",2500000.0],PARAMETER[""false_northing"",0.0],UNIT[""Meter"",1.0]]")
        _ESRIStrings.Add(31467, "PROJCS[""DHDN_3_Degree_Gauss_Zone_3"",GEOGCS[""GCS_Deutsches_Hauptdreiecksnetz"",DATUM[""D_Deutsches_Hauptdreiecksnetz"",SPHEROID[""Bessel_1841"",6377397.155,299.1528128]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]],PROJECTION[""Gauss_Kruger""],PARAMETER[""False_Easting"",3500000.0],PARAMETER[""False_Northing"",0.0],PARAMETER[""Central_Meridian"",9.0],PARAMETER[""Scale_Factor"",1.0],PARAMETER[""Latitude_Of_Origin"",0.0],UNIT[""Meter"",1.0]]") '#Ja
        _ESRIStrings.Add(31468, "PROJCS[""DHDN / Gauss-Kruger zone 4"",GEOGCS[""DHDN"",DATUM[""D_Deutsches_Hauptdreiecksnetz"",SPHEROID[""Bessel_1841"",6377397.155,299.1528128]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.017453292519943295]],PROJECTION[""Transverse_Mercator""],PARAMETER[""latitude_of_origin"",0.0],PARAMETER[""central_meridian"",12.0],PARAMETER[""scale_factor"",1.0],PARAMETER[""false_easting"",4500000.0],PARAMETER[""false_northing"",0.0],UNIT[""Meter"",1.0]]") '#Ja
        _ESRIStrings.Add(31469, "PROJCS[""DHDN / Gauss-Kruger zone 5"",GEOGCS[""DHDN"",DATUM[""D_Deutsches_Hauptdreiecksnetz"",SPHEROID[""Bessel_1841"",6377397.155,299.1528128]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.017453292519943295]],PROJECTION[""Transverse_Mercator""],PARAMETER[""latitude_of_origin"",0.0],PARAMETER[""central_meridian"",15.0],PARAMETER[""scale_factor"",1.0],PARAMETER[""false_easting"",5500000.0],PARAMETER[""false_northing"",0.0],UNIT[""Meter"",1.0]]")
        _ESRIStrings.Add(4326, "GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_1984"",6378137,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.017453292519943295]]") '#Ja
        _ESRIStrings.Add(4258, "GEOGCS[""ETRS89"",DATUM[""D_ETRS_1989"",SPHEROID[""GRS_1980"",6378137,298.257222101]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.017453292519943295]]") '#Ja
        _ESRIStrings.Add(4314, "GEOGCS[""DHDN"",DATUM[""D_Deutsches_Hauptdreiecksnetz"",SPHEROID[""Bessel_1841"",6377397.155,299.1528128]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.017453292519943295]]") '#Ja
        _ESRIStrings.Add(4178, "GEOGCS[""Pulkovo 1942(83)"",DATUM[""D_Pulkovo_1942_Adj_1983"",SPHEROID[""Krassowsky_1940"",6378245,298.3]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.017453292519943295]]") '#Ja
        _ESRIStrings.Add(3398, "PROJCS[""RD/83 / Gauss-Kruger zone 4"",GEOGCS[""RD/83"",DATUM[""D_"",SPHEROID[""Bessel_1841"",6377397.155,299.1528128]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.017453292519943295]],PROJECTION[""Transverse_Mercator""],PARAMETER[""latitude_of_origin"",0.0],PARAMETER[""central_meridian"",12.0],PARAMETER[""scale_factor"",1.0],PARAMETER[""false_easting"",4500000.0],PARAMETER[""false_northing"",0.0],UNIT[""Meter"",1.0]]") '#Ja
        _ESRIStrings.Add(3399, "PROJCS[""RD/83 / Gauss-Kruger zone 5"",GEOGCS[""RD/83"",DATUM[""D_"",SPHEROID[""Bessel_1841"",6377397.155,299.1528128]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.017453292519943295]],PROJECTION[""Transverse_Mercator""],PARAMETER[""latitude_of_origin"",0.0],PARAMETER[""central_meridian"",15.0],PARAMETER[""scale_factor"",1.0],PARAMETER[""false_easting"",5500000.0],PARAMETER[""false_northing"",0.0],UNIT[""Meter"",1.0]]") '#Ja
        _ESRIStrings.Add(3068, "PROJCS[""DHDN / Soldner Berlin"",GEOGCS[""DHDN"",DATUM[""D_Deutsches_Hauptdreiecksnetz"",SPHEROID[""Bessel_1841"",6377397.155,299.1528128]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.017453292519943295]],PROJECTION[""Cassini""],PARAMETER[""latitude_of_origin"",52.41864827777778],PARAMETER[""central_meridian"",13.62720366666667],PARAMETER[""false_easting"",40000.0],PARAMETER[""false_northing"",10000.0],UNIT[""Meter"",1.0]]") 'nicht getestet
        _ESRIStrings.Add(3034, "PROJCS[""ETRS89 / ETRS-LCC"",GEOGCS[""ETRS89"",DATUM[""D_ETRS_1989"",SPHEROID[""GRS_1980"",6378137.0,298.257222101]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.017453292519943295]],PROJECTION[""Lambert_Conformal_Conic""],PARAMETER[""standard_parallel_1"",35.0],PARAMETER[""standard_parallel_2"",65.0],PARAMETER[""latitude_of_origin"",52.0],PARAMETER[""central_meridian"",10.0],PARAMETER[""false_easting"",4000000.0],PARAMETER[""false_northing"",2800000.0],UNIT[""Meter"",1.0]]") '#Ja
        _ESRIStrings.Add(3035, "PROJCS[""ETRS_1989_LAEA"",GEOGCS[""GCS_ETRS_1989"",DATUM[""D_ETRS_1989"",SPHEROID[""GRS_1980"",6378137.0,298.257222101]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]],PROJECTION[""Lambert_Azimuthal_Equal_Area""],PARAMETER[""False_Easting"",4321000.0],PARAMETER[""False_Northing"",3210000.0],PARAMETER[""Central_Meridian"",10.0],PARAMETER[""Latitude_Of_Origin"",52.0],UNIT[""Meter"",1.0],AUTHORITY[""EPSG"",3035]]") '#Ja
        _ESRIStrings.Add(2397, "PROJCS[""Pulkovo 1942(83) / Gauss-Kruger zone 3"",GEOGCS[""Pulkovo 1942(83)"",DATUM[""D_Pulkovo_1942_Adj_1983"",SPHEROID[""Krassowsky_1940"",6378245,298.3]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.017453292519943295]],PROJECTION[""Transverse_Mercator""],PARAMETER[""latitude_of_origin"",0.0],PARAMETER[""central_meridian"",9.0],PARAMETER[""scale_factor"",1.0],PARAMETER[""false_easting"",3500000.0],PARAMETER[""false_northing"",0.0],UNIT[""Meter"",1.0]]") 'G 83 0003
        _ESRIStrings.Add(2398, "PROJCS[""Pulkovo 1942(83) / Gauss-Kruger zone 4"",GEOGCS[""Pulkovo 1942(83)"",DATUM[""D_Pulkovo_1942_Adj_1983"",SPHEROID[""Krassowsky_1940"",6378245,298.3]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.017453292519943295]],PROJECTION[""Transverse_Mercator""],PARAMETER[""latitude_of_origin"",0.0],PARAMETER[""central_meridian"",12.0],PARAMETER[""scale_factor"",1.0],PARAMETER[""false_easting"",4500000.0],PARAMETER[""false_northing"",0.0],UNIT[""Meter"",1.0]]") 'G83 0004
        _ESRIStrings.Add(2399, "PROJCS[""Pulkovo 1942(83) / Gauss-Kruger zone 5"",GEOGCS[""Pulkovo 1942(83)"",DATUM[""D_Pulkovo_1942_Adj_1983"",SPHEROID[""Krassowsky_1940"",6378245,298.3]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.017453292519943295]],PROJECTION[""Transverse_Mercator""],PARAMETER[""latitude_of_origin"",0.0],PARAMETER[""central_meridian"",15.0],PARAMETER[""scale_factor"",1.0],PARAMETER[""false_easting"",5500000.0],PARAMETER[""false_northing"",0.0],UNIT[""Meter"",1.0]]") 'G83 0005

        _Names = New Dictionary(Of Integer, String)
        _Names.Add(31466, "Gauß Krüger (Bessel, Potsdam Datum) 2.Streifen (EPSG: 31466)") '#Ja
        _Names.Add(31467, "Gauß Krüger (Bessel, Potsdam Datum) 3.Streifen (EPSG: 31467)") '#Ja
        _Names.Add(31468, "Gauß Krüger (Bessel, Potsdam Datum) 4.Streifen (EPSG: 31468)") '#Ja
        _Names.Add(31469, "Gauß Krüger (Bessel, Potsdam Datum) 5.Streifen (EPSG: 31469)") '#Ja
        _Names.Add(2397, "Gauß Krüger (Pulkovo 1942(83)) Zone 3 (EPSG: 2397)") 'G83 0003
        _Names.Add(2398, "Gauß Krüger (Pulkovo 1942(83)) Zone 4 (EPSG: 2398)") 'G83 0004
        _Names.Add(2399, "Gauß Krüger (Pulkovo 1942(83)) Zone 5 (EPSG: 2399)") 'G83 0005
        _Names.Add(3398, "Gauß Krüger (Bessel, Rauenberg Datum) 4.Streifen (EPSG: 3398)") 'eigentlich RD/83
        _Names.Add(3399, "Gauß Krüger (Bessel, Rauenberg Datum) 5.Streifen (EPSG: 3399)") 'eigentlich RD/83
        _Names.Add(4314, "Geogr. Koordinaten (Bessel, Potsdam Datum) (EPSG: 4314)")
        _Names.Add(4258, "Geogr. Koordinaten (ETRS 89) (EPSG: 4258)")
        _Names.Add(4178, "Geogr. Koordinaten (Pulkovo 1942(83)) (EPSG: 4178)")
        _Names.Add(4326, "Geogr. Koordinaten (WGS 84) (EPSG: 4326)")
        _Names.Add(3035, "LAEA (ETRS 89) (EPSG: 3035)")
        _Names.Add(3034, "LCC (ETRS 89) (EPSG: 3034)")
        _Names.Add(25832, "UTM (ETRS 89) Zone 32 N (EPSG: 25832)")
        _Names.Add(25833, "UTM (ETRS 89) Zone 33 N (EPSG: 25833)")
        _Names.Add(25831, "UTM (ETRS 89) Zone 31 N (EPSG: 25831)")
        _Names.Add(900913, "Google Maps Projektion (EPSG: 900913)")
        _Names.Add(3857, "WebTileServer WGS84-Web-Mercator (EPSG: 3857)")
        _Names.Add(4647, "UTM (ETRS 89) Zone 32 N (führende 32) (EPSG: 4647)")
        _Names.Add(325833, "UTM (ETRS 89) Zone 33 N (führende 3) (EPSG: 325833)")
        _Names.Add(5650, "UTM (ETRS 89) Zone 33 N (führende 33) (EPSG: 5650)") '#Ja
        _Names.Add(3068, "Soldner Berlin (EPSG: 3068)") 'nicht getestet
        _Names.Add(6933, "NSIDC EASE-Grid 2.0 Global (EPSG: 6933)")

        _EPSGAlias = New Dictionary(Of Integer, Integer)
        _EPSGAlias.Add(3325833, 5650)
        _EPSGAlias.Add(3225832, 4647)
        _EPSGAlias.Add(900913, 3857)
    End Sub

    ''' <summary>
    ''' Only enum members count. Alias numbers such as 900913 give False, and 0 gives True because
    ''' Unbekannt is a member.
    ''' </summary>
    Public Function IsKnownSystem(EPSG As Integer) As Boolean
        If Array.IndexOf(CType([Enum].GetValues(GetType(eKnownEPSGSystems)), Integer()), EPSG) > -1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Aliases are resolved first. Unlisted numbers get the whole world, never Nothing.
    ''' </summary>
    Public Function GetValidExtent(EPSG As Integer) As Ausdehnung
        Dim ret As Ausdehnung

        If _EPSGAlias.ContainsKey(EPSG) Then
            EPSG = _EPSGAlias(EPSG)
        End If

        Select Case EPSG
            Case 31466 'Gauß Krüger (Bessel, Potsdam Datum) 2.Streifen (EPSG: 31466)
                ret = New Ausdehnung(5, 40, 16, 60)
            Case 31467 'Gauß Krüger (Bessel, Potsdam Datum) 3.Streifen (EPSG: 31467)
                ret = New Ausdehnung(5, 40, 16, 60)
            Case 31468 'Gauß Krüger (Bessel, Potsdam Datum) 4.Streifen (EPSG: 31468)
                ret = New Ausdehnung(5, 40, 16, 60)
            Case 31469 'Gauß Krüger (Bessel, Potsdam Datum) 5.Streifen (EPSG: 31469)
                ret = New Ausdehnung(5, 40, 16, 60)
            Case 2397 'Gauß Krüger (Pulkovo 1942(83)) Zone 3 (EPSG: 2397) 'G83 0003
                ret = New Ausdehnung(5, 40, 16, 60)
            Case 2398 'Gauß Krüger (Pulkovo 1942(83)) Zone 4 (EPSG: 2398) 'G83 0004
                ret = New Ausdehnung(5, 40, 16, 60)
            Case 2399 'Gauß Krüger (Pulkovo 1942(83)) Zone 5 (EPSG: 2399) 'G83 0005
                ret = New Ausdehnung(5, 40, 16, 60)
            Case 3398 'Gauß Krüger (Bessel, Rauenberg Datum) 4.Streifen (EPSG: 3398) 'eigentlich RD/83
                ret = New Ausdehnung(5, 40, 16, 60)
            Case 3399 'Gauß Krüger (Bessel, Rauenberg Datum) 5.Streifen (EPSG: 3399) 'eigentlich RD/83
                ret = New Ausdehnung(5, 40, 16, 60)
            Case 4314 'Geogr. Koordinaten (Bessel, Potsdam Datum) (EPSG: 4314)
                ret = New Ausdehnung(-180, -90, 180, 90)
            Case 4258 'Geogr. Koordinaten (ETRS 89) (EPSG: 4258)
                ret = New Ausdehnung(-180, -90, 180, 90)
            Case 4178 ' Geogr. Koordinaten (Pulkovo 1942(83)) (EPSG: 4178)
                ret = New Ausdehnung(-180, -90, 180, 90)
            Case 4326 ' Geogr. Koordinaten (WGS 84) (EPSG: 4326)
                ret = New Ausdehnung(-180, -90, 180, 90)
            Case 3035 'LAEA (ETRS 89) (EPSG: 3035)
                ret = New Ausdehnung(-35, 24, 45, 85)
            Case 3034 'LCC (ETRS 89) (EPSG: 3034)
                ret = New Ausdehnung(-35, 24, 45, 85)
            Case 3068 'Soldner Berlin (EPSG: 3068)
                ret = New Ausdehnung(12, 51, 14, 53)
            Case 25831 'UTM (ETRS 89) Zone 31 N (EPSG: 25831)
                ret = New Ausdehnung(0, 37, 16, 80)
            Case 25832 'UTM (ETRS 89) Zone 32 N (EPSG: 25832)
                ret = New Ausdehnung(0, 37, 16, 80)
            Case 25833 'UTM (ETRS 89) Zone 33 N (EPSG: 25833)
                ret = New Ausdehnung(0, 37, 16, 80)
            Case 325833 'UTM (ETRS 89) Zone 33 N (führende 3) (EPSG: 325833)
                ret = New Ausdehnung(0, 37, 16, 80)
            Case 5650 'UTM (ETRS 89) Zone 33 N (führende 33) (EPSG: 5650)
                ret = New Ausdehnung(0, 37, 16, 80)
            Case 4647 'UTM (ETRS 89) Zone 32 N (führende 32) (EPSG: 4647)
                ret = New Ausdehnung(0, 37, 16, 80)

            Case 3857 'Web-Mercator (EPSG: 3857)
                ret = New Ausdehnung(-180, -90, 180, 90)

            Case 6933 'NSIDC EASE-Grid 2.0 Global (EPSG: 6933)
                ret = New Ausdehnung(-180, -90, 180, 90)

            Case Else
                ret = New Ausdehnung(-180, -90, 180, 90)
        End Select

        Return ret
    End Function

    ''' <summary>
    ''' Only the four geographic systems return False. Unlisted numbers count as metric.
    ''' </summary>
    Public Function IsMetrisch(EPSG As Integer) As Boolean
        If _EPSGAlias.ContainsKey(EPSG) Then
            EPSG = _EPSGAlias(EPSG)
        End If

        Select Case EPSG
            Case 31466 'Gauß Krüger (Bessel, Potsdam Datum) 2.Streifen (EPSG: 31466)
                Return True
            Case 31467 'Gauß Krüger (Bessel, Potsdam Datum) 3.Streifen (EPSG: 31467)
                Return True
            Case 31468 'Gauß Krüger (Bessel, Potsdam Datum) 4.Streifen (EPSG: 31468)
                Return True
            Case 31469 'Gauß Krüger (Bessel, Potsdam Datum) 5.Streifen (EPSG: 31469)
                Return True
            Case 2397 'Gauß Krüger (Pulkovo 1942(83)) Zone 3 (EPSG: 2397) 'G83 0003
                Return True
            Case 2398 'Gauß Krüger (Pulkovo 1942(83)) Zone 4 (EPSG: 2398) 'G83 0004
                Return True
            Case 2399 'Gauß Krüger (Pulkovo 1942(83)) Zone 5 (EPSG: 2399) 'G83 0005
                Return True
            Case 3398 'Gauß Krüger (Bessel, Rauenberg Datum) 4.Streifen (EPSG: 3398) 'eigentlich RD/83
                Return True
            Case 3399 'Gauß Krüger (Bessel, Rauenberg Datum) 5.Streifen (EPSG: 3399) 'eigentlich RD/83
                Return True
            Case 4314 'Geogr. Koordinaten (Bessel, Potsdam Datum) (EPSG: 4314)
                Return False
            Case 4258 'Geogr. Koordinaten (ETRS 89) (EPSG: 4258)
                Return False
            Case 4178 ' Geogr. Koordinaten (Pulkovo 1942(83)) (EPSG: 4178)
                Return False
            Case 4326 ' Geogr. Koordinaten (WGS 84) (EPSG: 4326)
                Return False
            Case 3035 'LAEA (ETRS 89) (EPSG: 3035)
                Return True
            Case 3034 'LCC (ETRS 89) (EPSG: 3034)
                Return True
            Case 3068
                Return True
            Case 25831 'UTM (ETRS 89) Zone 31 N (EPSG: 25831)
                Return True
            Case 25832 'UTM (ETRS 89) Zone 32 N (EPSG: 25832)
                Return True
            Case 25833 'UTM (ETRS 89) Zone 33 N (EPSG: 25833)
                Return True
            Case 325833 'UTM (ETRS 89) Zone 33 N (führende 3) (EPSG: 325833)
                Return True
            Case 5650 'UTM (ETRS 89) Zone 33 N (führende 33) (EPSG: 5650)
                Return True
            Case 4647 'UTM (ETRS 89) Zone 32 N (führende 32) (EPSG: 4647)
                Return True
            Case 3857 'Web-Mercator (EPSG: 3857)
                Return True

            Case 6933 'NSIDC EASE-Grid 2.0 Global (EPSG: 6933)
                Return True

            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Returns Nothing for unlisted numbers, unlike GetValidExtent.
    ''' </summary>
    Public Function GetBounds(EPSG As Integer) As Ausdehnung
        Dim ret As Ausdehnung

        If _EPSGAlias.ContainsKey(EPSG) Then
            EPSG = _EPSGAlias(EPSG)
        End If

        Select Case EPSG
            Case 31466 'Gauß Krüger (Bessel, Potsdam Datum) 2.Streifen (EPSG: 31466)
                ret = New Ausdehnung(5.87, 49.1, 7.5, 53.75)
            Case 31467 'Gauß Krüger (Bessel, Potsdam Datum) 3.Streifen (EPSG: 31467)
                ret = New Ausdehnung(7.5, 47.27, 10.5, 55.06)
            Case 31468 'Gauß Krüger (Bessel, Potsdam Datum) 4.Streifen (EPSG: 31468)
                ret = New Ausdehnung(10.5, 47.27, 13.5, 55.06)
            Case 31469 'Gauß Krüger (Bessel, Potsdam Datum) 5.Streifen (EPSG: 31469)
                ret = New Ausdehnung(13.5, 47.27, 16.5, 55.06)
            Case 2397 'Gauß Krüger (Pulkovo 1942(83)) Zone 3 (EPSG: 2397) 'G83 0003
                ret = New Ausdehnung(9.87, 50.35, 10.5, 51.58)
            Case 2398 'Gauß Krüger (Pulkovo 1942(83)) Zone 4 (EPSG: 2398) 'G83 0004
                ret = New Ausdehnung(10.5, 48.9, 13.5, 54.72)
            Case 2399 'Gauß Krüger (Pulkovo 1942(83)) Zone 5 (EPSG: 2399) 'G83 0005
                ret = New Ausdehnung(13.5, 46.5, 16.5, 54.6)
            Case 3398 'Gauß Krüger (Bessel, Rauenberg Datum) 4.Streifen (EPSG: 3398) 'eigentlich RD/83
                ret = New Ausdehnung(11.87, 50.15, 13.5, 51.69)
            Case 3399 'Gauß Krüger (Bessel, Rauenberg Datum) 5.Streifen (EPSG: 3399) 'eigentlich RD/83
                ret = New Ausdehnung(13.5, 50.6, 15.04, 51.57)
            Case 4314 'Geogr. Koordinaten (Bessel, Potsdam Datum) (EPSG: 4314)
                ret = New Ausdehnung(5.87, 47.27, 13.83, 55.04)
            Case 4258 'Geogr. Koordinaten (ETRS 89) (EPSG: 4258)
                ret = New Ausdehnung(-10.67, 34.5, 31.55, 71.05)
            Case 4178 ' Geogr. Koordinaten (Pulkovo 1942(83)) (EPSG: 4178)
                ret = New Ausdehnung(9.87, 39.67, 29.7, 54.87)
            Case 4326 ' Geogr. Koordinaten (WGS 84) (EPSG: 4326)
                ret = New Ausdehnung(-180, -90, 180, 90)
            Case 3035 'LAEA (ETRS 89) (EPSG: 3035)
                ret = New Ausdehnung(-10.67, 34.5, 31.55, 71.05)
            Case 3034 'LCC (ETRS 89) (EPSG: 3034)
                ret = New Ausdehnung(-10.67, 34.5, 31.55, 71.05)
            Case 3068 'Soldner Berlin (EPSG: 3068)
                ret = New Ausdehnung(13.08, 52.33, 13.77, 52.68)
            Case 25831 'UTM (ETRS 89) Zone 31 N (EPSG: 25831)
                ret = New Ausdehnung(0, 38.5, 6, 62.33)
            Case 25832 'UTM (ETRS 89) Zone 32 N (EPSG: 25832)
                ret = New Ausdehnung(5.05, 36.5, 12, 70)
            Case 25833 'UTM (ETRS 89) Zone 33 N (EPSG: 25833)
                ret = New Ausdehnung(12, 35.5, 21, 80.05)
            Case 325833 'UTM (ETRS 89) Zone 33 N (führende 3) (EPSG: 325833)
                ret = New Ausdehnung(12, 35.5, 21, 80.05)
            Case 5650 'UTM (ETRS 89) Zone 33 N (führende 33) (EPSG: 5650)
                ret = New Ausdehnung(12, 35.5, 21, 80.05)
            Case 4647 'UTM (ETRS 89) Zone 32 N (führende 32) (EPSG: 4647)
                ret = New Ausdehnung(5.05, 36.5, 12, 70)

            Case 3857 'Web-Mercator (EPSG: 3857)
                ret = New Ausdehnung(-180, -90, 180, 90)

            Case 6933 'NSIDC EASE-Grid 2.0 Global (EPSG: 6933)
                ret = New Ausdehnung(-180, -90, 180, 90)

            Case Else
                ret = Nothing

        End Select

        Return ret
    End Function

    ''' <summary>
    ''' X is a longitude in degrees. The result is 0 outside [-180, 180], at ±180 and at 0. East: 31
    ''' + floor(X/6), so 9 gives 32 and 13.4 gives 33. West: 30 - floor(|X|/6), so -3 gives 30 and
    ''' -9 gives 29. Latitude plays no part.
    ''' </summary>
    Public Function GetUTMZone(X As Double) As Integer
        Dim lngZone As Integer
        Dim bolWest As Boolean

        ' keine UTM-Zone
        If X < -180 Then Return 0
        If X > 180 Then Return 0
        If X = -180 Then Return 0
        If X = 0 Then Return 0
        If X = 180 Then Return 0

        If X < 0 Then
            bolWest = True
            X = Math.Abs(X)
        End If
        ' Math.Floor returns a Double, which the assignment converts to Integer.
        lngZone = Math.Floor(X / 6)
        If bolWest Then
            lngZone = 30 - lngZone ' different to zones in eastern hemisphere!
        Else
            lngZone = 31 + lngZone
        End If

        Return lngZone
    End Function

    Public Function GetUTMZonePROJ4(X As Double) As String
        Dim intZone As Integer

        intZone = GetUTMZone(X)
        If intZone = 0 Then
            Return ""
        End If

        ' The text is identical to GetProj4String for 25831 to 25833, so zones 31 to 33 map back
        ' to those numbers.
        Return "+proj=utm +zone=" & intZone.ToString & " +ellps=GRS80 +units=m +no_defs +datum=WGS84"

    End Function

    ''' <summary>
    ''' x is longitude and y latitude in degrees, with strict bounds, so x = -10 exactly falls to
    ''' 6933. Inside the box the result is the European equal-area LAEA (3035), elsewhere the global
    ''' equal-area EASE-Grid 2.0 (6933).
    ''' </summary>
    Public Function GetEPSGForAreaCalculation(x As Double, y As Double) As Integer
        If x > -10 And x < 25 And y > 34 And y < 70 Then
            Return 3035
        Else
            Return 6933
        End If
    End Function

    ''' <summary>
    ''' Zones 31 to 33 resolve through the sorted text. Other zones resolve only if the last stage
    ''' finds a listed system, otherwise 0.
    ''' </summary>
    Public Function GetUTMZoneEPSG(X As Double) As Integer
        Dim intZone As Integer
        Dim sProj4 As String

        intZone = GetUTMZone(X)
        If intZone = 0 Then
            Return 0
        End If

        sProj4 = "+proj=utm +zone=" & intZone.ToString & " +ellps=GRS80 +units=m +no_defs +datum=WGS84"

        Return GetEPSGFromProj4String(sProj4)

    End Function

    ''' <summary>
    ''' Unlisted numbers get "X".
    ''' </summary>
    Public Function GetLabelX(EPSG As Integer) As String
        If _EPSGAlias.ContainsKey(EPSG) Then
            EPSG = _EPSGAlias(EPSG)
        End If

        Select Case EPSG
            Case 31466 'Gauß Krüger (Bessel, Potsdam Datum) 2.Streifen (EPSG: 31466)
                Return "Rechtswert"
            Case 31467 'Gauß Krüger (Bessel, Potsdam Datum) 3.Streifen (EPSG: 31467)
                Return "Rechtswert"
            Case 31468 'Gauß Krüger (Bessel, Potsdam Datum) 4.Streifen (EPSG: 31468)
                Return "Rechtswert"
            Case 31469 'Gauß Krüger (Bessel, Potsdam Datum) 5.Streifen (EPSG: 31469)
                Return "Rechtswert"
            Case 2397 'Gauß Krüger (Pulkovo 1942(83)) Zone 3 (EPSG: 2397) 'G83 0003
                Return "Rechtswert"
            Case 2398 'Gauß Krüger (Pulkovo 1942(83)) Zone 4 (EPSG: 2398) 'G83 0004
                Return "Rechtswert"
            Case 2399 'Gauß Krüger (Pulkovo 1942(83)) Zone 5 (EPSG: 2399) 'G83 0005
                Return "Rechtswert"
            Case 3398 'Gauß Krüger (Bessel, Rauenberg Datum) 4.Streifen (EPSG: 3398) 'eigentlich RD/83
                Return "Rechtswert"
            Case 3399 'Gauß Krüger (Bessel, Rauenberg Datum) 5.Streifen (EPSG: 3399) 'eigentlich RD/83
                Return "Rechtswert"
            Case 4314 'Geogr. Koordinaten (Bessel, Potsdam Datum) (EPSG: 4314)
                Return "Länge"
            Case 4258 'Geogr. Koordinaten (ETRS 89) (EPSG: 4258)
                Return "Länge"
            Case 4178 ' Geogr. Koordinaten (Pulkovo 1942(83)) (EPSG: 4178)
                Return "Länge"
            Case 4326 ' Geogr. Koordinaten (WGS 84) (EPSG: 4326)
                Return "Länge"
            Case 3035 'LAEA (ETRS 89) (EPSG: 3035)
                Return "Rechtswert"
            Case 3034 'LCC (ETRS 89) (EPSG: 3034)
                Return "Rechtswert"
            Case 3068 'Soldner Berlin (EPSG: 3068)
                Return "Rechtswert"
            Case 25831 'UTM (ETRS 89) Zone 31 N (EPSG: 25831)
                Return "Rechtswert"
            Case 25832 'UTM (ETRS 89) Zone 32 N (EPSG: 25832)
                Return "Rechtswert"
            Case 25833 'UTM (ETRS 89) Zone 33 N (EPSG: 25833)
                Return "Rechtswert"
            Case 325833 'UTM (ETRS 89) Zone 33 N (führende 3) (EPSG: 325833)
                Return "Rechtswert"
            Case 5650 'UTM (ETRS 89) Zone 33 N (führende 33) (EPSG: 5650)
                Return "Rechtswert"
            Case 4647 'UTM (ETRS 89) Zone 32 N (führende 32) (EPSG: 4647)
                Return "Rechtswert"
            Case 3857 'Web-Mercator (EPSG: 3857)
                Return "Rechtswert"

            Case 6933 'NSIDC EASE-Grid 2.0 Global (EPSG: 6933)
                Return "Rechtswert"

            Case Else
                Return "X"
        End Select
    End Function

    ''' <summary>
    ''' Unlisted numbers get "Y".
    ''' </summary>
    Public Function GetLabelY(EPSG As Integer) As String
        If _EPSGAlias.ContainsKey(EPSG) Then
            EPSG = _EPSGAlias(EPSG)
        End If

        Select Case EPSG
            Case 31466 'Gauß Krüger (Bessel, Potsdam Datum) 2.Streifen (EPSG: 31466)
                Return "Hochwert"
            Case 31467 'Gauß Krüger (Bessel, Potsdam Datum) 3.Streifen (EPSG: 31467)
                Return "Hochwert"
            Case 31468 'Gauß Krüger (Bessel, Potsdam Datum) 4.Streifen (EPSG: 31468)
                Return "Hochwert"
            Case 31469 'Gauß Krüger (Bessel, Potsdam Datum) 5.Streifen (EPSG: 31469)
                Return "Hochwert"
            Case 2397 'Gauß Krüger (Pulkovo 1942(83)) Zone 3 (EPSG: 2397) 'G83 0003
                Return "Hochwert"
            Case 2398 'Gauß Krüger (Pulkovo 1942(83)) Zone 4 (EPSG: 2398) 'G83 0004
                Return "Hochwert"
            Case 2399 'Gauß Krüger (Pulkovo 1942(83)) Zone 5 (EPSG: 2399) 'G83 0005
                Return "Hochwert"
            Case 3398 'Gauß Krüger (Bessel, Rauenberg Datum) 4.Streifen (EPSG: 3398) 'eigentlich RD/83
                Return "Hochwert"
            Case 3399 'Gauß Krüger (Bessel, Rauenberg Datum) 5.Streifen (EPSG: 3399) 'eigentlich RD/83
                Return "Hochwert"
            Case 4314 'Geogr. Koordinaten (Bessel, Potsdam Datum) (EPSG: 4314)
                Return "Breite"
            Case 4258 'Geogr. Koordinaten (ETRS 89) (EPSG: 4258)
                Return "Breite"
            Case 4178 ' Geogr. Koordinaten (Pulkovo 1942(83)) (EPSG: 4178)
                Return "Breite"
            Case 4326 ' Geogr. Koordinaten (WGS 84) (EPSG: 4326)
                Return "Breite"
            Case 3035 'LAEA (ETRS 89) (EPSG: 3035)
                Return "Hochwert"
            Case 3034 'LCC (ETRS 89) (EPSG: 3034)
                Return "Hochwert"
            Case 3068
                Return "Hochwert"
            Case 25831 'UTM (ETRS 89) Zone 31 N (EPSG: 25831)
                Return "Hochwert"
            Case 25832 'UTM (ETRS 89) Zone 32 N (EPSG: 25832)
                Return "Hochwert"
            Case 25833 'UTM (ETRS 89) Zone 33 N (EPSG: 25833)
                Return "Hochwert"
            Case 325833 'UTM (ETRS 89) Zone 33 N (führende 3) (EPSG: 325833)
                Return "Hochwert"
            Case 5650 'UTM (ETRS 89) Zone 33 N (führende 33) (EPSG: 5650)
                Return "Hochwert"
            Case 4647 'UTM (ETRS 89) Zone 32 N (führende 32) (EPSG: 4647)
                Return "Hochwert"
            Case 3857 'Web-Mercator (EPSG: 3857)
                Return "Hochwert"

            Case 6933 'NSIDC EASE-Grid 2.0 Global (EPSG: 6933)
                Return "Hochwert"

            Case Else
                Return "Y"
        End Select
    End Function

    ''' <summary>
    ''' Geographic and unlisted numbers return True.
    ''' </summary>
    Public Function HasDecimals(EPSG As Integer) As Boolean

        If _EPSGAlias.ContainsKey(EPSG) Then
            EPSG = _EPSGAlias(EPSG)
        End If

        Select Case EPSG
            Case 31466 'Gauß Krüger (Bessel, Potsdam Datum) 2.Streifen (EPSG: 31466)
                Return False
            Case 31467 'Gauß Krüger (Bessel, Potsdam Datum) 3.Streifen (EPSG: 31467)
                Return False
            Case 31468 'Gauß Krüger (Bessel, Potsdam Datum) 4.Streifen (EPSG: 31468)
                Return False
            Case 31469 'Gauß Krüger (Bessel, Potsdam Datum) 5.Streifen (EPSG: 31469)
                Return False
            Case 2397 'Gauß Krüger (Pulkovo 1942(83)) Zone 3 (EPSG: 2397) 'G83 0003
                Return False
            Case 2398 'Gauß Krüger (Pulkovo 1942(83)) Zone 4 (EPSG: 2398) 'G83 0004
                Return False
            Case 2399 'Gauß Krüger (Pulkovo 1942(83)) Zone 5 (EPSG: 2399) 'G83 0005
                Return False
            Case 3398 'Gauß Krüger (Bessel, Rauenberg Datum) 4.Streifen (EPSG: 3398) 'eigentlich RD/83
                Return False
            Case 3399 'Gauß Krüger (Bessel, Rauenberg Datum) 5.Streifen (EPSG: 3399) 'eigentlich RD/83
                Return False
            Case 4314 'Geogr. Koordinaten (Bessel, Potsdam Datum) (EPSG: 4314)
                Return True
            Case 4258 'Geogr. Koordinaten (ETRS 89) (EPSG: 4258)
                Return True
            Case 4178 ' Geogr. Koordinaten (Pulkovo 1942(83)) (EPSG: 4178)
                Return True
            Case 4326 ' Geogr. Koordinaten (WGS 84) (EPSG: 4326)
                Return True
            Case 3035 'LAEA (ETRS 89) (EPSG: 3035)
                Return False
            Case 3034 'LCC (ETRS 89) (EPSG: 3034)
                Return False
            Case 3068 'Soldner Berlin (EPSG: 3068)
                Return False
            Case 25831 'UTM (ETRS 89) Zone 31 N (EPSG: 25831)
                Return False
            Case 25832 'UTM (ETRS 89) Zone 32 N (EPSG: 25832)
                Return False
            Case 25833 'UTM (ETRS 89) Zone 33 N (EPSG: 25833)
                Return False
            Case 325833 'UTM (ETRS 89) Zone 33 N (führende 3) (EPSG: 325833)
                Return False
            Case 5650 'UTM (ETRS 89) Zone 33 N (führende 33) (EPSG: 5650)
                Return False
            Case 4647 'UTM (ETRS 89) Zone 32 N (führende 32) (EPSG: 4647)
                Return False
            Case 3857 'Web-Mercator (EPSG: 3857)
                Return False

            Case 6933 'NSIDC EASE-Grid 2.0 Global (EPSG: 6933)
                Return False

            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' 25832 gives "25832: UTM (ETRS 89) Zone 32 N". An alias shows its resolved number, so 900913
    ''' gives "3857: WebTileServer WGS84-Web-Mercator". Unlisted numbers give "".
    ''' </summary>
    Public Function GetNameWithEPSGFirst(EPSG As Integer) As String
        Dim strEPSG As String = ""

        If _EPSGAlias.ContainsKey(EPSG) Then
            EPSG = _EPSGAlias(EPSG)
        End If

        If _Names.ContainsKey(EPSG) Then
            strEPSG = EPSG.ToString & ": " & _Names(EPSG)
            If strEPSG.Contains(" (EPSG") Then
                ' The text is cut at the first " (EPSG" and trimmed.
                strEPSG = strEPSG.Substring(0, strEPSG.IndexOf(" (EPSG")).Trim
            End If
            Return strEPSG
        End If
        Return ""
    End Function

    Public Function GetName(EPSG As Integer) As String
        If _EPSGAlias.ContainsKey(EPSG) Then
            EPSG = _EPSGAlias(EPSG)
        End If

        If _Names.ContainsKey(EPSG) Then
            Return _Names(EPSG)
        End If
        Return ""
    End Function

    Public Function GetESRIString(EPSG As Integer) As String

        If _EPSGAlias.ContainsKey(EPSG) Then
            EPSG = _EPSGAlias(EPSG)
        End If

        If _ESRIStrings.ContainsKey(EPSG) Then
            Return _ESRIStrings(EPSG)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' A result of 0 or less gives "".
    ''' </summary>
    Public Function GetESRIString(Proj4String As String) As String
        Dim EPSG As Integer

        EPSG = GetEPSGFromProj4String(Proj4String)

        If EPSG > 0 Then Return GetESRIString(EPSG)

        Return ""
    End Function

    ''' <summary>
    ''' Lowercases the text, splits it on "+" and sorts by key. For a repeated key the first value
    ''' is kept. A value containing "=" keeps only the part before the second "=". Keys without a
    ''' value come out as "+key". For example, "+proj=utm +zone=32 +ellps=GRS80" becomes
    ''' "+ellps=grs80 +proj=utm +zone=32".
    ''' </summary>
    Private Function GetSortedProj4String(Proj4 As String) As String
        Dim parts As String()
        Dim sorted As SortedList(Of String, String)
        Dim key, value As String
        Dim ret As New Text.StringBuilder

        sorted = New SortedList(Of String, String)
        Proj4 = Proj4.Trim.ToLower
        For Each sEintrag As String In Proj4.Split("+"c)
            If sEintrag.Trim = "" Then Continue For
            key = sEintrag.Trim
            value = ""
            If sEintrag.Contains("=") Then
                parts = sEintrag.Trim.Split("="c)
                If parts.Length > 1 Then
                    key = parts(0).Trim
                    value = parts(1).Trim
                End If
            End If
            If Not sorted.ContainsKey(key) Then
                sorted.Add(key, value)
            End If
        Next
        For Each kvp In sorted
            If kvp.Value.Trim <> "" Then
                ret.Append("+" & kvp.Key & "=" & kvp.Value & " ")
            Else
                ret.Append("+" & kvp.Key & " ")
            End If
        Next

        Return ret.ToString.Trim
    End Function
    ''' <summary>
    ''' Keeps one Bezugssystem per resolved number for all instances. The lock also makes the Proj4
    ''' parse happen once per number. A parse result of Nothing is cached as well, so a failing
    ''' number stays Nothing without being parsed again. 0 and numbers without a Proj4 text return
    ''' Nothing and are not cached.
    ''' </summary>
    Public Function GetBezugssystem(EPSG As Integer) As Bezugssystem
        Dim sProj4 As String
        Dim oRet As Bezugssystem

        If _EPSGAlias.ContainsKey(EPSG) Then
            EPSG = _EPSGAlias(EPSG)
        End If

        If EPSG = 0 Then Return Nothing

        SyncLock _Bezugssysteme
            If _Bezugssysteme.ContainsKey(EPSG) Then
                Return _Bezugssysteme(EPSG)
            End If

            ' GetProj4String gives the same text in every instance, which keeps the shared cache
            ' valid for all of them.
            sProj4 = GetProj4String(EPSG)
            If sProj4.Trim = "" Then
                Return Nothing
            End If

            oRet = Bezugssystem.AusProj4OderNichts(sProj4)
            _Bezugssysteme.Add(EPSG, oRet)

            Return oRet
        End SyncLock

    End Function

    Public Function GetProj4String(EPSG As Integer) As String
        If _EPSGAlias.ContainsKey(EPSG) Then
            EPSG = _EPSGAlias(EPSG)
        End If
        Select Case EPSG
            Case 31466 'Gauß Krüger (Bessel, Potsdam Datum) 2.Streifen (EPSG: 31466)
                Return "+proj=tmerc +lat_0=0 +lon_0=6 +k=1.000000 +x_0=2500000 +y_0=0 +ellps=bessel +units=m +no_defs +datum=potsdam"
            Case 31467 'Gauß Krüger (Bessel, Potsdam Datum) 3.Streifen (EPSG: 31467)
                Return "+proj=tmerc +lat_0=0 +lon_0=9 +k=1.000000 +x_0=3500000 +y_0=0 +ellps=bessel +units=m +no_defs +datum=potsdam"
            Case 31468 'Gauß Krüger (Bessel, Potsdam Datum) 4.Streifen (EPSG: 31468)
                Return Proj4_31468
            Case 31469 'Gauß Krüger (Bessel, Potsdam Datum) 5.Streifen (EPSG: 31469)
                Return "+proj=tmerc +lat_0=0 +lon_0=15 +k=1.000000 +x_0=5500000 +y_0=0 +ellps=bessel +units=m +no_defs +datum=potsdam"
            Case 2397 'Gauß Krüger (Pulkovo 1942(83)) Zone 3 (EPSG: 2397) 'G83 0003
                Return "+proj=tmerc +lat_0=0 +lon_0=9 +k=1 +x_0=3500000 +y_0=0 +ellps=krass +towgs84=24,-123,-94,0.02,-0.25,-0.13,1.1 +units=m +no_defs"
            Case 2398 'Gauß Krüger (Pulkovo 1942(83)) Zone 4 (EPSG: 2398) 'G83 0004
                Return "+proj=tmerc +lat_0=0 +lon_0=12 +k=1 +x_0=4500000 +y_0=0 +ellps=krass +towgs84=24,-123,-94,0.02,-0.25,-0.13,1.1 +units=m +no_defs"
            Case 2399 'Gauß Krüger (Pulkovo 1942(83)) Zone 5 (EPSG: 2399) 'G83 0005
                Return "+proj=tmerc +lat_0=0 +lon_0=15 +k=1 +x_0=5500000 +y_0=0 +ellps=krass +towgs84=24,-123,-94,0.02,-0.25,-0.13,1.1 +units=m +no_defs"
            Case 3398 'Gauß Krüger (Bessel, Rauenberg Datum) 4.Streifen (EPSG: 3398) 'eigentlich RD/83
                Return "+proj=tmerc +lat_0=0 +lon_0=12 +k=1 +x_0=4500000 +y_0=0 +ellps=bessel +towgs84=591.28,81.35,396.39,1.477,-0.0736,-1.458,9.82 +units=m +no_defs"
            Case 3399 'Gauß Krüger (Bessel, Rauenberg Datum) 5.Streifen (EPSG: 3399) 'eigentlich RD/83
                Return "+proj=tmerc +lat_0=0 +lon_0=15 +k=1 +x_0=5500000 +y_0=0 +ellps=bessel +towgs84=591.28,81.35,396.39,1.477,-0.0736,-1.458,9.82 +units=m +no_defs"
            Case 4314 'Geogr. Koordinaten (Bessel, Potsdam Datum) (EPSG: 4314)
                Return "+proj=longlat +ellps=bessel +datum=potsdam +no_defs"
            Case 4258 'Geogr. Koordinaten (ETRS 89) (EPSG: 4258)
                Return "+proj=longlat +ellps=GRS80 +no_defs"
            Case 4178 ' Geogr. Koordinaten (Pulkovo 1942(83)) (EPSG: 4178)
                Return "+proj=longlat +ellps=krass +towgs84=24,-123,-94,0.02,-0.25,-0.13,1.1 +no_defs"
            Case 4326 ' Geogr. Koordinaten (WGS 84) (EPSG: 4326)
                Return Proj4_WGS84
            Case 3035 'LAEA (ETRS 89) (EPSG: 3035)
                Return Proj4_LAEA
            Case 3034 'LCC (ETRS 89) (EPSG: 3034)
                Return "+proj=lcc +lat_1=35 +lat_2=65 +lat_0=52 +lon_0=10 +x_0=4000000 +y_0=2800000 +ellps=GRS80 +units=m +no_defs"
            Case 3068 'Soldner Berlin (EPSG: 3068)
                Return "+proj=cass +lat_0=52.41864827777778 +lon_0=13.62720366666667 +x_0=40000 +y_0=10000 +ellps=bessel +datum=potsdam +units=m +no_defs"
            Case 25831 'UTM (ETRS 89) Zone 31 N (EPSG: 25831)
                Return "+proj=utm +zone=31 +ellps=GRS80 +units=m +no_defs +datum=WGS84"
            Case 25832 'UTM (ETRS 89) Zone 32 N (EPSG: 25832)
                Return "+proj=utm +zone=32 +ellps=GRS80 +units=m +no_defs +datum=WGS84"
            Case 25833 'UTM (ETRS 89) Zone 33 N (EPSG: 25833)
                Return "+proj=utm +zone=33 +ellps=GRS80 +units=m +no_defs +datum=WGS84"
            Case 325833 'UTM (ETRS 89) Zone 33 N (führende 3) (EPSG: 325833)
                Return "+proj=tmerc +lon_0=15 +ellps=GRS80 +k=0.9996 +units=m +datum=WGS84 +x_0=3500000 +y_0=0 +lat_0=0 +no_defs"
            Case 5650 'UTM (ETRS 89) Zone 33 N (führende 33) (EPSG: 5650)
                Return "+proj=tmerc +lon_0=15 +ellps=GRS80 +k=0.9996 +units=m +datum=WGS84 +x_0=33500000 +y_0=0 +lat_0=0 +no_defs"
            Case 4647 'UTM (ETRS 89) Zone 32 N (führende 32) (EPSG: 4647)
                Return "+proj=tmerc +lon_0=9 +ellps=GRS80 +k=0.9996 +units=m +datum=WGS84 +x_0=32500000 +y_0=0 +lat_0=0 +no_defs"
            Case 3857 'Web-Mercator (EPSG: 3857)
                Return Proj4_WebMercator
            Case 6933
                Return Proj4_NSIDC_EASE_Grid_20_Global
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Führt eine gefundene Nummer auf ein aufgeführtes System zurück.
    ''' Unterstützt wird nur, was in eKnownEPSGSystems steht, direkt oder
    ''' über ein Pseudonym; sonst 0.
    ''' </summary>
    Private Function AufGefuehrtesSystem(EPSG As Integer) As Integer

        ' For example, 900913 gives 3857 and 325833 gives itself. An alias whose target is not a
        ' member gives 0.
        If EPSG <= 0 Then Return 0
        If IsKnownSystem(EPSG) Then Return EPSG
        If _EPSGAlias.ContainsKey(EPSG) AndAlso IsKnownSystem(_EPSGAlias(EPSG)) Then
            Return _EPSGAlias(EPSG)
        End If
        Return 0

    End Function

    ''' <summary>
    ''' Die aufgeführten Systeme und Pseudonyme mit ihrem ESRI-String,
    ''' nach Nummer absteigend geordnet.
    ''' </summary>
    Private Function Pruefkandidaten() As List(Of KeyValuePair(Of Integer, String))

        ' Alias keys are included, so 900913's string is a candidate. Numbers without an ESRI
        ' string, such as alias keys 3325833 and 3225832, are dropped.
        Dim oListe As New List(Of KeyValuePair(Of Integer, String))
        Dim oNummern As New List(Of Integer)

        ' Erst die aufgeführten Systeme
        For Each eKnown In [Enum].GetValues(GetType(eKnownEPSGSystems))
            Dim nr = CInt(eKnown)
            If nr > 0 AndAlso Not oNummern.Contains(nr) Then oNummern.Add(nr)
        Next
        ' Dann die Pseudonyme
        For Each nr In _EPSGAlias.Keys
            If nr > 0 AndAlso Not oNummern.Contains(nr) Then oNummern.Add(nr)
        Next

        ' Descending order decides which number wins when two candidates fit.
        oNummern.Sort()
        oNummern.Reverse()

        ' Nur Systeme mit bekanntem Textwert kommen infrage
        For Each nr In oNummern
            If _ESRIStrings.ContainsKey(nr) Then
                Dim sWert = _ESRIStrings(nr)
                If (sWert IsNot Nothing) AndAlso sWert.Trim <> "" Then
                    oListe.Add(New KeyValuePair(Of Integer, String)(nr, sWert))
                End If
            End If
        Next

        Return oListe

    End Function
    Public Function GetEPSGFromProj4String(Proj4String As String) As Integer

        ' Das Ergebnis hängt allein vom Text ab. Darum wird es je Text
        ' einmal ermittelt und danach nachgeschlagen.
        If Proj4String Is Nothing Then Return 0

        ' The result is cached per exact input text in a table shared by all instances. Texts that
        ' differ only in spacing or case get separate entries with the same result. Nothing
        ' returns 0 before the cache because a Dictionary key may not be Nothing.
        Dim sKey = Proj4String
        Dim nNummer As Integer

        SyncLock _EPSGAusProj4
            If _EPSGAusProj4.TryGetValue(sKey, nNummer) Then Return nNummer
        End SyncLock

        ' The lock is not held while computing, so two threads may compute the same text at once.
        ' Both store the same number.
        nNummer = ErmittleEPSGAusProj4(Proj4String)

        SyncLock _EPSGAusProj4
            _EPSGAusProj4(sKey) = nNummer
        End SyncLock

        Return nNummer

    End Function

    ''' <summary>
    ''' Works in three stages: exact known texts, then identity after sorting the parameters, then
    ''' geometric equivalence through Bezugssystem. The loops run from the end of Enum.GetValues,
    ''' which lists members by ascending value, so higher numbers are tried first.
    ''' </summary>
    Private Function ErmittleEPSGAusProj4(Proj4String As String) As Integer

        Dim sProj4 As String
        Dim arrKnownEPSG_Systems As Integer() = [Enum].GetValues(GetType(eKnownEPSGSystems))

        ' Exakte Übereinstimmung mit bekannten Zeichenfolgen
        Select Case Proj4String.Trim.ToLower
            ' The input is lowercased before it is compared, so only lowercase case labels can
            ' match here.
            Case "+x_0=0 +y_0=0 +lon_0=0 +lat_1=0 +proj=merc +ellps=wgs84 +no_defs"
                Return 3857
            Case "+proj=cea +lat_ts=30 +lon_0=0 +x_0=0 +y_0=0 +datum=WGS84 +units=m +no_defs +type=crs"
                Return 6933
            Case Proj4_TK25.Trim.ToLower
                Return EPSG_TK25
            Case Proj4_WGS84.Trim.ToLower
                Return 4326
            Case Proj4_LAEA.Trim.ToLower
                Return 3035
            Case Proj4_WebMercator.Trim.ToLower
                Return 3857
        End Select

        ' Nach Parametern sortierte Zeichenfolgen vergleichen, die bekannten
        ' Systeme von hinten nach vorne.
        Proj4String = GetSortedProj4String(Proj4String)

        ' Sorting makes parameter order irrelevant, so "+zone=32 +proj=utm" matches "+proj=utm
        ' +zone=32". Values are still compared as text: "+k=1" and "+k=1.000000" differ, and such
        ' a pair only matches in the last stage. Proj4String now holds the sorted, lowercased
        ' form, and that is what the last stage parses.
        For i As Integer = arrKnownEPSG_Systems.Length - 1 To 0 Step -1
            sProj4 = GetProj4String(arrKnownEPSG_Systems(i))
            sProj4 = GetSortedProj4String(sProj4)
            If Proj4String.Trim.ToLower = sProj4.Trim.ToLower Then
                Return arrKnownEPSG_Systems(i)
            End If
        Next

        ' Sonst ein deckungsgleiches bekanntes Bezugssystem suchen
        Dim oSystem As Bezugssystem = Bezugssystem.AusProj4OderNichts(Proj4String)

        ' The first run of this loop makes GetBezugssystem build and cache a system for every
        ' listed number.
        If oSystem Is Nothing Then Return 0

        For i As Integer = arrKnownEPSG_Systems.Length - 1 To 0 Step -1
            If oSystem.IstDeckungsgleich(GetBezugssystem(arrKnownEPSG_Systems(i))) Then Return arrKnownEPSG_Systems(i)
        Next

        Return 0

    End Function

    ''' <summary>
    ''' A path without the .prj extension is turned into the same-named .prj in the same directory,
    ''' so "C:\d\x.shp" becomes "C:\d\x.prj". A missing file gives 0 without a report. Empty or
    ''' unrecognised content is reported with the path as its origin.
    ''' </summary>
    Public Function GetEPSGFromESRIPRJFile(sPath As String) As Integer

        Dim sESRI As String

        If sPath.Trim = "" Then Return 0

        If Path.GetExtension(sPath).ToLower <> ".prj" Then
            sPath = Path.ChangeExtension(sPath, ".prj")
        End If

        If File.Exists(sPath) = False Then
            Return 0
        End If

        ' StreamReader honours a byte-order mark and otherwise reads UTF-8.
        Using sr As New StreamReader(sPath)
            sESRI = sr.ReadToEnd
        End Using

        GetEPSGFromESRIPRJFile = GetEPSGFromESRIString(sESRI)
        If GetEPSGFromESRIPRJFile = 0 Then
            MeldeUnbekanntesSystem(sESRI, sPath)
        End If

    End Function
    ''' <summary>
    ''' Returns a listed EPSG number for an ESRI projection text, or 0. The order is: AUTHORITY
    ''' number, then identity with a stored string ignoring whitespace and case, then the parameter
    ''' comparison. A 0 result is not reported here; only GetEPSGFromESRIPRJFile reports it.
    ''' </summary>
    Public Function GetEPSGFromESRIString(ESRIString As String) As Integer
        If (ESRIString Is Nothing OrElse ESRIString.Trim = "") Then
            Return 0
        End If
        ' Leeren Datumsnamen beim Bessel-Ellipsoid ergänzen
        If ESRIString.ToLower.Contains("299.1528128") Then
            ' Bessel texts (inverse flattening 299.1528128) with an empty datum name get the DHDN
            ' datum name, so they can equal a stored string character for character in the first
            ' check. Every occurrence is replaced, ignoring case.
            ESRIString = Replace(ESRIString, "DATUM[" & """" & """" & ",", "DATUM[" & """" & "D_Deutsches_Hauptdreiecksnetz" & """" & ",", 1, -1, CompareMethod.Text)
        End If

        ' Eine in der Angabe genannte EPSG-Nummer (AUTHORITY) hat Vorrang
        Dim nAuthority As Integer = AufGefuehrtesSystem(EPSGAusAuthority(ESRIString))
        ' An EPSG number from an AUTHORITY section wins over all text comparison, but only if it
        ' resolves to a listed system or alias. An unlisted number gives 0 here, and the text
        ' checks below still run.
        If nAuthority > 0 Then Return nAuthority

        ' Candidates come highest number first, so when two stored strings both fit, the higher
        ' number wins. For example, a Bessel transverse Mercator text with central meridian 12 and
        ' false easting 4500000 fits both 31468 and 3398 in the second check and yields 31468.
        Dim oKandidaten = Pruefkandidaten()

        ' 1. Erste Überprüfung: der Text ohne Leerraum wird mit den hier verwendeten ESRI-Strings verglichen.
        Dim sVergleich = OhneLeerraum(ESRIString)

        For Each kandidat In oKandidaten
            If OhneLeerraum(kandidat.Value) = sVergleich Then
                ' A candidate key may be an alias, so the stored 900913 string returns 3857.
                Return AufGefuehrtesSystem(kandidat.Key)
            End If
        Next

        ' 2. Zweite Überprüfung: die Parameter des Systems werden mit den Parametern der hier verwendeten Daten verglichen.
        Dim sAbbildung = AbbildungNormiert(TextAus(ESRIString, "PROJECTION"))
        Dim dMittelmeridian = ZahlAus(ESRIString, "Central_Meridian")
        Dim dOstversatz = ZahlAus(ESRIString, "False_Easting")
        ' Missing names read as "" and missing numbers as 0. A text with neither a projection nor
        ' an ellipsoid name is rejected before any candidate is tried, since it would otherwise be
        ' compared on absent values alone.
        Dim sSpheroid = TextAus(ESRIString, "SPHEROID")

        ' Ein Kandidat wird anerkannt, wenn Abbildung, Ellipsoid,
        ' Mittelmeridian und False Easting übereinstimmen.
        If sAbbildung = "" AndAlso sSpheroid = "" Then Return 0
        ' Only the normalised projection name, the ellipsoid name, the central meridian (within
        ' 0.000001) and the false easting (within 0.001) are compared. Datum, scale factor,
        ' latitude of origin, false northing and standard parallels play no part. Geographic texts
        ' have no PROJECTION and read 0 for both numbers, so among them the ellipsoid alone
        ' decides: GRS_1980 gives 4258, Bessel_1841 gives 4314.
        For Each kandidat In oKandidaten

            Dim dCentral_Meridian As Double
            Dim dFalse_Easting As Double
            Dim TestString = kandidat.Value
            Dim sTestAbbildung = AbbildungNormiert(TextAus(TestString, "PROJECTION"))
            Dim sTestSpheroid = TextAus(TestString, "SPHEROID")

            If sTestAbbildung = sAbbildung AndAlso sTestSpheroid = sSpheroid Then
                dCentral_Meridian = ZahlAus(TestString, "Central_Meridian")
                dFalse_Easting = ZahlAus(TestString, "False_Easting")
                If Not Math.Abs(dCentral_Meridian - dMittelmeridian) > 0.000001 Then
                    If Not Math.Abs(dFalse_Easting - dOstversatz) > 0.001 Then
                        Return AufGefuehrtesSystem(kandidat.Key)
                    End If
                End If
            End If

        Next

        Return 0

    End Function

    ''' <summary>
    ''' Die EPSG-Nummer aus dem letzten AUTHORITY-Abschnitt, sonst 0.
    ''' </summary>
    Private Function EPSGAusAuthority(ESRIString As String) As Integer

        ' Only the last AUTHORITY section is read, which in WKT belongs to the outermost system.
        ' The first run of digits after "EPSG" is taken, so AUTHORITY["EPSG","25832"] gives 25832.
        ' A number too large for Integer fails TryParse and gives 0.
        Dim nStelle As Integer
        Dim sText As String
        Dim sNachEPSG As String
        Dim nErgebnis As Integer

        ' Der Bezug steht als eigener Abschnitt: AUTHORITY["EPSG","25832"]
        nStelle = ESRIString.LastIndexOf("AUTHORITY", StringComparison.OrdinalIgnoreCase)
        If nStelle < 0 Then Return 0

        ' Von hier vorwärts suchen, nicht von vorne - ohne EPSG ist es nichts
        sText = ESRIString.Substring(nStelle)
        ' The search starts at the last AUTHORITY, so an EPSG reference of an inner datum or
        ' ellipsoid is not taken for the system's number. A last AUTHORITY with no EPSG after it
        ' gives 0.
        If sText.IndexOf("EPSG", StringComparison.OrdinalIgnoreCase) < 0 Then Return 0

        ' Ziffernfolge nach dem Namen des Bezugs
        Dim sbZiffern As New Text.StringBuilder
        Dim bGefunden As Boolean = False
        ' Characters before the first digit, such as the quote and comma, are skipped. The first
        ' non-digit after a digit ends the number.
        sNachEPSG = sText.Substring(sText.IndexOf("EPSG", StringComparison.OrdinalIgnoreCase) + 4)
        For Each eChar As Char In sNachEPSG
            If Char.IsDigit(eChar) Then
                sbZiffern.Append(eChar)
                bGefunden = True
            ElseIf bGefunden Then
                Exit For
            End If
        Next

        If sbZiffern.Length = 0 Then Return 0
        If Integer.TryParse(sbZiffern.ToString, nErgebnis) = False Then Return 0

        Return nErgebnis

    End Function

    ''' <summary>
    ''' Inhalt ohne Leer- und Formatierungszeichen und ohne Groß-Kleinschreibung
    ''' vereinheitlicht - ein String bekannten Typs ist dadurch unempfindlich
    ''' gegen bloße Formatierung.
    ''' </summary>
    Private Function OhneLeerraum(Text As String) As String

        ' Whitespace inside quoted names is removed too, so "WGS 84 / Pseudo-Mercator" and
        ' "WGS84/Pseudo-Mercator" compare equal. Text must not be Nothing.
        Dim sb As New StringBuilder(Text.Length)
        For Each c As Char In Text
            If Not Char.IsWhiteSpace(c) Then sb.Append(Char.ToLowerInvariant(c))
        Next
        Return sb.ToString

    End Function

    ''' <summary>
    ''' Name eines Abschnitts wie PROJECTION[...], in Kleinschreibung
    ''' vereinheitlicht
    ''' </summary>
    Private Function TextAus(ESRIString As String, Schluessel As String) As String

        ' Only the first occurrence is read, so SPHEROID["GRS_1980",...] gives "grs_1980". The
        ' result is "" if the key or the closing quote is missing.
        Dim i As Integer, e As Integer

        i = ESRIString.IndexOf(Schluessel & "[" & """", StringComparison.OrdinalIgnoreCase)
        If i < 0 Then Return ""

        ' The +2 skips the "[" and the opening quote.
        Dim a = i + Schluessel.Length + 2
        e = ESRIString.IndexOf(""""c, a)
        If e < 0 Then Return ""

        Return ESRIString.Substring(a, e - a).Trim.ToLowerInvariant

    End Function

    ''' <summary>
    ''' Übliche Namen von Abbildungsvorschriften auf ein normiertes
    ''' Schlüsselwort heben.
    ''' </summary>
    Private Function AbbildungNormiert(Name As String) As String

        ' Names not listed pass through lowercased, so "Behrmann" stays "behrmann", and only
        ' Behrmann texts match 6933 in the parameter check.
        Select Case If(Name, "").Trim.ToLowerInvariant
            Case "mercator", "mercator_auxiliary_sphere", "mercator_1sp", "mercator_2sp", "popular_visualisation_pseudo_mercator"
                Return "mercator"
            Case "transverse_mercator", "gauss_kruger", "transverse_mercator_south_orientated"
                Return "transverse_mercator"
            Case "lambert_conformal_conic", "lambert_conformal_conic_1sp", "lambert_conformal_conic_2sp"
                Return "lambert_conformal_conic"
            Case "cassini", "cassini_soldner"
                Return "cassini"
            Case Else
                Return If(Name, "").Trim.ToLowerInvariant
        End Select

    End Function

    ''' <summary>
    ''' Name des Systems aus der Angabe herausholen (PROJCS, sonst GEOGCS).
    ''' </summary>
    Public Function NameAusESRIString(ESRIString As String) As String

        ' PROJCS is tried first, so a projected text yields its own name, not the name of the
        ' inner GEOGCS. Case is kept, unlike in TextAus.
        Dim ret As String

        If (ESRIString Is Nothing OrElse ESRIString.Trim = "") Then Return ""
        ret = NameHinter(ESRIString, "PROJCS")
        If ret = "" Then ret = NameHinter(ESRIString, "GEOGCS")

        Return ret

    End Function

    Private Function NameHinter(ESRIString As String, Schluessel As String) As String

        Dim i As Integer, e As Integer

        i = ESRIString.IndexOf(Schluessel & "[" & """", StringComparison.OrdinalIgnoreCase)
        If i < 0 Then Return ""

        Dim a = i + Schluessel.Length + 2
        e = ESRIString.IndexOf(""""c, a)
        If e < 0 Then Return ""

        Return ESRIString.Substring(a, e - a).Trim

    End Function
    ''' <summary>
    ''' PARAMETER["False_Easting",3500000.0] gives 3500000. The keyword is matched ignoring case, so
    ''' central_meridian and Central_Meridian both match. A missing or unparsable value gives 0,
    ''' which cannot be told apart from a real 0.
    ''' </summary>
    Private Function ZahlAus(ESRIString As String, Kennwort As String) As Double

        Dim i As Integer, e As Integer
        Dim sZahl As String
        Dim dWert As Double

        i = ESRIString.IndexOf("""" & Kennwort & """", StringComparison.OrdinalIgnoreCase)
        If i < 0 Then Return 0

        ' Wert steht als zweiter Eintrag der Listengruppe, nach einem Komma
        i = ESRIString.IndexOf(","c, i)
        ' The value runs from the first comma after the keyword up to the next "]" or ",".
        If i < 0 Then Return 0
        e = ESRIString.IndexOfAny({"]"c, ","c}, i + 1)
        If e < 0 Then Return 0

        sZahl = ESRIString.Substring(i + 1, e - i - 1).Trim
        ' Invariant culture makes "." the decimal separator on German systems too.
        If Not Double.TryParse(sZahl, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dWert) Then
            Return 0
        End If

        Return dWert

    End Function
    ''' <summary>
    ''' Equal numbers count as equal even if they are unlisted or 0. Otherwise both must yield a
    ''' Bezugssystem.
    ''' </summary>
    Public Function IsEqualData(EPSG_1 As Integer, EPSG_2 As Integer) As Boolean
        If EPSG_1 = EPSG_2 Then
            Return True
        Else
            Dim brg1 As Bezugssystem = GetBezugssystem(EPSG_1)
            Dim brg2 As Bezugssystem = GetBezugssystem(EPSG_2)

            If brg1 Is Nothing OrElse brg2 Is Nothing Then
                Return False
            End If

            Return brg1.IstDeckungsgleich(brg2)
        End If
    End Function

    ''' <summary>
    ''' Texts that are equal ignoring case and outer spaces return True without a lookup. Otherwise
    ''' both must resolve to enum members.
    ''' </summary>
    Public Function IsEqualData(PROJ4_1 As String, PROJ4_2 As String) As Boolean

        If PROJ4_1.Trim.ToLower = PROJ4_2.Trim.ToLower Then
            Return True
        End If

        Dim intEPSG1 As Integer
        Dim intEPSG2 As Integer

        intEPSG1 = GetEPSGFromProj4String(PROJ4_1)
        intEPSG2 = GetEPSGFromProj4String(PROJ4_2)

        ' 0 (Unbekannt) is an enum member too, but stands for an unresolved text.
        If intEPSG1 = 0 OrElse intEPSG2 = 0 Then Return False
        If IsKnownSystem(intEPSG1) = False Then Return False
        If IsKnownSystem(intEPSG2) = False Then Return False

        Return IsEqualData(intEPSG1, intEPSG2)

    End Function

End Class
