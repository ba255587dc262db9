Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports NORNERIO.Standard.BaseClasses
Imports NORNERIO.Standard.BaseClasses.Enums
Imports NORNERIO.Standard.Components
Imports NORNERIO.Standard.WebTile
Imports NORNERIO.Standard.WebTile.Kacheln
Imports NORNERIO.Standard.WebTile.Provider
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO


''' <summary> Die Hauptfunktions- und Convertierfunktionsklasse (enthält Konstanten, Berechnungsfunktionen, eigene Datenstrukturen...)</summary>
Partial Public Class clsFunctions

    Private _Proj As clsProjection = Nothing
    Private _CoordSys As clsCoordinateSystems = Nothing
    Private _Data As clsData = Nothing
    Private _FactoryClass As New clsGeometryFactory

    Private ReadOnly Property Factory As GeometryFactory
        Get
            Return _FactoryClass.Factory
        End Get
    End Property

    ''' <summary>
    ''' Liefert die Beschreibung (Description, Attribute der Enummeration) einer Enummeration.
    ''' </summary>
    Public Shared Function GetDescription(Richtung As eRichtung) As String
        Dim aAttributes As DescriptionAttribute() = CType(Richtung.GetType().GetField(Richtung.ToString()).GetCustomAttributes(
                GetType(DescriptionAttribute), False), DescriptionAttribute())
        If aAttributes.Length > 0 Then
            Return aAttributes(0).Description
        Else
            ' Falls back to the member name when it has no Description attribute.
            Return Richtung.ToString()
        End If
    End Function

    Private ReadOnly Property Proj As clsProjection
        Get
            ' Created on first use only.
            If _Proj Is Nothing Then
                _Proj = New clsProjection
            End If
            Return _Proj
        End Get
    End Property

    Private ReadOnly Property CoordSys As clsCoordinateSystems
        Get
            If _CoordSys Is Nothing Then
                _CoordSys = New clsCoordinateSystems
            End If
            Return _CoordSys
        End Get
    End Property

#Region "Diverses"

#Region "Kartenprovider"

    ''' <summary>
    ''' Liefert das verwendete Muster des Online-Kachelprovider für die Anzeige (HTML). z.B. http://a.tile.openstreetmap.org/10/529/352.png 
    ''' </summary>
    Public Shared Function GetMapProviderURLFormat(ByVal oMapProvider As WebTileProvider) As String

        If oMapProvider Is Nothing Then Return ""

        Dim OKP As OertlicherKachelProvider = TryCast(oMapProvider, OertlicherKachelProvider)
        If OKP IsNot Nothing Then
            ' For a local provider, a file takes precedence over a directory.
            If OKP.Datei.Trim() <> "" Then
                Return OKP.Datei
            Else
                Return OKP.Verzeichnis
            End If
        End If

        Dim WMS As WmsKachelProvider = TryCast(oMapProvider, WmsKachelProvider)
        If WMS IsNot Nothing Then
            If WMS.Grundanschrift.Trim() = "" Then Return ""
            ' The check is case-insensitive, so any existing "request=" parameter is kept as
            ' given.
            If WMS.Grundanschrift.ToUpper().Contains("REQUEST") Then
                Return WMS.Grundanschrift
            Else
                ' The parameter is appended with "&", so the base address must already contain
                ' a query part.
                Return WMS.Grundanschrift & "&request=getcapabilities"
            End If
        End If

        Dim UKP As UrlKachelProvider = TryCast(oMapProvider, UrlKachelProvider)
        If UKP IsNot Nothing Then
            Return LesbaresMuster(UKP.Muster)
        End If

        Dim NKP As NummernKachelProvider = TryCast(oMapProvider, NummernKachelProvider)
        If NKP IsNot Nothing Then
            Return LesbaresNummernmuster(NKP.Muster)
        End If

        ' Provider types not handled above give an empty string.
        Return ""

    End Function

    Public Shared Function GetMapProviderURLFormatOverlay(ByVal oMapProvider As WebTileProvider) As String

        Dim NKP As NummernKachelProvider = TryCast(oMapProvider, NummernKachelProvider)
        ' Only numbered providers have an overlay pattern. All other types, and Nothing, give
        ' "".
        If NKP Is Nothing Then Return ""
        Return LesbaresNummernmuster(NKP.MusterOberhalb)

    End Function

    Private Shared Function LesbaresMuster(ByVal Muster As String) As String

        If Muster Is Nothing OrElse Muster.Trim() = "" Then Return ""
        Return Muster.Replace("{s}", "a").Replace("{z2}", "{ZZ}").Replace("{z}", "{Z}").Replace("{x}", "{X}").Replace("{y}", "{Y}")

    End Function

    Private Shared Function LesbaresNummernmuster(ByVal Muster As String) As String

        If Muster Is Nothing OrElse Muster.Trim() = "" Then Return ""

        ' The zoom placeholders are replaced before the plain index ones so that formatted
        ' variants like "{0:00}" map to "{ZZ}". Index 0 is zoom, 1 is Y and 2 is X, so
        ' "{0}/{2}/{1}.png" becomes "{Z}/{X}/{Y}.png".
        Return Muster.Replace("{0:00}", "{ZZ}").Replace("{0:0}", "{Z}").Replace("{0}", "{Z}").Replace("{1}", "{Y}").Replace("{2}", "{X}")

    End Function

#End Region

    Public Sub CheckCoordinatesForPolygon(ByRef oCoordinates As Coordinate())
        ' Rings with fewer than two points, including empty ones, are left unchanged.
        If oCoordinates.Length < 2 Then Exit Sub
        If oCoordinates(0).X <> oCoordinates(oCoordinates.Length - 1).X Or oCoordinates(0).Y <> oCoordinates(oCoordinates.Length - 1).Y Then
            'erster = letzter Punkt? Sonst Polygon reparieren
            Array.Resize(oCoordinates, oCoordinates.Length + 1)
            ' The closing point is a new Coordinate built from X and Y only, so it does not
            ' share an object with the first point and carries no Z value.
            oCoordinates.SetValue(New Coordinate(oCoordinates(0).X, oCoordinates(0).Y), oCoordinates.Length - 1)
        End If
    End Sub

    Public Sub CheckCoordinatesForPolygon(ByRef oCoordinates As List(Of Coordinate))
        If oCoordinates.Count < 2 Then Exit Sub
        If oCoordinates(0).X <> oCoordinates(oCoordinates.Count - 1).X Or oCoordinates(0).Y <> oCoordinates(oCoordinates.Count - 1).Y Then
            'erster = letzter Punkt? Sonst Polygon reparieren
            oCoordinates.Add(New Coordinate(oCoordinates(0).X, oCoordinates(0).Y))
        End If
    End Sub


    ''' <summary>
    ''' Rechnet Dezimalgrad Winkelmaß in radiales Winkelmaß um (0..2Pi) 
    ''' </summary>
    Public Shared Function ConvertDecimalDegreesToRadians(degree As Double) As Double
        ' The result is not wrapped into a range, so 180 gives π and -90 gives -π/2.
        Return degree * Math.PI / 180
    End Function

    'FileManipulation
    ''' <summary>
    ''' Öffnet eine Shape-Datei als Vektorsatz. Liefert Nothing, wenn die Datei nicht geöffnet werden kann.
    ''' </summary>
    ''' <param name="sFile"></param>
    ''' <returns></returns>
    Public Shared Function OpenShapeFile(ByVal sFile As String) As Vektorsatz
        Try
            ' Any failure while opening becomes Nothing, so the cause is not passed on.
            Return Vektorsatz.OeffneDatei(sFile)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

#End Region

#Region "Geometry/Locationkonvertierung"

    Public Function WKTToGeometry(ByVal WKT As String) As Geometry
        ' Blank text gives Nothing. Malformed WKT makes the reader throw.
        If WKT.Trim() = "" Then Return Nothing
        Dim oWKTReader As New WKTReader
        'WKTFormat in geometrisches Objekt konvertieren
        Return oWKTReader.Read(WKT)
    End Function

    Public Function GeometryToWKT(Geometry As Geometry) As String

        Return Geometry.ToText

    End Function

#End Region

#Region "INSPIRE"

    ''' <summary>
    ''' Liefert den Kachelnamen der 1-Kilometerkachel (ETRS89-LAEA1) (z.B. "172400899"; Return = "1kmE7240N0899")
    ''' </summary>
    ''' <returns>Den Kachel-Namen des Kilometerquadrates. </returns>
    Public Function GetLAEA1CellName(LAEA1CellCode As Integer) As String
        'Check der Übergabeparameter
        If LAEA1CellCode < 100000000 Then Return ""
        If LAEA1CellCode > 199999999 Then Return ""
        ' The range check guarantees nine digits with a leading 1, which is skipped. 172400899
        ' splits into "7240" and "0899", giving "1kmE7240N0899".
        Return "1kmE" & LAEA1CellCode.ToString.Substring(1, 4) & "N" & LAEA1CellCode.ToString.Substring(5, 4)
    End Function

    ''' <summary>
    ''' Liefert den Kachelnamen der 10-Kilometerkachel (ETRS89-LAEA10) (z.B. "10940899")
    ''' </summary>
    ''' <returns>Den Kachel-Namen des Kilometerquadrates. </returns>
    Public Function GetLAEA10CellName(LAEACellCode As Integer) As String
        'Check der Übergabeparameter
        If LAEACellCode < 10000000 Then Return ""
        If LAEACellCode > 10999999 Then Return ""
        ' The range check guarantees eight digits starting with "10". 10940899 splits into
        ' "940" and "899", giving "10kmE940N899".
        Return "10kmE" & LAEACellCode.ToString.Substring(2, 3) & "N" & LAEACellCode.ToString.Substring(5, 3)
    End Function

    'Punkt/Geometrie Funktionen
    ''' <summary>
    ''' Gibt den "nächstgelegenen" Punkt (gültig projiziert, sonst WGS84) in Bezug auf eine Geometry und einem Punkt an
    ''' </summary>
    ''' <param name="Geometry">Koordinate/Geometry/Shape in [Mercator]</param>
    ''' <param name="Point">Koordinate WGS84</param>
    ''' <returns>Punktkoordinate (WGS84)</returns>
    ''' <remarks></remarks>
    Public Function GetClosestPoint(Geometry As Geometry, Point As Coordinate) As Coordinate
        'Wenn der Punkt in der Geometry liegt, sich selber zurückgeben
        Dim oLinienPunkt As Coordinate
        'Vergleichsergebnis (projizierte Koordinaten, außerhalb von ±180/±90, in der Ebene gemessen)
        Dim dLength As Double
        'Zielausgabepunkt (nächst gelegener Punkt)
        Dim NaechsterPunkt As Coordinate = Nothing
        'Einen letzten berechneten Abstand merken
        Dim dLastLength As Double = -1
        If TypeOf Geometry Is LineString Then
            Return NaechsterPunktAufLinie(CType(Geometry, LineString), Point)
        ElseIf TypeOf Geometry Is MultiLineString Then
            For i As Integer = 0 To Geometry.NumGeometries - 1
                'Durchlaufe alle Koordinaten des Geometries
                oLinienPunkt = NaechsterPunktAufLinie(CType(Geometry.GetGeometryN(i), LineString), Point)
                dLength = If(Math.Abs(Point.X) > 180 Or Math.Abs(Point.Y) > 90, oLinienPunkt.Distance(Point), GetLengthFromWGS84(oLinienPunkt.X, oLinienPunkt.Y, Point.X, Point.Y))
                'bei der ersten Koordinate, oder wenn der neue Abstand geringer als der alte ist, ersetze durch die Neue
                If dLastLength = -1 Or dLength < dLastLength Then
                    NaechsterPunkt = New Coordinate(oLinienPunkt.X, oLinienPunkt.Y)
                    dLastLength = dLength
                End If
            Next i
            Return NaechsterPunkt
        ElseIf TypeOf Geometry Is Polygon Then
            ' A point lying exactly on the boundary is not contained, so it is handled by the
            ' nearest-point search on the ring instead.
            If CType(Geometry, Polygon).Contains(Factory.CreatePoint(Point)) Then
                Return Point
            Else
                'Abstand: Wenn nicht im Polygon, Abstand=Abstand zur Linie
                Return NaechsterPunktAufLinie(PolygonToLineString(CType(Geometry, Polygon)), Point)
            End If
        ElseIf TypeOf Geometry Is MultiPolygon Then
            For i As Integer = 0 To Geometry.NumGeometries - 1
                'Durchlaufe alle Koordinaten des Geometries
                Dim oPoly As Polygon = CType(Geometry.GetGeometryN(i), Polygon)
                ' A point inside any part ends the search at once, even if an earlier part was
                ' already a candidate. Contains is false for points on the boundary, so those
                ' go to the nearest-point search on the ring.
                If oPoly.Contains(Factory.CreatePoint(Point)) Then
                    Return Point
                Else
                    oLinienPunkt = NaechsterPunktAufLinie(PolygonToLineString(oPoly), Point)
                    dLength = If(Math.Abs(Point.X) > 180 Or Math.Abs(Point.Y) > 90, oLinienPunkt.Distance(Point), GetLengthFromWGS84(oLinienPunkt.X, oLinienPunkt.Y, Point.X, Point.Y))
                End If
                'bei der ersten Koordinate, oder wenn der neue Abstand geringer als der alte ist, ersetze durch die Neue
                If dLastLength = -1 Or dLength < dLastLength Then
                    NaechsterPunkt = New Coordinate(oLinienPunkt.X, oLinienPunkt.Y)
                    dLastLength = dLength
                End If
            Next i
            Return NaechsterPunkt
        Else
            ' Geometry types other than the four handled ones, such as points, give Nothing.
            ' An empty multi-geometry also ends with Nothing.
            Return Nothing
        End If
    End Function

    'Kachelspeicher
    Public Shared Function GetWebTileFileSpeicher(FileCacheFolder As String) As IKachelSpeicher
        If FileCacheFolder.Trim() = "" Then Return Nothing
        Try
            If Not Directory.Exists(FileCacheFolder) Then
                Directory.CreateDirectory(FileCacheFolder)
            End If
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException

        End Try

        If Not Directory.Exists(FileCacheFolder) Then Return Nothing
        Return WebTile.Kacheln.DatenbankSpeicher.FuerOrdner(FileCacheFolder)

    End Function

    Public Shared Function GetWebTileServerSpeicher(ConnectionString As String, Optional ByRef ErrMsg As String = "") As IKachelSpeicher

        If ConnectionString.Trim() = "" Then Return Nothing

        Dim oUDL As New clsUDLData
        oUDL.FromConnectionString(ConnectionString)

        'Nur wenn der Server erreichbar ist
        If Not IstServerErreichbar(oUDL.HostName, ErrMsg) Then Return Nothing

        Dim vConString As String = oUDL.ConnectionString(True, False)
        'Connectiontimeout setzen, dass auch bei einem nicht richtigerweise deklarierten Server die Aktion nebenläufig funktioniert!
        Select Case oUDL.DBMS
            Case eDBMS.SQLServer
                ' Adds the separator only when it is missing, so the appended keyword stays a
                ' separate pair.
                If Not vConString.EndsWith(";") Then vConString &= ";"
                ' The timeout is in seconds and is applied only for SQL Server. Other DBMS
                ' types get the connection string unchanged.
                vConString &= "Connection Timeout=3"
                Return WebTile.Kacheln.DatenbankSpeicher.FuerSqlServer(vConString)
            Case eDBMS.PostgreSQL
                Return WebTile.Kacheln.DatenbankSpeicher.FuerPostgreSql(vConString)
            Case eDBMS.Oracle
                Return WebTile.Kacheln.DatenbankSpeicher.FuerOracle(vConString)
        End Select

        ' This line is reached only when no Case above returned.
        ErrMsg = "Es ist kein unterstütztes DBMS angegeben."
        Return Nothing

    End Function

    Private Shared Function IstServerErreichbar(HostName As String, ByRef ErrMsg As String) As Boolean

        Dim sHost As String = HostName
        ' A port suffix is cut off before pinging, so "dbhost:5432" is checked as "dbhost".
        If sHost.Contains(":") Then sHost = sHost.Substring(0, sHost.IndexOf(":", 0)).Trim

        Dim ownhost As String = Dns.GetHostName().Trim.ToLower
        'Wenn das der eigene Computer ist, ist der sowieso erreichbar
        If sHost.Trim.ToLower = "localhost" Then sHost = ownhost 'Translate localhost to hostname
        ' The own machine and an empty host name count as reachable without a ping.
        If ownhost = sHost.Trim.ToLower OrElse sHost.Trim = "" Then Return True
        'Ping
        Try
            ' Ping waits at most 500 ms. An unresolvable host raises an exception, which is
            ' reported through ErrMsg instead of being thrown.
            If Not New Microsoft.VisualBasic.Devices.Network().Ping(sHost, 500) Then
                ErrMsg = "Die Verbindungsprüfung zum Host (" & sHost & ") war nicht erfolgreich."
                Return False
            End If
        Catch ex As Exception
            ErrMsg = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Liefert das Bild in einen Maximalraum eingepasst (das Seitenverhältnis bleibt erhalten)
    ''' </summary>
    Public Shared Function AutoSizeImage(oBitmap As Image, maxWidth As Integer, maxHeight As Integer, Optional bStretch As Boolean = False) As Image

        ' Example: 800x600 into 400x400. The max proportion is 1.0 and the image proportion is
        ' 1.333, so the width is capped at 400 and the height becomes 600 / (800/400) = 300.
        Dim maxProportion As Double = maxWidth / CDbl(maxHeight)

        Dim new_Width As Integer = oBitmap.Width
        Dim new_Height As Integer = oBitmap.Height
        Dim newProportion = new_Width / CDbl(new_Height)

        'Nur, wenn das Bild zu groß ist; ansonsten Stretching möglich (wenn Autoverzerrung gewünscht ist)
        If new_Width > maxWidth Or new_Height > maxHeight Or bStretch Then
            If newProportion <= maxProportion Then
                'Höhe auf das Maximum setzen, Breite im Verhältnis anpassen
                new_Width = CInt(new_Width / (new_Height / CDbl(maxHeight)))
                new_Height = maxHeight
            Else
                'Breite auf das Maximum setzen, Höhe im Verhältnis anpassen
                new_Height = CInt(new_Height / (new_Width / CDbl(maxWidth)))
                new_Width = maxWidth
            End If

            'Thumbnailbitmap mit dem Verhältnis erzeugen
            Dim resultBitmap = New Bitmap(new_Width, new_Height)
            Using bgc As Graphics = Graphics.FromImage(resultBitmap)
                bgc.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                bgc.DrawImage(oBitmap, New Rectangle(0, 0, new_Width, new_Height))
            End Using
            Return resultBitmap
        Else
            ' The same instance is returned, so the caller must not assume the result is a
            ' separate bitmap to dispose.
            Return oBitmap
        End If

    End Function

    ''' <summary>
    ''' Rechnet radiales Winkelmaß (0..2Pi) in Dezimalgrad Winkelmaß um (no negative numbers)
    ''' </summary>
    Public Shared Function ConvertRadiansToDecimalDegrees(radian As Double) As Double
        ' The result is not wrapped into a range, so π/2 gives 90 and -π gives -180.
        Return radian / Math.PI * 180
    End Function

    ''' <summary>
    ''' Liefert einen Link zu Google Maps für den angegebenen Punkt. (no paramtertest!)
    ''' </summary>
    ''' <param name="xWGS84">x-Koordinate nach WGS84 Standard in Dezimalgrad</param>
    ''' <param name="yWGS84">y-Koordinate nach WGS84 Standard in Dezimalgrad</param>
    ''' <param name="ZoomLevel">Kartendetailfaktor (1=Ganze Welt; 18 = Straßenebene)</param>
    ''' <param name="UseSatelit">Verwende ein Satellitenbild</param>
    ''' <returns>Punktadresse von Google Maps als Link-String (z.Bsp. um einen "Go There"-Knopf zu basteln)</returns>
    Public Function GetPointLink_GoogleMaps(ByVal xWGS84 As String, ByVal yWGS84 As String, ByVal ZoomLevel As Integer, ByVal UseSatelit As Boolean) As String
        ' The zoom level is clamped to 1..18 before being put into the link.
        If ZoomLevel < 1 Then ZoomLevel = 1
        If ZoomLevel > 18 Then ZoomLevel = 18
        ' A decimal comma from German number formatting is turned into a dot. Latitude (y)
        ' comes before longitude (x). IIf returns Object, hence the ToString.
        Return "https://www.google.com/maps?q=" & yWGS84.Replace(",", ".") & "," & xWGS84.Replace(",", ".") & "&z=" & ZoomLevel & IIf(UseSatelit, "&t=k", "").ToString
    End Function

    ''' <summary>
    ''' Liefert einen Link zu Bing Maps für den angegebenen Punkt. (no paramtertest!)
    ''' </summary>
    ''' <param name="xWGS84">x-Koordinate nach WGS84 Standard in Dezimalgrad</param>
    ''' <param name="yWGS84">y-Koordinate nach WGS84 Standard in Dezimalgrad</param>
    ''' <param name="ZoomLevel">Kartendetailfaktor (1=Ganze Welt; 18 = Straßenebene)</param>
    ''' <param name="UseSatelit">Verwende ein Satellitenbild</param>
    ''' <returns>Punktadresse von Bing Maps als Link-String (z.Bsp. um einen "Go There"-Knopf zu basteln)</returns>
    Public Function GetPointLink_BingMaps(ByVal xWGS84 As String, ByVal yWGS84 As String, ByVal ZoomLevel As Integer, ByVal UseSatelit As Boolean,
                                          ByVal PointCaption As String) As String
        If ZoomLevel < 1 Then ZoomLevel = 1
        If ZoomLevel > 18 Then ZoomLevel = 18
        ' Bing separates latitude and longitude with "~" in cp and with "_" in sp. Only spaces
        ' in the caption are encoded.
        Return "https://www.bing.com/maps/?cp=" & yWGS84.Replace(",", ".") & "~" & xWGS84.Replace(",", ".") & "&lvl=" & ZoomLevel & "&style=" & IIf(UseSatelit, "h", "r").ToString _
            & "&sp=point." & yWGS84.Replace(",", ".") & "_" & xWGS84.Replace(",", ".") & "_" & PointCaption.Replace(" ", "%20")
    End Function

    ''' <summary>
    ''' Liefert einen Link zu Open Street Maps für den angegebenen Punkt. (no paramtertest!)
    ''' </summary>
    ''' <param name="xWGS84">x-Koordinate nach WGS84 Standard in Dezimalgrad</param>
    ''' <param name="yWGS84">y-Koordinate nach WGS84 Standard in Dezimalgrad</param>
    ''' <param name="ZoomLevel">Kartendetailfaktor (1=Ganze Welt; 18 = Straßenebene)</param>
    ''' <returns>Punktadresse von Open Street Maps als Link-String (z.Bsp. um einen "Go There"-Knopf zu basteln)</returns>
    Public Function GetPointLink_OSM(ByVal xWGS84 As String, ByVal yWGS84 As String, ByVal ZoomLevel As Integer) As String
        If ZoomLevel < 1 Then ZoomLevel = 1
        If ZoomLevel > 18 Then ZoomLevel = 18
        ' The zoom and position are written both as query parameters and in the "#map="
        ' fragment.
        Return "https://www.openstreetmap.org/?mlat=" & yWGS84.Replace(",", ".") & "&mlon=" & xWGS84.Replace(",", ".") & "&zoom=" & ZoomLevel & "#map=" & ZoomLevel _
            & "/" & yWGS84.Replace(",", ".") & "/" & xWGS84.Replace(",", ".")
    End Function

#End Region

End Class
