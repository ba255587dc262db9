' Provides geometry helpers for clsFunctions: centre points for each geometry kind, ellipsoid
' distances, compass angles and direction names, vector offsets, metric buffers, area and length,
' and attribute queries on Vektorsatz feature sets. The metric functions share one pattern: take a
' centre point in geographic coordinates, let CoordSys.GetEPSGForAreaCalculation pick a metric
' system (6933 when it returns 0), project, measure, and project back where the geometry is
' returned. GetCenterPoint dispatches to the line and multiline helpers, which snap a computed
' point back onto the geometry with NaechsterPunktAufLinie or GetClosestPoint when it does not lie
' on it. The feature-set functions rely on each attribute row sharing its index with its object in
' Objekte.
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.Algorithm
Imports System.IO
Imports NetTopologySuite.IO
Imports NetTopologySuite.Index.Strtree

Partial Public Class clsFunctions

#Region "Funktionen"

    ''' <summary>
    ''' Finds the point halfway along the line's length, not its centroid. It accumulates segment
    ''' lengths until the running total first reaches half the total, then interpolates inside that
    ''' segment. Example: segments of length 3 and 5 give a half length of 4. The first segment ends
    ''' at 3, which is below 4. The second spans 3 to 8, so the point lies 1 unit past its start.
    ''' </summary>
    Private Function GetCenterFromLineString(LineString As LineString) As NetTopologySuite.Geometries.Coordinate
        Dim oList As New List(Of NetTopologySuite.Geometries.Coordinate)
        Dim oLength As Double = 0
        Dim oHalfLength As Double = 0
        Dim oTempLine As NetTopologySuite.Geometries.LineString

        oHalfLength = LineString.Length / 2.0

        For i = 0 To LineString.Coordinates.Length - 2
            ' Each segment is rebuilt as a two-point LineString so its length comes from the same
            ' Factory geometry calculation as the total length.
            oList.Clear()
            oList.Add(LineString.Coordinates(i))
            oList.Add(LineString.Coordinates(i + 1))

            oTempLine = Me.Factory.CreateLineString(oList.ToArray)

            Dim oSum = oLength
            oLength = oSum + oTempLine.Length

            ' A half length that lands exactly on a vertex ends the segment before it.
            If oSum < oHalfLength And oLength >= oHalfLength Then
                ' GetPointInLineByLength receives the segment's endpoints, its length and the
                ' remaining distance (half length minus length already walked), and returns the
                ' interpolated coordinate.
                Dim oTempPunkt = GetPointInLineByLength(LineString.Coordinates(i), LineString.Coordinates(i + 1), oTempLine.Length, oHalfLength - oSum)
                ' An interpolated point can miss the line by a rounding error, so Contains is
                ' checked. A miss is replaced by the nearest point on the line.
                If LineString.Contains(Me.Factory.CreatePoint(New NetTopologySuite.Geometries.Coordinate(oTempPunkt.X, oTempPunkt.Y))) Then
                    Return oTempPunkt
                Else
                    Return Me.NaechsterPunktAufLinie(LineString, oTempPunkt)
                End If
            End If
        Next

        ' This is reached only when no segment was chosen, for example when the total length is
        ' zero and oSum < 0 can never hold. Comparing the centroid with itself is false only for
        ' NaN. In that case the first vertex is returned instead of an undefined point.
        If LineString.Centroid.X = LineString.Centroid.X And LineString.Centroid.Y = LineString.Centroid.Y Then
            Return New NetTopologySuite.Geometries.Coordinate(LineString.Centroid.X, LineString.Centroid.Y)
        Else
            Return LineString.Coordinates(0)
        End If

    End Function

    ''' <summary>
    ''' Averages the halfway points of every part. The result is kept only if it lies on the
    ''' multiline; otherwise GetClosestPoint moves it onto the geometry. Example: parts with centres
    ''' (0,0) and (0,10) average to (0,5). That point is on neither part, so it is snapped. A
    ''' Nothing input yields (0,0), and an input with no parts yields its centroid.
    ''' </summary>
    Private Function GetCenterFromMultiLineString(MultiLineString As MultiLineString) As NetTopologySuite.Geometries.Coordinate
        Dim oCount As Integer = 0
        Dim oXsummary As Double = 0
        Dim oYsummary As Double = 0

        If MultiLineString Is Nothing Then
            Return New NetTopologySuite.Geometries.Coordinate(0, 0)
        End If

        For i = 0 To MultiLineString.Count - 1
            Dim oLineCenter = Me.GetCenterFromLineString(MultiLineString.GetGeometryN(i))
            oXsummary += oLineCenter.X
            oYsummary += oLineCenter.Y
            oCount += 1
        Next

        If oCount = 0 Then
            Return New Coordinate(MultiLineString.Centroid.X, MultiLineString.Centroid.Y)
        Else
            oXsummary /= oCount
            oYsummary /= oCount

            Dim oTempPoint As New NetTopologySuite.Geometries.Coordinate(oXsummary, oYsummary)
            If MultiLineString.Contains(Factory.CreatePoint(oTempPoint)) Then
                Return oTempPoint
            Else
                Return Me.GetClosestPoint(MultiLineString, oTempPoint)
            End If
        End If

    End Function

    ''' <summary>
    ''' Builds WKT from the current culture's number formatting, turning a decimal comma into a
    ''' point. Example: 7.5 and 51.25 under a German culture become "7,5" and "51,25" and then
    ''' POINT(7.5 51.25).
    ''' </summary>
    Public Function GetPointWKT(x As Double, y As Double) As String
        Return "POINT(" & x.ToString.Replace(",", ".") & " " & y.ToString.Replace(",", ".") & ")"
    End Function

    ''' <summary>
    ''' Gibt einen Mittelpunkt der angegebenen Geometry zurück, in der Regel wird der einfache Centroid genutzt, bei einer Linie oder MultiLinie wird versucht ein Punkt auf der Linie zu ermitteln
    ''' </summary>
    Public Function GetCenterPoint(Geometry As NetTopologySuite.Geometries.Geometry) As NetTopologySuite.Geometries.Coordinate
        ' Points are returned as a new Coordinate built from X and Y, so callers do not receive
        ' the geometry's own coordinate object.
        If TypeOf (Geometry) Is NetTopologySuite.Geometries.Point Then
            Dim oGeometry As NetTopologySuite.Geometries.Point = Geometry
            Return New NetTopologySuite.Geometries.Coordinate(oGeometry.X, oGeometry.Y)
        ElseIf TypeOf (Geometry) Is NetTopologySuite.Geometries.Polygon Then
            ' Polygons with more than 10000 vertices skip GetCenterFromPolygon and take the plain
            ' centroid. Multipolygons are handled the same way.
            If Geometry.NumPoints > 10000 Then
                Return New Coordinate(Geometry.Centroid.X, Geometry.Centroid.Y)
            Else
                Dim oPolygon As NetTopologySuite.Geometries.Polygon = Geometry
                Return Me.GetCenterFromPolygon(oPolygon)
            End If
        ElseIf TypeOf (Geometry) Is NetTopologySuite.Geometries.MultiPolygon Then
            If Geometry.NumPoints > 10000 Then
                Return New Coordinate(Geometry.Centroid.X, Geometry.Centroid.Y)
            Else
                Dim oMultiPolygon As NetTopologySuite.Geometries.MultiPolygon = Geometry
                Return Me.GetCenterFromMultiPolygon(oMultiPolygon)
            End If
        ElseIf TypeOf (Geometry) Is NetTopologySuite.Geometries.LineString Then
            Dim oLine As NetTopologySuite.Geometries.LineString = Geometry
            Return Me.GetCenterFromLineString(oLine)
        ElseIf TypeOf (Geometry) Is NetTopologySuite.Geometries.MultiLineString Then
            Dim oLine As NetTopologySuite.Geometries.MultiLineString = Geometry
            Return Me.GetCenterFromMultiLineString(oLine)
        ElseIf TypeOf (Geometry) Is NetTopologySuite.Geometries.MultiPoint Then
            ' A multipoint yields its first member, not an average. Only an empty multipoint falls
            ' back to the centroid, because Geometries(0) would fail on it.
            Dim oMultiPoint As NetTopologySuite.Geometries.MultiPoint = Geometry
            If oMultiPoint.Geometries.Length = 0 Then
                Return New Coordinate(Geometry.Centroid.X, Geometry.Centroid.Y)
            End If

            Dim oPoint As NetTopologySuite.Geometries.Point = oMultiPoint.Geometries(0)
            Return New Coordinate(oPoint.X, oPoint.Y)
        Else
            Return New Coordinate(Geometry.Centroid.X, Geometry.Centroid.Y)
        End If
    End Function

    ''' <summary>
    ''' Entfernung zwischen zwei Punkten auf dem WGS84-Ellipsoiden
    ''' </summary>
    ''' <param name="xStart">Längengrad Startpunkt</param>
    ''' <param name="yStart">Breitengrad Startpunkt</param>
    ''' <param name="xEnde">Längengrad Endpunkt</param>
    ''' <param name="yEnde">Breitengrad Endpunkt</param>
    ''' <returns>Entfernung zwischen den beiden Punkten in Metern</returns>   
    Public Function GetLengthFromWGS84(xStart As Double, yStart As Double, xEnde As Double, yEnde As Double) As Double
        ' Converts both positions, taken at height zero, to Earth-centred Cartesian X/Y/Z on the
        ' ellipsoid and returns the straight-line (chord) distance between them. This is shorter
        ' than the distance along the surface.
        Dim lSize As Double
        Dim lXStart As Double
        Dim lYStart As Double
        Dim lZStart As Double
        Dim lXEnde As Double
        Dim lYEnde As Double
        Dim lZEnde As Double

        Dim lAxis As Double = 6378137.0000
        Dim lAxis_B As Double = 6356752.3142
        Dim lFlatt As Double
        Dim lPart As Double
        Dim lRad As Double

        ' Flattening f = (a - b) / a. lPart is the squared eccentricity 2f - f², used below in the
        ' prime vertical radius a / Sqrt(1 - e² sin²(latitude)).
        lFlatt = (lAxis - lAxis_B) / lAxis

        lPart = 2 * lFlatt - lFlatt * lFlatt

        lRad = 3.14159265359 / 180

        ' Punkt 1
        Dim lHelp As Double = lAxis / Math.Sqrt(Math.Abs(1 - lPart * Math.Sin(yStart * lRad) * Math.Sin(yStart * lRad)))

        lXStart = lHelp * Math.Cos(yStart * lRad) * Math.Cos(xStart * lRad)
        lYStart = lHelp * Math.Cos(yStart * lRad) * Math.Sin(xStart * lRad)
        lZStart = lHelp * (1 - lPart) * Math.Sin(yStart * lRad)

        ' Punkt 2

        lHelp = lAxis / Math.Sqrt(Math.Abs(1 - lPart * Math.Sin(yEnde * lRad) * Math.Sin(yEnde * lRad)))

        lXEnde = lHelp * Math.Cos(yEnde * lRad) * Math.Cos(xEnde * lRad)
        lYEnde = lHelp * Math.Cos(yEnde * lRad) * Math.Sin(xEnde * lRad)
        lZEnde = lHelp * (1 - lPart) * Math.Sin(yEnde * lRad)

        ' Abstand der beiden Punkte
        lSize = Math.Sqrt(Math.Abs((lZStart - lZEnde) * (lZStart - lZEnde) + (lXStart - lXEnde) * (lXStart - lXEnde) + (lYStart - lYEnde) * (lYStart - lYEnde)))
        ' Distances below one metre are reported as exactly 0. Callers can therefore treat nearly
        ' identical points as equal.
        If lSize < 1 Then lSize = 0

        GetLengthFromWGS84 = lSize

    End Function

    ''' <summary>
    ''' Gibt für eine Anzahl an Himmelsrichtungen verschiedene Werte in Grad zurück
    ''' </summary>
    ''' <param name="DirectionText">Himmelsrichtung, z.B. N, NE, NO, SW</param>
    ''' <returns>Winkel in Grad, -999 bei unbekannter Himmelsrichtung</returns>
    Public Function GetDirectionValue(DirectionText As String) As Double
        ' Matching ignores case and surrounding spaces. Both English E and German O are accepted
        ' for east, and the two-letter south-east and south-west forms are accepted in either
        ' order. West-side directions are negative (W = -90, SW = -135, NW = -45), matching the
        ' sign convention of GetAngle.
        Select Case DirectionText.Trim.ToUpper
            Case "N"
                Return 0
            Case "E", "O"
                Return 90
            Case "S"
                Return 180
            Case "W"
                Return -90
            Case "NE", "NO"
                Return 45
            Case "SE", "SO", "OS", "ES"
                Return 135
            Case "SW", "WS"
                Return -135
            Case "NW"
                Return -45
            Case Else
                Return -999
        End Select
    End Function

    ''' <summary>
    ''' Maps an angle to a compass abbreviation. Both 0..360 and -180..0 are accepted, with negative
    ''' values meaning west of north. VB Case ranges are inclusive and the first matching Case wins,
    ''' so a boundary value goes to the earlier range. Example: 22.5 gives "N", not "NE". Anything
    ''' outside -180..360, such as 400, gives "-".
    ''' </summary>
    Public Function GetDirectionText(Angle As Double, Optional UseShortDirections As Boolean = False) As String
        If UseShortDirections Then
            ' Short mode uses eight 45° sectors centred on the main directions. Example: -30 falls
            ' in -67.5 To -22.5 and gives "NW".
            Select Case Angle
                'Norden
                Case 337.5 To 360
                    Return "N"
                Case 0 To 22.5
                    Return "N"

                    'Nordosten
                Case 22.5 To 67.5
                    Return "NE"

                    'Osten
                Case 67.5 To 112.5
                    Return "E"

                    'Südosten
                Case 112.5 To 157.5
                    Return "SE"

                    'Süden
                Case 157.5 To 202.5
                    Return "S"
                Case -180 To -157.5
                    Return "S"

                    'Sudwesten
                Case 202.5 To 247.5
                    Return "SW"
                Case -157.5 To -112.5
                    Return "SW"

                    'Westen
                Case 247.5 To 292.5
                    Return "W"
                Case -112.5 To -67.5
                    Return "W"

                    'Nordwesten
                Case 292.5 To 337.5
                    Return "NW"
                Case -67.5 To -22.5
                    Return "NW"

                Case -22.5 To 0
                    Return "N"
                Case Else
                    Return "-"
            End Select
        Else
            ' Long mode uses sixteen 22.5° sectors. Example: 200 lies in 191.25 To 213.75 and
            ' gives "SSW". -11.25 matches the NNW range before the last N range, so it gives
            ' "NNW".
            Select Case Angle
                'Norden
                Case 348.75 To 360
                    Return "N"
                Case 0 To 11.25
                    Return "N"

                    'Nord-Nordosten
                Case 11.25 To 33.75
                    Return "NNE"

                    'Nordosten
                Case 33.75 To 56.25
                    Return "NE"

                    'Ost-Nordosten
                Case 56.25 To 78.75
                    Return "ENE"

                    'Osten
                Case 78.75 To 101.25
                    Return "E"

                    'Ost-Südosten
                Case 101.25 To 123.75
                    Return "ESE"

                    'Südosten
                Case 123.75 To 146.25
                    Return "SE"

                    'Süd-Südosten
                Case 146.25 To 168.75
                    Return "SSE"

                    'Süden
                Case 168.75 To 191.25
                    Return "S"
                Case -180 To -168.75
                    Return "S"

                    'Süd-Südwesten
                Case 191.25 To 213.75
                    Return "SSW"
                Case -168.75 To -146.25
                    Return "SSW"

                    'Sudwesten
                Case 213.75 To 236.25
                    Return "SW"
                Case -146.25 To -123.75
                    Return "SW"

                    'West-Südwesten
                Case 236.25 To 258.75
                    Return "WSW"
                Case -123.75 To -101.25
                    Return "WSW"

                    'Westen
                Case 258.75 To 281.25
                    Return "W"
                Case -101.25 To -78.75
                    Return "W"

                    'West-Nordwesten
                Case 281.25 To 303.75
                    Return "WNW"
                Case -78.75 To -56.25
                    Return "WNW"

                    'Nordwesten
                Case 303.75 To 326.25
                    Return "NW"
                Case -56.25 To -33.75
                    Return "NW"

                    'Nord-Nordwesten
                Case 326.25 To 348.75
                    Return "NNW"
                Case -33.75 To -11.25
                    Return "NNW"

                    'Norden
                Case -11.25 To 0
                    Return "N"
                Case Else
                    Return "-"
            End Select
        End If


    End Function

    ''' <summary>
    ''' Gibt den Kurswinkel anhand zweier Geokoordinaten zurück
    ''' </summary>
    ''' <param name="alaenge">Geokoordinate Longitude Punkt 1</param>
    ''' <param name="abreite">Geokoordinate Latitude Punkt 1</param>
    ''' <param name="zlaenge">Geokoordinate Longitude Punkt 2</param>
    ''' <param name="zbreite">Geokoordinate Latitude Punkt 2</param>
    Private Function GetAngle_Int(alaenge As Double, abreite As Double, zlaenge As Double, zbreite As Double) As Integer
        ' Axis-aligned cases return fixed angles without any formula. Identical points return 360,
        ' unlike GetAngle, which returns 0 for them.
        If alaenge = zlaenge And abreite = zbreite Then Return 360
        If alaenge = zlaenge And abreite < zbreite Then Return 0
        If alaenge < zlaenge And abreite = zbreite Then Return 90
        If alaenge = zlaenge And abreite > zbreite Then Return 180
        If alaenge > zlaenge And abreite = zbreite Then Return -90

        Dim lHelp As Double
        Dim grad As Double
        'Berechnung des Azimuts 
        lHelp = zlaenge - alaenge
        ' Divides the longitude difference by the difference of the Log(Tan(...)) terms of the two
        ' latitudes, takes Atan and converts the result to degrees. Atan alone only gives -90..90,
        ' so the following steps shift by 180 where needed. After that, eastward targets (lHelp >
        ' 0) end up positive and westward targets negative. CInt then rounds to the nearest
        ' integer, with ties going to even.
        grad = Math.Atan(lHelp / (Math.Log(Math.Tan(0.7853981625 + zbreite / 2)) - Math.Log(Math.Tan(0.7853981625 + abreite / 2)))) * 180 / Math.PI
        If grad >= 0 And lHelp > 0 Then grad = grad
        If grad < 0 And lHelp < 0 Then grad = grad
        If grad >= 0 And lHelp < 0 Then grad = grad - 180
        If grad < 0 And lHelp > 0 Then grad = grad + 180
        Return CInt(grad)

    End Function

    ''' <summary>
    ''' Ermittelt die zu einem angegebenen Vektor gehörende Geokoordinate
    ''' </summary>
    ''' <param name="xStart">Länge WGS84 Startpunkt</param>
    ''' <param name="yStart">Breite WGS84 Startpunkt</param>
    ''' <param name="Angle">Winkel</param>
    ''' <param name="Length">Länge des Vektors</param>
    ''' <returns>Neue Geokoordinate WGS84</returns>
    Public Function GetVectorPoint(xStart As Double, yStart As Double, Angle As Double, Length As Double) As Coordinate
        ' A negative angle becomes 360 + Angle. Example: -90 becomes 270. Angles below -360 stay
        ' negative after this step, and the function then returns Nothing.
        If Angle < 0 Then
            Dim Differenz As Double = 180 - Angle * -1
            Angle = 180 + Differenz
        End If

        If Angle < 0 Then Return Nothing

        ' Reduces angles above 360 by full turns. Exactly 360 is kept and handled like 0 below.
        Do
            If Angle > 360 Then Angle -= 360
        Loop While Angle > 360

        Dim x_neu As Double
        Dim y_neu As Double

        ' Angles are clockwise from north: 0 moves +y, 90 moves +x, 180 moves -y and 270 moves -x.
        ' The exact axis angles are set here because the quadrant branches below use strict
        ' inequalities.
        Select Case Angle
            Case 0, 360
                x_neu = 0
                y_neu = Math.Abs(Length)

            Case 90
                x_neu = Math.Abs(Length)
                y_neu = 0

            Case 180
                x_neu = 0
                y_neu = Math.Abs(Length) * -1

            Case 270
                x_neu = Math.Abs(Length) * -1
                y_neu = 0
        End Select

        ' In each quadrant, Sin of the angle measured from that quadrant's start axis gives one
        ' component. Pythagoras gives the other, and the signs are set by the quadrant. Example:
        ' angle 30, length 10 gives x = 5 and y ≈ 8.66. Angle 120 becomes 30 past east, giving y =
        ' -5 and x ≈ 8.66.
        If Angle > 0 And Angle < 90 Then
            x_neu = Math.Sin(Angle * Math.PI / 180) * Length
            x_neu = Math.Abs(x_neu)
            y_neu = Math.Sqrt(Length * Length - x_neu * x_neu)
            y_neu = Math.Abs(y_neu)
        ElseIf Angle > 90 And Angle < 180 Then
            Angle -= 90
            y_neu = Math.Sin(Angle * Math.PI / 180) * Length
            y_neu = Math.Abs(y_neu) * -1
            x_neu = Math.Sqrt(Length * Length - y_neu * y_neu)
            x_neu = Math.Abs(x_neu)
        ElseIf Angle > 180 And Angle < 270 Then
            Angle -= 180
            x_neu = Math.Sin(Angle * Math.PI / 180) * Length
            x_neu = Math.Abs(x_neu) * -1
            y_neu = Math.Sqrt(Length * Length - x_neu * x_neu)
            y_neu = Math.Abs(y_neu) * -1
        ElseIf Angle > 270 And Angle < 360 Then
            Angle -= 270
            y_neu = Math.Sin(Angle * Math.PI / 180) * Length
            y_neu = Math.Abs(y_neu)
            x_neu = Math.Sqrt(Length * Length - y_neu * y_neu)
            x_neu = Math.Abs(x_neu) * -1
        End If

        Dim xGK = xStart
        Dim yGK = yStart

        ' The offset is added in GK coordinates, so Length is in that system's units. The start
        ' point is converted in place through the ByRef arguments, and the result is converted
        ' back to WGS84. If either conversion fails, the function returns Nothing.
        If Not Proj.ProjectPointWGS84ToGK(xGK, yGK) Then
            Return Nothing
        End If

        xGK += x_neu
        yGK += y_neu

        If Not Proj.ProjectPointGKToWGS84(xGK, yGK) Then
            Return Nothing
        End If

        Return New Coordinate(xGK, yGK)


    End Function

    ''' <summary>
    ''' Berechnung der Richtung zweier Punkte
    ''' </summary>
    ''' <param name="xStart">X-Wert des Startpunktes</param>
    ''' <param name="yStart">Y-Wert des Startpunktes</param>
    ''' <param name="xEnde">X-Wert des Endpunktes</param>
    ''' <param name="yEnde">Y-Wert des Endpunktes</param>
    ''' <returns>Winkel des Vektors</returns>
    Public Function GetAngle(xStart As Double, yStart As Double, xEnde As Double, yEnde As Double) As Double
        ' Coordinates are compared after rounding to 5 decimals, so nearly vertical or horizontal
        ' vectors snap to 0, 90, 180 or -90. Identical points return 0.
        If Math.Round(xStart, 5) = Math.Round(xEnde, 5) And Math.Round(yStart, 5) = Math.Round(yEnde, 5) Then Return 0
        If Math.Round(xStart, 5) = Math.Round(xEnde, 5) And Math.Round(yStart, 5) < Math.Round(yEnde, 5) Then Return 0
        If Math.Round(xStart, 5) < Math.Round(xEnde, 5) And Math.Round(yStart, 5) = Math.Round(yEnde, 5) Then Return 90
        If Math.Round(xStart, 5) = Math.Round(xEnde, 5) And Math.Round(yStart, 5) > Math.Round(yEnde, 5) Then Return 180
        If Math.Round(xStart, 5) > Math.Round(xEnde, 5) And Math.Round(yStart, 5) = Math.Round(yEnde, 5) Then Return -90

        ' CourseAngle's value is then adjusted by quadrant. West-and-north targets are negated,
        ' west-and-south targets have 360 subtracted, and east-and-south targets become 360 minus
        ' the value. This keeps the west side negative, as in GetDirectionValue.
        Dim oValue = clsGeoCoordinate.CourseAngle(Me.Factory.CreatePoint(New Coordinate(xStart, yStart)), Me.Factory.CreatePoint(New Coordinate(xEnde, yEnde)))

        If xEnde < xStart And yEnde > yStart Then
            oValue = oValue * -1

        ElseIf xEnde < xStart And yEnde < yStart Then
            oValue = oValue - 360
        ElseIf xEnde > xStart And yEnde < yStart Then
            oValue = 360.0# - oValue
        End If

        Return oValue
    End Function

    ''' <summary>
    ''' Allgemeine Funktion zum erzeugen eines Buffers mit Reprojektion zur bestmöglichen Bestimmung der Buffergroesse
    ''' </summary>
    ''' <param name="oGeometry">Sollte vor Nutzung der Funktion geklont werden</param>
    ''' <param name="EPSG">EPSG des Inputs</param>
    ''' <param name="Buffer">Buffer in Metern</param>
    ''' <returns>Bei Erfolg wahr</returns>
    Public Function BufferGeometry(ByRef oGeometry As Geometry, EPSG As Integer, Buffer As Double) As Boolean
        ' 6933 is the fallback metric system whenever CoordSys.GetEPSGForAreaCalculation returns
        ' 0.
        Dim DefaultEPSG As Integer = 6933
        Dim TargetEPSG As Integer = DefaultEPSG

        Dim x As Double
        Dim y As Double

        ' The centre used to pick the metric system is the point itself or the centroid. It is
        ' converted to EPSG 4326 first, because the system is chosen from geographic coordinates.
        If oGeometry.OgcGeometryType = OgcGeometryType.Point Then
            x = oGeometry.Coordinate.X
            y = oGeometry.Coordinate.Y
        Else
            x = oGeometry.Centroid.X
            y = oGeometry.Centroid.Y
        End If

        If EPSG <> 4326 Then
            Me.Proj.ProjectPoint(x, y, EPSG, 4326)
        End If

        TargetEPSG = CoordSys.GetEPSGForAreaCalculation(x, y)
        If TargetEPSG = 0 Then TargetEPSG = DefaultEPSG

        ' The geometry is projected to the metric system, buffered by Buffer metres and projected
        ' back to EPSG. The caller's variable is then replaced by the ByRef result. A failed
        ' projection returns False, and the geometry may already have been changed by then.
        If Not Me.Proj.ProjectGeometry(oGeometry, EPSG, TargetEPSG) Then
            Return False
        End If

        oGeometry = oGeometry.Buffer(Buffer)

        If Not Me.Proj.ProjectGeometry(oGeometry, TargetEPSG, EPSG) Then
            Return False
        End If

        Return True

    End Function


    ''' <summary>
    ''' Bestimmt den Abstand zwischen Center und dem am weitesen entferntesten Punkt dieser Geometry
    ''' </summary>
    Public Function GetMaxDistanceToCenter(oGeometry As Geometry, EPSG As Integer) As Double
        Dim MaxDistance As Double = 0
        Dim CurrentDistance As Double = 0
        Dim TargetEPSG As Integer = 6933

        ' The result is a Double, so Nothing here and for unsupported types becomes 0.
        If oGeometry Is Nothing Then Return Nothing

        Select Case oGeometry.OgcGeometryType
            Case OgcGeometryType.LineString, OgcGeometryType.Polygon, OgcGeometryType.MultiLineString, OgcGeometryType.MultiPolygon
            Case Else
                Return Nothing
        End Select


        ' The metric system is chosen by the centre in EPSG 4326, as in BufferGeometry.
        Dim x As Double = oGeometry.Centroid.X
        Dim y As Double = oGeometry.Centroid.Y
        If EPSG <> 4326 Then Me.Proj.ProjectPoint(x, y, EPSG, 4326)
        TargetEPSG = CoordSys.GetEPSGForAreaCalculation(x, y)
        If TargetEPSG = 0 Then TargetEPSG = 6933

        ' Works on a copy, so the caller's geometry is not reprojected. No projection happens when
        ' the input is already in the chosen system.
        Dim oTempGeometry = oGeometry.Copy
        If Not EPSG = TargetEPSG Then
            Me.Proj.ProjectGeometry(oTempGeometry, EPSG, TargetEPSG)
        End If

        Select Case oGeometry.OgcGeometryType
            ' For polygons, this is the largest straight distance from GetCenterPoint's result to
            ' any vertex, rings and holes included. For lines it is half the projected length. For
            ' a single line, the centre is the halfway point along it, so no vertex is farther
            ' than that in a straight line.
            Case OgcGeometryType.Polygon, OgcGeometryType.MultiPolygon
                Dim Center = Me.GetCenterPoint(oTempGeometry)
                For Each oCoordinate In oTempGeometry.Coordinates
                    CurrentDistance = Center.Distance(oCoordinate)
                    If CurrentDistance > MaxDistance Then MaxDistance = CurrentDistance
                Next
            Case OgcGeometryType.LineString, OgcGeometryType.MultiLineString
                MaxDistance = oTempGeometry.Length / 2
        End Select

        Return MaxDistance

    End Function

    ''' <summary>
    ''' Generelle Funktion zum Ermitteln von Flaecheninhalt und Umfang eines Geoobjekts anhand seiner Geometry
    ''' </summary>
    Public Function GetAreaAndLength(oGeometry As NetTopologySuite.Geometries.Geometry, EPSG As Integer, ByRef Area As Double, ByRef Length As Double) As Boolean
        ' Fills Area and Length through ByRef and returns True unless an exception occurs. Points
        ' and other types give 0 and 0 with True. An exception sets both to 0 and returns False.
        Try
            Select Case oGeometry.OgcGeometryType
                Case OgcGeometryType.MultiLineString, OgcGeometryType.MultiPolygon
                    Area = 0
                    Length = 0
                    Dim TempArea As Double = 0
                    Dim TempLength As Double = 0
                    ' Multi geometries are summed part by part through recursion. The return value
                    ' of each part's call is not checked. A part that throws has been set to 0 by
                    ' its own Catch, so it adds nothing, and the whole call still returns True.
                    For iPart = 0 To oGeometry.NumGeometries - 1
                        GetAreaAndLength(oGeometry.GetGeometryN(iPart), EPSG, TempArea, TempLength)
                        Length += TempLength
                        Area += TempArea
                    Next
                Case OgcGeometryType.LineString
                    Area = 0
                    Dim CenterPoint As Coordinate
                    Dim CalcEPSG As Integer
                    Dim ProjectedGeometry As NetTopologySuite.Geometries.Geometry = Nothing

                    ' Only the listed geographic EPSG codes are projected before measuring. Any
                    ' other EPSG is assumed to be in units the geometry's own Length and Area can
                    ' use directly.
                    Select Case EPSG
                        Case 4178, 4258, 4314, 4326
                            '*** Muss temporär in metrisches System projiziert werden ***
                            ProjectedGeometry = Me.Factory.CreateGeometry(oGeometry)
                            ' The projection works on a copy made with Factory.CreateGeometry,
                            ' leaving oGeometry unchanged. The metric system is chosen from the
                            ' copy's centre while it is still in geographic coordinates.
                            CenterPoint = Me.GetCenterPoint(ProjectedGeometry)
                            CalcEPSG = Me.CoordSys.GetEPSGForAreaCalculation(CenterPoint.X, CenterPoint.Y)
                            If CalcEPSG = 0 Then CalcEPSG = 6933
                            Me.Proj.ProjectGeometry(ProjectedGeometry, EPSG, CalcEPSG)

                            Length = ProjectedGeometry.Length

                            '*** Muss temporär in metrisches System projiziert werden ***
                        Case Else
                            Length = oGeometry.Length
                    End Select


                Case OgcGeometryType.Polygon
                    Dim CenterPoint As Coordinate
                    Dim CalcEPSG As Integer
                    Dim ProjectedGeometry As NetTopologySuite.Geometries.Geometry = Nothing

                    Select Case EPSG
                        Case 4178, 4258, 4314, 4326
                            '*** Muss temporär in metrisches System projiziert werden ***
                            ProjectedGeometry = Me.Factory.CreateGeometry(oGeometry)
                            CenterPoint = Me.GetCenterPoint(ProjectedGeometry)
                            CalcEPSG = Me.CoordSys.GetEPSGForAreaCalculation(CenterPoint.X, CenterPoint.Y)
                            If CalcEPSG = 0 Then CalcEPSG = 6933
                            Me.Proj.ProjectGeometry(ProjectedGeometry, EPSG, CalcEPSG)

                            ' For a polygon, Length is the perimeter in the metric system,
                            ' including any hole rings, and Area is the enclosed area.
                            Length = ProjectedGeometry.Length
                            Area = ProjectedGeometry.Area

                            '*** Muss temporär in metrisches System projiziert werden ***
                        Case Else
                            Length = oGeometry.Length
                            Area = oGeometry.Area
                    End Select
                Case Else
                    Area = 0
                    Length = 0
            End Select

            Return True
        Catch ex As Exception
            Area = 0
            Length = 0
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Löscht eine Shape-Datei auf der Festplatte.
    ''' </summary>
    Public Function DeleteShapeFile_Ex(ShapeFilePath As String) As Boolean
        ' Delegates to DeleteShapeFile and returns its result unchanged. The other _Ex functions
        ' below wrap their counterparts the same way.
        Return Me.DeleteShapeFile(ShapeFilePath)
    End Function

    Public Function MinuteToDezimal(Minuten As Double) As Double
        ' Converts minutes to a fraction of a degree. Example: 30 gives 0.5.
        Return Minuten / 60.0
    End Function

    Public Function Dezimalgrad2Grad_ex(Dezimalgrad As Double, ByRef Grad As Integer, ByRef Minute As Integer, ByRef Sekunde As Integer, ByRef Millisekunde As Decimal) As Boolean
        Return Me.Dezimalgrad2Grad(Dezimalgrad, Grad, Minute, Sekunde, Millisekunde)
    End Function

    Public Function Grad2Dezimalgrad_Ex(Grad As Integer, Optional Minute As Double = 0, Optional Sekunde As Double = 0, Optional Millisekunde As Double = 0) As Double
        Return Me.Grad2Dezimalgrad(Grad, Minute, Sekunde, Millisekunde)
    End Function

    Public Function GradString2Dezimalgrad_Ex(GradString As String) As Double
        Return Me.GradString2Dezimalgrad(GradString)
    End Function

#End Region

#Region "Funktionen: Vektordaten"

    ''' <summary>
    ''' Liefert ein Objekt vom Typ Vektorlayer zurück 
    ''' </summary>
    ''' <param name="FeatureSet">Ursprungsset</param>
    ''' <param name="Query">Abfrage so wie im Attributfilter</param>
    ''' <returns>
    ''' Ergebnismenge
    ''' </returns>
    Public Shared Function GetQueryFeatureSet(FeatureSet As Vektorsatz, Query As String) As Vektorsatz
        ' The result set gets the source's geometry type and a copy of its column names and types,
        ' so it has the same schema even when no row matches.
        Dim oResultSet As New Vektorsatz(FeatureSet.Geometrieart)

        'Schema
        For i = 0 To FeatureSet.Sachdaten.Columns.Count - 1
            oResultSet.Sachdaten.Columns.Add(FeatureSet.Sachdaten.Columns(i).ColumnName, FeatureSet.Sachdaten.Columns(i).DataType)
        Next

        ' Query uses DataTable.Select filter syntax. Each matching row is mapped back to its
        ' object by its row index, so this relies on Sachdaten rows and Objekte being in the same
        ' order. The geometry is passed to Hinzufuegen as the source object's Geometrie, together
        ' with the row values.
        Dim Rows = FeatureSet.Sachdaten.Select(Query.Trim)

        If Not Rows.Length > 0 Then Return oResultSet

        Dim Index As Integer

        For Each Row As DataRow In Rows
            Index = FeatureSet.Sachdaten.Rows.IndexOf(Row)
            oResultSet.Hinzufuegen(FeatureSet.Objekte(Index).Geometrie, Row.ItemArray)
        Next

        Return oResultSet
    End Function

    ''' <summary>
    ''' Liefert Vektorobjekte anhand einer Abfrage auf einen Wert aus einer Shape-Datei zurück
    ''' </summary>
    ''' <param name="ShapeFilePath">Pfad zur Shape-Datei</param>
    ''' <param name="FieldName">Spaltenname</param>
    ''' <param name="FieldValue">Spaltenwert</param>
    Public Shared Function GetShapeFileFeatures(ShapeFilePath As String, FieldName As String, FieldValue As String) As List(Of Vektorobjekt)
        ' Returns Nothing when the file does not exist or has no rows. Returns an empty list when
        ' no row matches. Otherwise returns the source objects themselves, not copies.
        Dim ReturnList As New List(Of Vektorobjekt)

        If Not File.Exists(ShapeFilePath) Then
            Return Nothing
        End If

        Dim FeatureSet = Vektorsatz.OeffneDatei(ShapeFilePath)

        If FeatureSet.AnzahlZeilen = 0 Then
            Return Nothing
        End If

        'Datentabelle abfragen
        Dim Rows = FeatureSet.Sachdaten.Select(FieldName & "='" & Replace(FieldValue, "'", "''") & "'")

        If Rows.Length = 0 Then GoTo Weiter

        Dim Index As Integer

        For Each oRow In Rows
            Index = FeatureSet.Sachdaten.Rows.IndexOf(oRow)
            ReturnList.Add(FeatureSet.Objekte(Index))
        Next

Weiter:
        Return ReturnList

    End Function

    Public Function CopyGeometrie(Geometry As Geometry) As Geometry
        ' Builds a new geometry from the given one with this class's Factory, so the result no
        ' longer shares coordinates with the source.
        Return Me.Factory.CreateGeometry(Geometry)
    End Function

    ''' <summary>
    ''' Builds a new Vektorsatz with the same geometry type and column schema. Each object's
    ''' geometry is copied through Factory.CreateGeometry, and its attribute values are copied
    ''' column by column by position. Objects stay in source order, which keeps rows and objects
    ''' aligned by index.
    ''' </summary>
    Public Function CopyFeatureSet(SourceFeatureSet As Vektorsatz) As Vektorsatz
        Dim oFeatureSet As Vektorsatz = New Vektorsatz(SourceFeatureSet.Geometrieart)

        For i = 0 To SourceFeatureSet.Sachdaten.Columns.Count - 1
            oFeatureSet.Sachdaten.Columns.Add(SourceFeatureSet.Sachdaten.Columns(i).ColumnName, SourceFeatureSet.Sachdaten.Columns(i).DataType)
        Next

        Dim oGeometry As Geometry

        For i = 0 To SourceFeatureSet.Objekte.Count - 1
            'Geometry
            ' An object without geometry stays without geometry.
            oGeometry = If(SourceFeatureSet.Objekte(i).Geometrie Is Nothing, Nothing, Factory.CreateGeometry(SourceFeatureSet.Objekte(i).Geometrie))
            Dim oObject = oFeatureSet.Hinzufuegen(oGeometry)

            'Attribute
            For j = 0 To SourceFeatureSet.Sachdaten.Columns.Count - 1
                oObject.Datenzeile(j) = SourceFeatureSet.Objekte(i).Datenzeile(j)
            Next

            oObject = Nothing
        Next

        Return oFeatureSet

    End Function

#End Region

End Class
