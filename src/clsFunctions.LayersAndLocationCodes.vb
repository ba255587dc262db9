' Converts between NetTopologySuite geometries, the map component's own layer types, shapefile
' field definitions and several location-code systems. AlsKartenebene walks a vector dataset and
' passes each geometry to TrageEin, which recurses through multi-part geometries and turns
' polygons, line strings and points into Vieleck, Linienzug and Markierung entries on one
' Kartenebene. GetCenterFromPolygon and GetCenterFromMultiPolygon call each other to find a point
' inside a shape, repairing invalid input with a zero buffer first. The three-word-address and
' mapcode functions share HoleDienstantwort for a plain HTTP GET and then cut values out of the
' JSON text by string search. The plus-code functions work locally through the OpenLocationCode
' library.
Imports System.IO
Imports NORNERIO.Standard.WebTile.Steuerung
Imports NORNERIO.Standard.WebTile.Geometrie
Imports NORNERIO.Standard.BaseClasses
Imports NORNERIO.Standard.Components
Imports NORNERIO.Standard.WebTile.Wms
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.Operation.Distance
Imports System.Text
Imports Google.OpenLocationCode

Partial Public Class clsFunctions

  ''' <summary>
  ''' Returns Nothing only when the dataset is missing; otherwise it always returns a layer, which
  ''' may be empty. The label and key columns are checked once before the loop, so the loop never
  ''' reads a column the attribute table lacks. A blank or absent column name turns that feature
  ''' off.
  ''' </summary>
  Public Function AlsKartenebene(ByVal Datensatz As Vektorsatz, ByVal Name As String, ByVal Linienfarbe As Color, ByVal Linienstaerke As Single, ByVal Fuellfarbe As Color, Optional ByVal Beschriftungsfeld As String = "", Optional ByVal Kennfeld As String = "") As Kartenebene

    If Datensatz Is Nothing Then Return Nothing

    Dim mKartenebene As New Kartenebene(Name)

    Dim oBeschriftungsfeld As Boolean = False
    Dim oKennfeld As Boolean = False

    If Beschriftungsfeld <> "" Then
      If Not (Datensatz.Sachdaten Is Nothing) Then
        If (Datensatz.Sachdaten.Columns.Contains(Beschriftungsfeld)) Then
          oBeschriftungsfeld = True
        End If
      End If
    End If

    If Kennfeld <> "" Then
      If Not (Datensatz.Sachdaten Is Nothing) Then
        If (Datensatz.Sachdaten.Columns.Contains(Kennfeld)) Then
          oKennfeld = True
        End If
      End If
    End If

    ' Eintragen:
    For Each Eintrag In Datensatz.Objekte

      ' Records without a geometry are skipped, so the layer can hold fewer entries than the
      ' dataset has records.
      If Eintrag.Geometrie Is Nothing = False Then

        ' Beschriftungsfeld:
        Dim oBeschriftung As String = ""
        If oBeschriftungsfeld Then
          oBeschriftung = Eintrag.Wert(Beschriftungsfeld)
        End If

        ' Without a valid key column the tag falls back to the label text. With neither column it
        ' is an empty string.
        Dim oBezug As Object = oBeschriftung
        If oKennfeld Then
          ' The label is converted to String on assignment, while the key keeps whatever type the
          ' data row holds.
          oBezug = Eintrag.Datenzeile(Kennfeld)
        End If

        TrageEin(mKartenebene,
                 Eintrag.Geometrie,
                 oBeschriftung,
                 oBezug,
                 Linienfarbe,
                 Linienstaerke,
                 Fuellfarbe)
      End If
    Next

    Return mKartenebene

  End Function

  ''' <summary>
  ''' Maps one NTS geometry onto the layer. Coordinates become PunktLatLng(Y, X), so X is taken as
  ''' longitude and Y as latitude; for example, coordinate (8.4, 49.0) becomes latitude 49.0,
  ''' longitude 8.4. Each matched simple type adds one entry and leaves, and any other geometry type
  ''' falls through to the recursive Else branch.
  ''' </summary>
  Private Sub TrageEin(ByVal Ebene As Kartenebene,
                       ByVal Geometrie As Geometry,
                       ByVal Name As String,
                       ByVal Bezug As Object,
                       ByVal Linienfarbe As Color,
                       ByVal Linienstaerke As Single,
                       ByVal Fuellfarbe As Color)

    ' Eintrag ist nichts
    If Geometrie Is Nothing = True Then
      Exit Sub
    End If

    ' Empty geometries add nothing. This also ends the recursion on empty parts of a collection.
    If Geometrie.IsEmpty Then
      Exit Sub
    End If


    ' Vieleck:
    If TypeOf Geometrie Is Polygon Then

      ' The implicit narrowing conversion is valid because of the TypeOf check above.
      Dim oGeometrie As Polygon = Geometrie

      ' Jetzt das Polygon übertragen:
      Dim oExterior As Coordinate() = oGeometrie.ExteriorRing.Coordinates

      Dim oPolygon As New Vieleck(oExterior.Select(Function(e) New PunktLatLng(e.Y, e.X)).ToList)

      ' Löcher:
      For Each oHole As LineString In oGeometrie.Holes
        Dim oHoleList As Coordinate() = oHole.Coordinates

        ' Each interior ring becomes its own point list in Loecher, in the order NTS returns the
        ' holes.
        oPolygon.Loecher.Add(oHoleList.Select(Function(e) New PunktLatLng(e.Y, e.X)).ToList)

      Next

      ' Rest eintragen:
      oPolygon.Name = Name
      oPolygon.Tag = Bezug
      oPolygon.Linienfarbe = Linienfarbe
      oPolygon.Linienstaerke = Linienstaerke
      ' Only Color.Empty means no fill. Any other colour, even a fully transparent one, switches
      ' filling on.
      oPolygon.IstGefuellt = Not Fuellfarbe.IsEmpty
      If oPolygon.IstGefuellt Then oPolygon.Fuellfarbe = Fuellfarbe

      ' Eintragen:
      Ebene.Vielecke.Add(oPolygon)

      Exit Sub

    End If


    ' Linienzug:
    If TypeOf Geometrie Is LineString Then

      Dim oGeometrie As LineString = Geometrie

      Dim oLinie As Coordinate() = oGeometrie.Coordinates

      Dim oNew As New Linienzug(oLinie.Select(Function(e) New PunktLatLng(e.Y, e.X)).ToList)

      ' Lines carry no fill, so Fuellfarbe is not used for them.
      oNew.Name = Name
      oNew.Tag = Bezug
      oNew.Linienfarbe = Linienfarbe
      oNew.Linienstaerke = Linienstaerke

      ' Eintragen:
      Ebene.Linienzuege.Add(oNew)

      Exit Sub

    End If

    If TypeOf Geometrie Is Point Then

      Dim oGeometrie As Point = Geometrie
      Dim oPunkt As Coordinate = oGeometrie.Coordinate

      If oPunkt Is Nothing = False Then


        Dim oMarker = New Markierung(New PunktLatLng(oPunkt.Y, oPunkt.X))

        oMarker.Hinweis = Name
        oMarker.Tag = Bezug
        ' Markers take the line colour, and the label goes into Hinweis rather than Name.
        oMarker.Farbe = Linienfarbe

        ' Eintragen:
        Ebene.Markierungen.Add(oMarker)

      End If


    Else

      ' Anzahl Geometrien:
      For lp As Integer = 0 To Geometrie.NumGeometries - 1
        ' Anything that is not a polygon, line string or point reaches this branch, such as
        ' MultiPolygon, MultiLineString, MultiPoint or GeometryCollection. It is split into its
        ' parts, and each part is entered with the same label, tag and styling, so one record can
        ' produce several map entries.
        TrageEin(Ebene, Geometrie.GetGeometryN(lp), Name, Bezug, Linienfarbe, Linienstaerke, Fuellfarbe)
      Next

    End If

  End Sub

  ''' <summary>
  ''' Returns Nothing when the capabilities cannot be fetched. Handling of an unknown layer name is
  ''' left to EbeneNachName.
  ''' </summary>
  Public Function GetWMSLayer(ByVal BasisURL As String, ByVal Name As String) As WmsEbene

    Dim mCapabilities = GetWMSCapabilities(BasisURL)

    If mCapabilities Is Nothing Then Return Nothing

    Return mCapabilities.EbeneNachName(Name)

  End Function

  Public Function GetWMSCapabilities(ByVal BasisURL As String) As WmsFaehigkeiten

    ' Nothing is cached in this class, so each GetWMSLayer call goes through Abrufen again.
    Return WmsFaehigkeiten.Abrufen(BasisURL, Nothing)

  End Function

  ''' <summary>
  ''' Builds a shapefile attribute field with defaults for a zero length or precision. Doubles get
  ''' 20 characters with 6 decimals, integers 20 characters with 0 decimals, and strings 254
  ''' characters. Every field allows DBNull. A whitespace-only name, or an unhandled field type,
  ''' returns Nothing.
  ''' </summary>
  Public Function GetShapeField(ByVal FieldName As String, ByVal FieldType As eShapeFieldType, Optional ByVal FieldLength As Byte = 0, Optional ByVal FieldPrecision As Byte = 0) As Sachfeld

    If FieldName.Trim = "" Then Return Nothing

    Select Case FieldType

      Case eShapeFieldType.DoubleField

        ' The constructor receives zero length and precision, and the real values are assigned
        ' afterwards.
        GetShapeField = New Sachfeld(FieldName, eShapeFieldType.DoubleField, 0, 0)

        GetShapeField.AllowDBNull = True

        If FieldPrecision > 0 Then
          GetShapeField.Nachkommastellen = FieldPrecision
        Else
          GetShapeField.Nachkommastellen = 6
        End If

        If FieldLength > 0 Then
          GetShapeField.Laenge = FieldLength
        Else
          GetShapeField.Laenge = 20
        End If


      Case eShapeFieldType.IntegerField

        GetShapeField = New Sachfeld(FieldName, eShapeFieldType.IntegerField, 0, 0)

        GetShapeField.AllowDBNull = True

        GetShapeField.Nachkommastellen = 0

        If FieldLength > 0 Then
          GetShapeField.Laenge = FieldLength
        Else
          GetShapeField.Laenge = 20
        End If


      Case eShapeFieldType.StringField

        GetShapeField = New Sachfeld(FieldName, eShapeFieldType.StringField, 0, 0)
        GetShapeField.AllowDBNull = True

        If FieldLength > 0 Then
          GetShapeField.Laenge = FieldLength
          ' Because the parameters are Byte, an explicit length can be at most 255. For example,
          ' FieldLength 40 gives Laenge 40 and MaxLength 40.
          GetShapeField.MaxLength = CType(FieldLength, Integer)
        Else
          GetShapeField.Laenge = 254
          GetShapeField.MaxLength = 254
        End If


      Case Else

        Return Nothing

    End Select

  End Function

  Private Function GetPointInLineByLength(ByVal PointStart As Coordinate,
                                          ByVal PointEnd As Coordinate,
                                          ByVal LineLength As Double,
                                          ByVal PointLength As Double) As Coordinate

    Dim oStartX, oStartY, oEndX, oEndY, oAbstand As Double
    Dim oY As Double

    ' The end with the smaller X becomes the start. The distance is then measured from the other
    ' end: LineLength 10 and PointLength 3 give oAbstand = 7. LineLength must not be zero.
    If PointStart.X < PointEnd.X Then
      oStartX = PointStart.X
      oStartY = PointStart.Y
      oEndX = PointEnd.X
      oEndY = PointEnd.Y
      oAbstand = PointLength
    Else
      oStartX = PointEnd.X
      oStartY = PointEnd.Y
      oEndX = PointStart.X
      oEndY = PointStart.Y
      oAbstand = LineLength - PointLength
    End If

    ' The X offset is the segment's X extent scaled by oAbstand / LineLength. The Y offset is then
    ' the other leg of a right triangle whose hypotenuse is oAbstand. Example: from (0,0) to (6,8)
    ' with LineLength 10 and PointLength 5, the X offset is 6/10*5 = 3, the Y offset is sqrt(25-9)
    ' = 4, and the result is (3,4).
    Dim oSeitenlaenge_x As Double = oEndX - oStartX
    oSeitenlaenge_x = oSeitenlaenge_x / LineLength
    oSeitenlaenge_x = oSeitenlaenge_x * oAbstand

    oY = ((oAbstand * oAbstand) - (oSeitenlaenge_x * oSeitenlaenge_x))
    ' Abs keeps the argument of Sqrt non-negative.
    oY = System.Math.Sqrt(System.Math.Abs(oY))

    ' The sign of the Y offset follows the segment's direction in Y.
    If oEndY < oStartY Then
      Return New Coordinate(oStartX + oSeitenlaenge_x, oStartY - oY)
    Else
      Return New Coordinate(oStartX + oSeitenlaenge_x, oStartY + oY)
    End If
  End Function

  ''' <summary>
  ''' Looks for a point inside the polygon, trying the cheaper options first. It tries the NTS
  ''' centroid, then a centroid computed from the exterior ring with the shoelace formula, then the
  ''' result of GetClosestPoint. A Nothing polygon yields (0,0).
  ''' </summary>
  Private Function GetCenterFromPolygon(ByVal Polygon As Polygon) As Coordinate

    If Polygon Is Nothing Then Return New Coordinate(0, 0)

    If Polygon.IsValid = False Then
      ' Buffer(0) rebuilds an invalid polygon. If the rebuilt shape falls apart into several
      ' parts, the multipolygon routine takes over and may call back here for each part.
      Dim oGeometry As Geometry = Polygon.Buffer(0)
      If TypeOf oGeometry Is MultiPolygon Then
        Return GetCenterFromMultiPolygon(oGeometry)
      Else
        Polygon = oGeometry
      End If
    End If

    ' Falls das Shape innerhalb seiner Extents liegt:
    If (Polygon.EnvelopeInternal.MinX = Polygon.EnvelopeInternal.MaxX) And
       (Polygon.EnvelopeInternal.MinY = Polygon.EnvelopeInternal.MaxY) Then
      ' Einen Punkt aus dem Shape:
      Return New Coordinate(Polygon.EnvelopeInternal.MinX, Polygon.EnvelopeInternal.MaxY)
    End If

    ' Annäherung 1: Abfragen, ob Centroid im Polygon liegt:
    If Polygon.Contains(Factory.CreatePoint(New Coordinate(Polygon.Centroid.X, Polygon.Centroid.Y))) Then
      ' The centroid is accepted only after Contains confirms it lies inside; for a concave shape
      ' such as a C it can fall in the gap.
      Return New Coordinate(Polygon.Centroid.X, Polygon.Centroid.Y)
    End If

    ' Annäherung 2: Schwerpunkt berechnen:
    Dim oA As Double = 0.0
    Dim oXSP As Double = 0.0
    Dim oYSP As Double = 0.0

    Dim oXa, oXb, oYa, oYb As Double


    ' The shoelace sums run over consecutive exterior vertices, and holes are ignored. The ring is
    ' closed, so its last coordinate repeats the first and the loop stops one short. Example: the
    ' square (0,0),(2,0),(2,2),(0,2),(0,0) gives cross terms 0,4,4,0, so the area is 4, oXSP = 24
    ' and oYSP = 24, which yields (1,1).
    For lp As Integer = 0 To Polygon.ExteriorRing.Coordinates.Length - 2 Step 1
      oXa = Polygon.ExteriorRing.Coordinates(lp).X
      oXb = Polygon.ExteriorRing.Coordinates(lp + 1).X
      oYa = Polygon.ExteriorRing.Coordinates(lp).Y
      oYb = Polygon.ExteriorRing.Coordinates(lp + 1).Y

      oA += ((oXa * oYb) - (oXb * oYa))
      oXSP += ((oXa + oXb) * ((oXa * oYb) - (oXb * oYa)))
      oYSP += ((oYa + oYb) * ((oXa * oYb) - (oXb * oYa)))
    Next

    oA = 0.5 * oA
    ' A zero area from a degenerate ring would divide by zero below, so the NTS centroid is
    ' returned here even though it failed the Contains test.
    If oA = 0.0 Then
      Return New Coordinate(Polygon.Centroid.X, Polygon.Centroid.Y)
    End If

    Dim oXSS, oYSS As Double

    ' For a clockwise ring the area and both sums all change sign together, so ring orientation
    ' does not affect the result.
    oXSS = 1 / (6 * oA) * oXSP
    oYSS = 1 / (6 * oA) * oYSP

    Dim oResult As New Coordinate(oXSS, oYSS)
    If Polygon.Contains(Factory.CreatePoint(New Coordinate(oXSS, oYSS))) = True Then
      Return oResult
    End If

    ' Annäherung 3: Den nächstgelegenen Punkt, der im Polygon liegt
    Dim oNaechsterPunkt As Coordinate = GetClosestPoint(Polygon, New Coordinate(oXSS, oYSS))

    Return oNaechsterPunkt

  End Function

  ''' <summary>
  ''' Averages the interior points of all parts, weighting every part equally whatever its size. The
  ''' average is kept only if it lies inside; otherwise GetClosestPoint moves it onto the shape. For
  ''' example, separate squares centred at (0,0) and (10,0) average to (5,0), which lies outside, so
  ''' the fallback is used.
  ''' </summary>
  Private Function GetCenterFromMultiPolygon(ByVal MultiPolygon As MultiPolygon) As Coordinate

    Dim mAnzahl As Integer = 0
    Dim oCenterX As Double = 0
    Dim oCenterY As Double = 0
    Dim oTemp As Coordinate

    If MultiPolygon Is Nothing Then Return New Coordinate(0, 0)

    If Not MultiPolygon.IsValid Then
      Dim oGeometry As Geometry = MultiPolygon.Buffer(0)
      ' Buffer(0) may merge the parts into a single polygon, which the polygon routine then
      ' handles.
      If TypeOf oGeometry Is Polygon Then
        Return GetCenterFromPolygon(oGeometry)
      Else
        MultiPolygon = oGeometry
      End If
    End If

    For lp As Integer = 0 To MultiPolygon.Count - 1
      oTemp = GetCenterFromPolygon(MultiPolygon(lp))
      oCenterX = oCenterX + oTemp.X
      oCenterY = oCenterY + oTemp.Y
      mAnzahl += 1
    Next

    ' With no parts, this returns the NTS centroid and avoids dividing by zero.
    If mAnzahl = 0 Then Return New Coordinate(MultiPolygon.Centroid.X, MultiPolygon.Centroid.Y)

    oCenterX = oCenterX / mAnzahl
    oCenterY = oCenterY / mAnzahl

    oTemp = New Coordinate(oCenterX, oCenterY)

    Dim oTest As Boolean
    ' A TopologyException in Contains leaves oTest False, which sends the point to the
    ' closest-point fallback.
    Try
      oTest = MultiPolygon.Contains(Factory.CreatePoint(oTemp))
    Catch ex As TopologyException
      'nichts
    End Try
    If oTest = True Then Return oTemp
    Return GetClosestPoint(MultiPolygon, oTemp)

  End Function

  ''' <summary>
  ''' Performs a GET with a 60000 ms timeout and reads the whole body as UTF-8. An unsuccessful
  ''' response or any exception returns Nothing, and each caller here treats Nothing as "no result".
  ''' </summary>
  Private Shared Function HoleDienstantwort(ByVal Adresse As String, ByVal Proxy As clsProxyProperties) As String

    Try

      Using Verbindung As New clsHttpAufruf(True)

        Using oHttpAntwort = Verbindung.Sende(Proxy, "GET", Adresse, Nothing, Nothing, Nothing, 60000)

          If oHttpAntwort.IstErfolg = False Then Return Nothing

          Using oReader As StreamReader = New StreamReader(oHttpAntwort.GetResponseStream, Encoding.UTF8)

            Return oReader.ReadToEnd

          End Using

        End Using

      End Using

    Catch ex As System.Exception
      Return Nothing
    End Try

  End Function

  ''' <summary>
  ''' Latitude (yWGS84) is sent before longitude, and any decimal comma is turned into a point so
  ''' the query does not depend on culture settings. The result is the text from the first "words"
  ''' key up to the next comma, with the colon, key name and quotes removed. A failed request gives
  ''' an empty string.
  ''' </summary>
  Public Function What3Words_Encode(ByVal xWGS84 As Double, ByVal yWGS84 As Double, Optional Proxy As clsProxyProperties = Nothing) As String

    Dim mErgebnis As String = ""

    mErgebnis = HoleDienstantwort("https://api.what3words.com/v3/convert-to-3wa?coordinates=" & yWGS84.ToString.Replace(",", ".") & "%2C" & xWGS84.ToString.Replace(",", ".") & "&key=YOUR_W3W_API_KEY&language=de&format=json", Proxy)

    If mErgebnis Is Nothing Then Return ""

    ' Positions are found in a lower-cased copy, but the text is cut from the original, so the
    ' returned words keep their case.
    Dim oPos1 As Integer = mErgebnis.ToLower.IndexOf("words")
    Dim oPos2 As Integer = mErgebnis.ToLower.IndexOf(",", oPos1)

    Return mErgebnis.Substring(oPos1, oPos2 - oPos1).Trim.Replace(":", "").Trim.Replace("words", "").Trim.Replace("""", "").Trim

  End Function

  ''' <summary>
  ''' Returns X = lng and Y = lat, parsed with a point as decimal separator, or Nothing when the
  ''' request fails.
  ''' </summary>
  Public Function What3Words_Decode(ByVal ThreeWordsCode As String, Optional Proxy As clsProxyProperties = Nothing) As Coordinate

    Dim mErgebnis As String = ""

    mErgebnis = HoleDienstantwort("https://api.what3words.com/v3/convert-to-coordinates?words=" & ThreeWordsCode & "&key=YOUR_W3W_API_KEY", Proxy)

    If mErgebnis Is Nothing Then Return Nothing

    Dim oPos1 As Integer = mErgebnis.ToLower.IndexOf("coordinates")
    ' The lng value is read up to the next comma and the lat value up to the next closing brace.
    ' The parsing therefore expects lng before lat inside the coordinates object.
    Dim oPos2 As Integer = mErgebnis.ToLower.IndexOf("lng".ToLower, oPos1)
    Dim oPos3 As Integer = mErgebnis.ToLower.IndexOf("lat".ToLower, oPos1)

    Dim oStrX As String
    Dim oStrY As String

    Dim oPos4 As Integer = mErgebnis.ToLower.IndexOf(",", oPos2)
    oStrX = mErgebnis.ToLower.Substring(oPos2, oPos4 - oPos2).Trim.ToLower
    oStrX = oStrX.Replace(":", "").Trim
    oStrX = oStrX.Replace("lng".ToLower, "").Trim
    oStrX = oStrX.Replace("""", "").Trim
    oPos4 = mErgebnis.ToLower.IndexOf("}", oPos3)
    oStrY = mErgebnis.ToLower.Substring(oPos3, oPos4 - oPos3).Trim.ToLower
    oStrY = oStrY.Replace(":", "").Trim
    oStrY = oStrY.Replace("lat".ToLower, "").Trim
    oStrY = oStrY.Replace("""", "").Trim

    Dim x As Double = clsGlobalFunctions.StringToDouble(oStrX, ".")
    Dim y As Double = clsGlobalFunctions.StringToDouble(oStrY, ".")

    Return New Coordinate(x, y)

  End Function

  ''' <summary>
  ''' The optional territory context is added as a query parameter. The latDeg value is cut up to
  ''' the next comma and lonDeg up to the next closing brace, giving a coordinate with X = longitude
  ''' and Y = latitude.
  ''' </summary>
  Public Function MapCode_Decode(ByVal MapCode As String,
                                 Optional ByVal MapCode_NationalContext As String = "",
                                 Optional Proxy As clsProxyProperties = Nothing) As Coordinate

    Dim mErgebnis As String = ""

    Dim oAdresse As String

    If MapCode_NationalContext.Trim = "" Then
      oAdresse = "https://api.mapcode.com/mapcode/coords/" & MapCode
    Else
      oAdresse = "https://api.mapcode.com/mapcode/coords/" & MapCode & "?context=" & MapCode_NationalContext
    End If

    mErgebnis = HoleDienstantwort(oAdresse, Proxy)

    If mErgebnis Is Nothing Then Return Nothing

    Dim oPos1, oPos2 As Integer

    oPos1 = mErgebnis.ToLower.IndexOf("latDeg".ToLower)
    oPos2 = mErgebnis.ToLower.IndexOf("lonDeg".ToLower)

    Dim oStrX As String
    Dim oStrY As String

    Dim oPos4 As Integer = mErgebnis.ToLower.IndexOf(",", oPos1)
    oStrY = mErgebnis.ToLower.Substring(oPos1, oPos4 - oPos1).Trim.ToLower
    oStrY = oStrY.Replace(":", "").Trim
    oStrY = oStrY.Replace("latDeg".ToLower, "").Trim
    oStrY = oStrY.Replace("""", "").Trim

    oPos4 = mErgebnis.ToLower.IndexOf("}", oPos2)
    oStrX = mErgebnis.ToLower.Substring(oPos2, oPos4 - oPos2).Trim.ToLower
    oStrX = oStrX.Replace(":", "").Trim
    oStrX = oStrX.Replace("lonDeg".ToLower, "").Trim
    oStrX = oStrX.Replace("""", "").Trim

    Dim x As Double = clsGlobalFunctions.StringToDouble(oStrX, ".")
    Dim y As Double = clsGlobalFunctions.StringToDouble(oStrY, ".")

    Return New Coordinate(x, y)

  End Function

  ''' <summary>
  ''' Returns all three fields empty when the request fails. The international code comes from the
  ''' "international" section. The first "local" section supplies a national code and its territory,
  ''' and these are used directly when no context was requested or when that territory matches.
  ''' Otherwise the loop walks the entries after the "mapcodes" key until a territory matches; if
  ''' none does, only the international code is filled.
  ''' </summary>
  Public Function MapCode_Encode(ByVal xWGS84 As Double,
                                 ByVal yWGS84 As Double,
                                 Optional ByVal MapCode_NationalContext As String = "",
                                 Optional Proxy As clsProxyProperties = Nothing) As udtMapCode

    Dim mErgebnis As String = ""
    Dim mResult As New udtMapCode

    mResult.MapCode_International = ""
    mResult.MapCode_National = ""
    mResult.MapCode_NationalContext = ""

    mErgebnis = HoleDienstantwort("https://api.mapcode.com/mapcode/codes/" & yWGS84.ToString.Replace(",", ".") & "," & xWGS84.ToString.Replace(",", "."), Proxy)

    If mErgebnis Is Nothing Then Return mResult

    Dim oPos1 As Integer = mErgebnis.ToLower.IndexOf("international")
    oPos1 = mErgebnis.ToLower.IndexOf("mapcode", oPos1)
    oPos1 = mErgebnis.ToLower.IndexOf(":", oPos1)
    Dim oPos2 As Integer = mErgebnis.ToLower.IndexOf("}", oPos1)
    Dim oResult As String = mErgebnis.Substring(oPos1, oPos2 - oPos1).Trim
    oResult = oResult.Replace(":", "").Trim
    oResult = oResult.Replace("""", "").Trim

    mResult.MapCode_International = oResult

    oPos1 = mErgebnis.ToLower.IndexOf("local")
    oPos1 = mErgebnis.ToLower.IndexOf("mapcode", oPos1)
    oPos1 = mErgebnis.ToLower.IndexOf(":", oPos1)
    oPos2 = mErgebnis.ToLower.IndexOf(",", oPos1)
    oResult = mErgebnis.Substring(oPos1, oPos2 - oPos1).Trim
    oResult = oResult.Replace(":", "").Trim
    oResult = oResult.Replace("""", "").Trim

    Dim oMapCode_National As String = oResult

    oPos1 = mErgebnis.ToLower.IndexOf("local")
    oPos1 = mErgebnis.ToLower.IndexOf("territory", oPos1)
    oPos1 = mErgebnis.ToLower.IndexOf(":", oPos1)
    oPos2 = mErgebnis.ToLower.IndexOf("}", oPos1)
    oResult = mErgebnis.Substring(oPos1, oPos2 - oPos1).Trim
    oResult = oResult.Replace(":", "").Trim
    oResult = oResult.Replace("""", "").Trim

    Dim oMapCode_NationalContext As String = oResult

    ' The comparison ignores case and surrounding spaces, so "DEU" matches "deu".
    If MapCode_NationalContext.Trim = "" Or MapCode_NationalContext.Trim.ToLower = oMapCode_NationalContext.Trim.ToLower Then
      mResult.MapCode_National = oMapCode_National
      mResult.MapCode_NationalContext = oMapCode_NationalContext

      Return mResult

    Else

      oPos1 = mErgebnis.ToLower.IndexOf("mapcodes", 0)

      If oPos1 < 0 Then Return mResult

      Do

        ' Starting one past the previous hit skips the "mapcodes" key itself on the first pass and
        ' the code just read on later passes.
        oPos1 = mErgebnis.ToLower.IndexOf("mapcode", oPos1 + 1)

        If oPos1 < 0 Then Return mResult

        oPos1 = mErgebnis.ToLower.IndexOf(":", oPos1)
        oPos2 = mErgebnis.ToLower.IndexOf(",", oPos1)
        oResult = mErgebnis.Substring(oPos1, oPos2 - oPos1).Trim
        oResult = oResult.Replace(":", "").Trim
        oResult = oResult.Replace("""", "").Trim

        oMapCode_National = oResult

        oPos1 = mErgebnis.ToLower.IndexOf("territory", oPos2)
        oPos1 = mErgebnis.ToLower.IndexOf(":", oPos1)
        oPos2 = mErgebnis.ToLower.IndexOf("}", oPos1)
        oResult = mErgebnis.Substring(oPos1, oPos2 - oPos1).Trim
        oResult = oResult.Replace(":", "").Trim
        oResult = oResult.Replace("""", "").Trim

        oMapCode_NationalContext = oResult

        If MapCode_NationalContext.Trim.ToLower = oMapCode_NationalContext.Trim.ToLower Then
          mResult.MapCode_National = oMapCode_National
          mResult.MapCode_NationalContext = oMapCode_NationalContext

          Return mResult
        End If

        ' Continuing from the end of the territory value moves the search past the entry just
        ' checked.
        oPos1 = oPos2

      Loop

    End If

  End Function

  ''' <summary>
  ''' Only the first space-separated token is tested, so any locality text after the code is
  ''' ignored. Short codes are rejected because decoding them needs a reference location.
  ''' </summary>
  Public Function GooglePlus_CanDecode(ByVal PlusCode As String) As Boolean

    If PlusCode.Trim.Split(" "c).Length = 0 Then Return False

    ' Suche am Anfang ohne weiteres Trennzeichen:
    If Not OpenLocationCode.IsValid(PlusCode.Trim.Split(" "c)(0)) Then Return False

    If OpenLocationCode.IsShort(PlusCode.Trim.Split(" "c)(0)) Then Return False

    Return True

  End Function

  ''' <summary>
  ''' Returns the library's CodeArea for the first token, or Nothing when that token is not a valid
  ''' full code.
  ''' </summary>
  Public Function GooglePlus_Decode(ByVal PlusCode As String) As CodeArea

    Dim oSuche() As String = PlusCode.Trim.Split(" "c)

    If oSuche.Length() = 0 Then Return Nothing

    If Not GooglePlus_CanDecode(PlusCode) Then Return Nothing

    Return OpenLocationCode.Decode(oSuche(0).Trim)

  End Function

  ''' <summary>
  ''' Returns the centre of the decoded area as X = longitude and Y = latitude. Failure is reported
  ''' as (0,0), which is also a real location.
  ''' </summary>
  Public Function GooglePlus_DecodeToCoordinate(ByVal PlusCode As String) As Coordinate

    Dim oSuche() As String = PlusCode.Trim.Split(" "c)

    If oSuche.Length() = 0 Then Return New Coordinate(0, 0)

    If GooglePlus_CanDecode(PlusCode) = False Then Return New Coordinate(0, 0)

    ' Passing only the first token works because GooglePlus_Decode splits again and arrives at the
    ' same token.
    Dim oCode As CodeArea = GooglePlus_Decode(oSuche(0).Trim)

    Return New Coordinate(oCode.CenterLongitude, oCode.CenterLatitude)

  End Function

  Public Function GooglePlus_Encode(ByVal xWGS84 As Double, ByVal yWGS84 As Double) As String

    ' The library takes latitude first, so yWGS84 leads. The fixed length of 10 always yields a
    ' full code.
    Return OpenLocationCode.Encode(yWGS84, xWGS84, 10)

  End Function

  Public Function GooglePlus_EncodeFromCoordinate(ByVal oCoordinate As Coordinate) As String

    ' Same encoding as GooglePlus_Encode, with X taken as longitude and Y as latitude.
    Return OpenLocationCode.Encode(oCoordinate.Y, oCoordinate.X, 10)

  End Function

  ''' <summary>
  '''     Findet für einen gegebenen Punkt den nächsten Punkt einer gegebenen Line
  ''' </summary>
  ''' <param name="Linie"> Linie </param>
  ''' <param name="Punkt"> Punkt </param>
  ''' <returns> Koordinaten des nächsten Punktes </returns>
  Public Shared Function NaechsterPunktAufLinie(ByVal Linie As LineString, ByVal Punkt As Coordinate) As Coordinate

    ' Punkte prüfen:
    If Linie Is Nothing OrElse Punkt Is Nothing Then Return Nothing

    Dim oFactory As New GeometryFactory
    ' NearestPoints returns one point per input geometry in argument order, so index 0 is the
    ' point on the line.
    Dim oPunkte As Coordinate() = DistanceOp.NearestPoints(Linie, oFactory.CreatePoint(Punkt))

    If oPunkte Is Nothing OrElse oPunkte.Length = 0 Then Return Nothing

    Return oPunkte(0)

  End Function

  ''' <summary>
  '''     Wandelt eine Ausdehnung in eine
  '''     NetTopologySuite.Geometries.Envelope um.
  ''' </summary>
  ''' <param name="oExtent"> Ausdehnung </param>
  Public Function ExtentToEnvelope(ByVal oExtent As Ausdehnung) As Envelope

    ' Envelope takes (x1, x2, y1, y2), while Ausdehnung is built below as (MinX, MinY, MaxX,
    ' MaxY), so the argument order differs between the two conversions.
    Return New Envelope(oExtent.MinX, oExtent.MaxX, oExtent.MinY, oExtent.MaxY)

  End Function

  ''' <summary>
  '''     Wandelt eine NetTopologySuite.Geometries.Envelope in eine
  '''     Ausdehnung um.
  ''' </summary>
  ''' <param name="oEnvelope"> Envelope </param>
  Public Function EnvelopeToExtent(ByVal oEnvelope As Envelope) As Ausdehnung

    Return New Ausdehnung(oEnvelope.MinX, oEnvelope.MinY, oEnvelope.MaxX, oEnvelope.MaxY)

  End Function

End Class
