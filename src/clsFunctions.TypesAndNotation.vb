' Converts between textual coordinate notations, geometry objects and serialized geometry forms,
' and declares the enums and structures the class shares. String2Dezimalgrad and
' GradString2Dezimalgrad turn user text into decimal degrees, relying on Grad2Dezimalgrad,
' IsNumber and CDbl_DE for the arithmetic and the number parsing. Geometry2MapWindow4String and
' MapWindow4String2Geometry form a matched pair around a semicolon- and pipe-delimited format, so
' a change to the layout on one side must be mirrored on the other. GeometryToString,
' StringToGeometry and BinaryToGeometry round-trip geometries through Base64-encoded WKB and
' rebuild invalid polygons with a zero-width buffer. No state is shared between methods; the
' methods that create geometries make their own factory or reader on each call.
Imports System.IO
Imports System.ComponentModel
Imports System.Text
Imports System.Text.RegularExpressions
Imports NORNERIO.Standard.BaseClasses
Imports NORNERIO.Standard.BaseClasses.clsGlobalFunctions
Imports NORNERIO.Standard.WebTile
Imports NORNERIO.Standard.WebTile.Funktionen
Imports NORNERIO.Standard.WebTile.Geometrie
Imports NetTopologySuite
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.Triangulate

Partial Public Class clsFunctions

    ''' <summary>
    ''' Numbering starts at 1, so a variable of this type that still holds its default value 0
    ''' matches none of the members.
    ''' </summary>
    Public Enum eMoveLayer
        Top = 1
        Up = 2
        Down = 3
        Bottom = 4
    End Enum

    ''' <summary>
    ''' No explicit values are given, so members are numbered from 0 in declaration order; inserting
    ''' or reordering a member shifts the number of every member after it.
    ''' </summary>
    Public Enum eNotationGeographischeKoordinaten
        Dezimal
        Dezimalgrad
        Grad_Dezimalminute
        Grad_Minute_DezimalSekunde
        Grad_Minute_Sekunde
    End Enum

    ''' <summary>
    ''' Values are explicit and skip 3 and 7, so an integer cast to this type names a member only
    ''' for 1, 2, 4, 5, 6 or 8.
    ''' </summary>
    Public Enum eRasterType
        Germany_ETRS_LAEA_1 = 1
        Germany_ETRS_LAEA_10 = 2
        Germany_TK_25 = 4
        Germany_Geo_Minutes = 5
        Germany_Geo_Minutes_Nord_Sued = 6
        Germany_Mattfeld = 8
    End Enum

    ''' <summary>
    ''' Values are compass bearings in degrees truncated to whole numbers (22 for 22.5), measured
    ''' clockwise from north with western directions negative. The range therefore runs from -157 to
    ''' 180. The Description attribute carries the text label for each member.
    ''' </summary>
    Public Enum eRichtung
        <Description("N")>
        N = 0
        <Description("NNE")>
        NNE = 22
        <Description("NE")>
        NE = 45
        <Description("ENE")>
        ENE = 67
        <Description("E")>
        E = 90
        <Description("ESE")>
        ESE = 112
        <Description("SE")>
        SE = 135
        <Description("SSE")>
        SSE = 157
        <Description("S")>
        S = 180
        <Description("SSW")>
        SSW = -157
        <Description("SW")>
        SW = -135
        <Description("WSW")>
        WSW = -112
        <Description("W")>
        W = -90
        <Description("WNW")>
        NWW = -67
        <Description("NW")>
        NW = -45
        <Description("NNW")>
        NNW = -22
    End Enum

    ''' <summary>
    ''' Numbering starts at 1; the default value 0 is not a member.
    ''' </summary>
    Public Enum eShapeFieldType
        IntegerField = 1
        DoubleField = 2
        StringField = 3
    End Enum

    Public Structure udtMapCode
        Public MapCode_International As String
        Public MapCode_National As String
        Public MapCode_NationalContext As String
    End Structure

    ''' <summary>
    ''' In a new instance IsValid is False and Value is Nothing until they are set.
    ''' </summary>
    Public Structure udtMattfeldItem
        Public IndexZeile As Integer
        Public IndexSpalte As Integer
        Public IndexZeileChild As Integer
        Public IndexSpalteChild As Integer
        Public IsValid As Boolean
        Public Value As String
    End Structure

    ''' <summary>
    ''' Wandelt einen String in Dezimalgrad um.
    ''' </summary>
    ''' <param name="GradString">String, der die umzuwandelnde Koordinate enthält.</param>
    ''' <param name="X">X-Wert in Dezimalgrad.</param>
    ''' <param name="Y">Y-Wert in Dezimalgrad.</param>
    Public Shared Function String2Dezimalgrad(GradString As String, ByRef X As Double, ByRef Y As Double) As Boolean

        ' Upper-casing lets the WKT keyword and the hemisphere letters below be matched in one
        ' case. Inserting a space after POINT sends both the POINT( and POINT ( spellings down the
        ' same path.
        GradString = GradString.Trim().ToUpper()
        GradString = GradString.Replace("POINT(", "POINT (").Trim()
        ' Blank input fails before either output is written, so X and Y keep the values the caller
        ' passed in.
        If GradString = "" Then
            Return False
        End If

        ' WKT puts X before Y, so POINT (13.4 52.5) yields X 13.4 and Y 52.5. If the split does
        ' not give exactly two parts, for example because of a double space, the call fails.
        If GradString.StartsWith("POINT (") Then
            GradString = GradString.Trim().ToUpper().Replace("POINT (", "")
            GradString = GradString.Trim().ToUpper().Replace(")", "")
            Dim sPos As String() = GradString.Split(" "c)
            If sPos.Length = 2 Then
                ' Dots become commas before CDbl_DE is called, so the text may use either
                ' character as the decimal separator.
                Dim strX As String = sPos(0).Trim.Replace(".", ",")
                Dim strY As String = sPos(1).Trim.Replace(".", ",")
                strX = strX.Replace(" ", "")
                strY = strY.Replace(" ", "")
                If IsNumber(strX) And IsNumber(strY) Then

                    X = CDbl_DE(strX)
                    Y = CDbl_DE(strY)
                    ' Longitude must lie within -180..180 and latitude within -90..90; a value
                    ' outside that range sets Y to 0 and fails the call.
                    If X < -180.0F Then
                        X = X
                        Y = 0
                        Return False
                    ElseIf X > 180.0F Then
                        X = X
                        Y = 0
                        Return False
                    ElseIf Y < -90.0F Then
                        X = X
                        Y = 0
                        Return False
                    ElseIf Y > 90.0F Then
                        X = X
                        Y = 0
                        Return False
                    End If
                    Return True
                End If
            End If
            Return False
        End If

        ' This path handles a plain pair: two signed numbers separated by whitespace, a comma or a
        ' semicolon, with latitude first. 52.52, 13.40 gives Y 52.52 and X 13.40, which is the
        ' reverse of the WKT order above. An out-of-range value resets both outputs to 0.
        Dim regex As New Regex("^(-?\d+(?:[.,]\d+)?)(?:\s*[;,]\s*|\s+)(-?\d+(?:[.,]\d+)?)$")
        Dim match As Match = regex.Match(GradString)
        If match.Success Then
            Y = CDbl_DE(match.Groups(1).Value.Replace(".", ","))
            X = CDbl_DE(match.Groups(2).Value.Replace(".", ","))
            ' Validität prüfen
            If Math.Abs(Y) > 90 OrElse Math.Abs(X) > 180 Then
                X = 0
                Y = 0
                Return False
            End If
            Return True
        End If

        ' -9999 marks an axis that has not been found yet; the call succeeds only if both axes
        ' have moved off it by the end.
        X = -9999
        Y = -9999

        ' A hemisphere letter starts a degree-minute-second block that ends at a double
        ' apostrophe. For N 52°30'15'' the slice is N 52°30'15; after the letter and spaces are
        ' removed and ° and ' become dashes, it reads 52-30-15 and splits into 52, 30 and 15.
        If GradString.Contains("S") Then
            Dim iPosBuchstabe As Integer = GradString.IndexOf("S")
            ' The seconds mark has to be written as two apostrophes. A string that uses a double
            ' quote instead has no end position, so this axis stays unset.
            Dim iPosApost As Integer = GradString.IndexOf("''", iPosBuchstabe)
            If iPosApost > -1 Then
                Dim sTeil As String = GradString.Substring(iPosBuchstabe, iPosApost - iPosBuchstabe)
                sTeil = sTeil.Replace("S", "")
                sTeil = sTeil.Replace("°", "-")
                sTeil = sTeil.Replace("'", "-")
                sTeil = sTeil.Replace(" ", "")
                Dim aTeile As String() = sTeil.Split("-"c)
                If aTeile.Length > 2 Then
                    If IsNumber(aTeile(0)) And IsNumber(aTeile(1)) And IsNumber(aTeile(2)) Then
                        ' The parts pass through CInt, so this path hands Grad2Dezimalgrad whole
                        ' numbers and a hundredths value of 0.
                        Y = Grad2Dezimalgrad(CInt(aTeile(0)), CInt(aTeile(1)), CInt(aTeile(2)), 0)
                        If Y > 90.0F Then
                            Y = 9999
                        End If
                        ' Southern latitudes become negative.
                        Y = Y * -1
                    End If
                End If
            End If
        End If

        If GradString.Contains("N") Then
            Dim iPosBuchstabe As Integer = GradString.IndexOf("N")
            Dim iPosApost As Integer = GradString.IndexOf("''", iPosBuchstabe)
            If iPosApost > -1 Then
                Dim sTeil As String = GradString.Substring(iPosBuchstabe, iPosApost - iPosBuchstabe)
                sTeil = sTeil.Replace("N", "")
                sTeil = sTeil.Replace("°", "-")
                sTeil = sTeil.Replace("'", "-")
                sTeil = sTeil.Replace(" ", "")
                Dim aTeile As String() = sTeil.Split("-"c)
                If aTeile.Length > 2 Then
                    If IsNumber(aTeile(0)) And IsNumber(aTeile(1)) And IsNumber(aTeile(2)) Then
                        Y = Grad2Dezimalgrad(CInt(aTeile(0)), CInt(aTeile(1)), CInt(aTeile(2)), 0)
                        If Y > 90.0F Then
                            Y = -9999
                        End If
                    End If
                End If
            End If
        End If

        ' W makes the longitude negative in the same way S does for latitude. Both O and E below
        ' are accepted as east markers and leave the value positive.
        If GradString.Contains("W") Then
            Dim iPosBuchstabe As Integer = GradString.IndexOf("W")
            Dim iPosApost As Integer = GradString.IndexOf("''", iPosBuchstabe)
            If iPosApost > -1 Then
                Dim sTeil As String = GradString.Substring(iPosBuchstabe, iPosApost - iPosBuchstabe)
                sTeil = sTeil.Replace("W", "")
                sTeil = sTeil.Replace("°", "-")
                sTeil = sTeil.Replace("'", "-")
                sTeil = sTeil.Replace(" ", "")
                Dim aTeile As String() = sTeil.Split("-"c)
                If aTeile.Length > 2 Then
                    If IsNumber(aTeile(0)) And IsNumber(aTeile(1)) And IsNumber(aTeile(2)) Then
                        X = Grad2Dezimalgrad(CInt(aTeile(0)), CInt(aTeile(1)), CInt(aTeile(2)), 0)
                        If X > 180.0F Then
                            X = 9999
                        End If
                        X = X * -1
                    End If
                End If
            End If
        End If

        If GradString.Contains("O") Then
            Dim iPosBuchstabe As Integer = GradString.IndexOf("O")
            Dim iPosApost As Integer = GradString.IndexOf("''", iPosBuchstabe)
            If iPosApost > -1 Then
                Dim sTeil As String = GradString.Substring(iPosBuchstabe, iPosApost - iPosBuchstabe)
                sTeil = sTeil.Replace("O", "")
                sTeil = sTeil.Replace("°", "-")
                sTeil = sTeil.Replace("'", "-")
                sTeil = sTeil.Replace(" ", "")
                Dim aTeile As String() = sTeil.Split("-"c)
                If aTeile.Length > 2 Then
                    If IsNumber(aTeile(0)) And IsNumber(aTeile(1)) And IsNumber(aTeile(2)) Then
                        X = Grad2Dezimalgrad(CInt(aTeile(0)), CInt(aTeile(1)), CInt(aTeile(2)), 0)
                        If X > 180.0F Then
                            X = -9999
                        End If
                    End If
                End If
            End If
        End If

        If GradString.Contains("E") Then
            Dim iPosBuchstabe As Integer = GradString.IndexOf("E")
            Dim iPosApost As Integer = GradString.IndexOf("''", iPosBuchstabe)
            If iPosApost > -1 Then
                Dim sTeil As String = GradString.Substring(iPosBuchstabe, iPosApost - iPosBuchstabe)
                sTeil = sTeil.Replace("E", "")
                sTeil = sTeil.Replace("°", "-")
                sTeil = sTeil.Replace("'", "-")
                sTeil = sTeil.Replace(" ", "")
                Dim aTeile As String() = sTeil.Split("-"c)
                If aTeile.Length > 2 Then
                    If IsNumber(aTeile(0)) And IsNumber(aTeile(1)) And IsNumber(aTeile(2)) Then
                        X = Grad2Dezimalgrad(CInt(aTeile(0)), CInt(aTeile(1)), CInt(aTeile(2)), 0)
                        If X > 180.0F Then
                            X = -9999
                        End If
                    End If
                End If
            End If
        End If

        ' Both axes must be resolved. The results are rounded to 4 decimals, which is about 11 m
        ' of latitude.
        If Not X = -9999 And Not Y = -9999 Then
            X = System.Math.Round(X, 4)
            Y = System.Math.Round(Y, 4)
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Rechnet einen String, der die geografische Länge oder Breite enthält, in Dezimalgrad um.
    ''' </summary>
    ''' <param name="GradString">String, der die umzuwandelnde Koordinate enthält.</param>
    Public Shared Function GradString2Dezimalgrad(GradString As String) As Double

        Dim Grad As Double = 0
        Dim Minute As Double = 0
        Dim Sekunde As Double = 0
        Dim Hundertstel As Double = 0

        ' Double-apostrophe and double-quote seconds marks are removed before single apostrophes
        ' become separators, so a trailing seconds mark leaves no extra empty part. For example,
        ' 52°30'15.5'' becomes 52|30|15,5 and splits into degree 52, minute 30 and second 15,5.
        GradString = GradString.Trim()
        GradString = GradString.Replace("''", "")
        GradString = GradString.Replace("""", "")
        GradString = GradString.Replace(" ", "")
        GradString = GradString.Replace(".", ",")
        ' Backtick, acute accent, prime and apostrophe all count as minute marks and ° counts as
        ' the degree mark; each of them becomes the | separator.
        GradString = GradString.Replace("`", "|")
        GradString = GradString.Replace("´", "|")
        GradString = GradString.Replace("′", "|")
        GradString = GradString.Replace("'", "|")
        GradString = GradString.Replace("°", "|")
        GradString = GradString.Replace(" ", "")
        ' Blank input returns 0, which cannot be told apart from a real value of 0°.
        If GradString = "" Then
            Return 0
        End If
        Dim aTeile As String() = GradString.Split("|"c)

        If aTeile.Length = 0 Then
            Return 0
        End If
        ' A part that IsNumber rejects stays 0 instead of failing the call. For example, 52°xx'10
        ' gives degree 52, minute 0 and second 10.
        If IsNumber(aTeile(0).Trim()) Then
            Grad = CDbl_DE(aTeile(0).Trim())
        End If
        If aTeile.Length > 1 Then
            If IsNumber(aTeile(1).Trim()) Then
                Minute = CDbl_DE(aTeile(1).Trim())
            End If
        End If
        If aTeile.Length > 2 Then
            If IsNumber(aTeile(2).Trim()) Then
                Sekunde = CDbl_DE(aTeile(2).Trim())
            End If
        End If
        ' A fourth part, produced by another mark after the seconds, is passed as the hundredths
        ' argument.
        If aTeile.Length > 3 Then
            If IsNumber(aTeile(3).Trim()) Then
                Hundertstel = CDbl_DE(aTeile(3).Trim())
            End If
        End If

        Return Grad2Dezimalgrad(Grad, Minute, Sekunde, Hundertstel)

    End Function

    ''' <summary>
    ''' Rechnet ein Geometry-Objekt in einen String zur Kompatibilität mit MapWindow4 um.
    ''' </summary>
    ''' <param name="Geometry">Geometry, die umgerechnet werden soll.</param>
    Public Shared Function Geometry2MapWindow4String(Geometry As Geometry) As String

        Dim oGeometry As Geometry = Nothing
        Dim oLineString As LineString = Nothing
        Dim oPolygon As Polygon = Nothing
        Dim oMultiLineString As MultiLineString = Nothing
        Dim oMultiPolygon As MultiPolygon = Nothing

        ' The specific types are tested before the final Geometry case. That case catches
        ' everything else, including Point, and writes only the first coordinate under type code
        ' 1.
        If TypeOf Geometry Is LineString Then
            oLineString = DirectCast(Geometry, LineString)
        ElseIf TypeOf Geometry Is Polygon Then
            oPolygon = DirectCast(Geometry, Polygon)
        ElseIf TypeOf Geometry Is MultiLineString Then
            oMultiLineString = DirectCast(Geometry, MultiLineString)
        ElseIf TypeOf Geometry Is MultiPolygon Then
            oMultiPolygon = DirectCast(Geometry, MultiPolygon)
        ElseIf TypeOf Geometry Is Geometry Then
            oGeometry = Geometry
        End If


        If Not oGeometry Is Nothing Then
            ' The layout is the type code, then the part start indices, then x|y| pairs; a point
            ' is written as 1;0;x|y|. Numbers are joined with &, so their decimal separator
            ' follows the current culture.
            Return "1;0;" & oGeometry.Coordinate.X & "|" & oGeometry.Coordinate.Y & "|"
        End If
        If Not oLineString Is Nothing Then
            Dim sb = New StringBuilder
            ' A single line is one part that starts at point 0.
            sb.Append("3;0;")
            For Each oPoint In oLineString.Coordinates
                sb.Append(oPoint.X & "|" & oPoint.Y & "|")
            Next
            Return sb.ToString
        End If
        If Not oPolygon Is Nothing Then
            Dim oStartP As Coordinate = Nothing
            Dim oEndP As Coordinate = Nothing
            Dim sb = New StringBuilder
            sb.Append("5;0;")
            For Each oPoint In oPolygon.Coordinates
                If oStartP Is Nothing Then
                    oStartP = oPoint
                End If
                oEndP = oPoint
                sb.Append(oPoint.X & "|" & oPoint.Y & "|")
            Next
            ' When the first and last coordinates differ, the first point is repeated, so
            ' MapWindow4String2Geometry hands a closed ring to CreatePolygon.
            If Not oStartP.X = oEndP.X Or Not oStartP.Y = oEndP.Y Then
                sb.Append(oStartP.X & "|" & oStartP.Y & "|")
            End If
            Return (sb.ToString)
        End If
        If Not oMultiLineString Is Nothing Then
            Dim sb = New StringBuilder
            ' s collects the point index at which each part starts, counted across all parts;
            ' iIndex is read before the part's own points are counted. Two lines of 3 and 2 points
            ' give 3;0;3; followed by five x|y| pairs.
            Dim s As String = "3;"
            Dim iIndex As Integer = 0
            For i As Integer = 0 To oMultiLineString.NumGeometries - 1
                Dim oLine As LineString = DirectCast(oMultiLineString.Geometries(i), LineString)
                s = s & iIndex & ";"
                For Each oPoint In oLine.Coordinates
                    iIndex = iIndex + 1
                    sb.Append(oPoint.X & "|" & oPoint.Y & "|")
                Next
            Next
            Return s & sb.ToString
        End If
        If Not oMultiPolygon Is Nothing Then
            Dim sb = New StringBuilder
            Dim oStartP As Coordinate
            Dim oEndP As Coordinate
            Dim s As String = "5;"
            Dim iIndex As Integer = 0
            For i As Integer = 0 To oMultiPolygon.NumGeometries - 1
                Dim oPolygonTeil As Polygon = DirectCast(oMultiPolygon.Geometries(i), Polygon)
                s = s & iIndex & ";"
                oStartP = Nothing
                oEndP = Nothing
                For Each oPoint In oPolygonTeil.Coordinates
                    iIndex = iIndex + 1
                    If oStartP Is Nothing Then oStartP = oPoint
                    oEndP = oPoint
                    sb.Append(oPoint.X & "|" & oPoint.Y & "|")
                Next
                ' The added closing point is counted as well, so the start index of the next part
                ' still points at that part's first pair.
                If Not oStartP.X = oEndP.X Or Not oStartP.Y = oEndP.Y Then
                    iIndex = iIndex + 1
                    sb.Append(oStartP.X & "|" & oStartP.Y & "|")
                End If
            Next
            Return s & sb.ToString
        End If
        Return ""

    End Function

    ''' <summary>
    ''' Rechnet ein MapWindow4-Geometry-Array in ein Geometry-Objekt um.
    ''' </summary>
    ''' <param name="Geometry">String, der die umzuwandelnde Koordinate enthält.</param>
    Public Shared Function MapWindow4String2Geometry(Geometry As String) As Geometry

        Dim input As String()
        Dim colPartStartPoints As New Collection
        Dim sCoordinates As String = ""
        Dim i As Integer
        Dim iPartCount As Integer = 0
        Dim geomType As Integer
        Dim oPoint As Coordinate = Nothing
        Dim oPoints As List(Of Coordinate)
        Dim oLineString As LineString = Nothing
        Dim poly As Polygon = Nothing
        Dim geom As Geometry = Nothing
        Dim lineStrings() As LineString = Nothing
        Dim polys() As Polygon = Nothing

        Dim oGeometryFactory As clsGeometryFactory = New clsGeometryFactory

        ' Blank input and the marker n.def, matched case-insensitively with spaces ignored, both
        ' return Nothing.
        If Geometry.Trim() = "" Then
            Return Nothing
        ElseIf Geometry.Replace(" ", "").ToLower.Contains("n.def") Then
            Return Nothing
        Else
            ' After the type code, every entry that IsNumber accepts is a part start index. A
            ' non-numeric entry is taken as the coordinate list, and if there are several, the
            ' last one is used.
            input = Geometry.Split(";"c)
            If input.Length < 2 Then
                Return Nothing
            Else
                If Not IsNumber(input(0)) Then
                    Return Nothing
                Else
                    geomType = CInt(input(0))
                    For i = 1 To input.Length - 1
                        If IsNumber(input(i)) Then
                            colPartStartPoints.Add(CInt(input(i)))
                            iPartCount = iPartCount + 1
                        Else
                            sCoordinates = input(i)
                        End If
                    Next
                    If iPartCount = 0 Then
                        Return Nothing
                    Else
                        ' Arrays for the parts are sized only for line and polygon codes, because
                        ' only those codes assemble a multi-geometry.
                        Select Case geomType
                            Case 3
                                Array.Resize(lineStrings, iPartCount)
                            Case 5
                                Array.Resize(polys, iPartCount)
                        End Select

                        ' Trimming the outer pipes removes the empty entry a trailing | would
                        ' create; the end index of the last part depends on there being no such
                        ' entry.
                        sCoordinates = sCoordinates.Trim("|"c)
                        sCoordinates = sCoordinates.Replace(".", ",")
                        input = sCoordinates.Split("|"c)

                        ' Collection is 1-based, so part i is read from colPartStartPoints(i).
                        For i = 1 To colPartStartPoints.Count
                            oPoints = New List(Of Coordinate)
                            ' Each point takes two entries, so point n starts at entry 2n. For
                            ' 3;0;3;1|1|2|2|3|3|4|4|5|5| the first part reads entries 0 to 4
                            ' (three points) and the second reads entries 6 to 8 (two points).
                            Dim startPointIndex As Integer = CInt(colPartStartPoints(i)) * 2
                            Dim endPointIndex As Integer

                            If i <> colPartStartPoints.Count Then
                                ' The end is the x entry of the last point before the next part's
                                ' start.
                                endPointIndex = (CInt(colPartStartPoints(i + 1)) * 2) - 2
                            Else
                                endPointIndex = input.Length - 2
                            End If

                            For iPoint As Integer = startPointIndex To endPointIndex Step 2
                                oPoint = New Coordinate(CDbl_DE(input(iPoint)), CDbl_DE(input(iPoint + 1)))
                                oPoints.Add(oPoint)
                            Next
                            Select Case geomType
                                ' For type 1 the point is built from the last coordinate read in
                                ' the part.
                                Case 1
                                    geom = oGeometryFactory.Factory.CreatePoint(oPoint)
                                Case 3
                                    oLineString = oGeometryFactory.Factory.CreateLineString(oPoints.ToArray)
                                    lineStrings(i - 1) = oLineString
                                Case 5
                                    poly = oGeometryFactory.Factory.CreatePolygon(oPoints.ToArray)
                                    polys(i - 1) = poly
                            End Select
                        Next
                        ' A single part returns the plain geometry and several parts return a
                        ' multi-geometry. Type 1, or any other code, with several parts matches no
                        ' case here and reaches the final Nothing.
                        If iPartCount = 1 Then
                            Select Case geomType
                                Case 1
                                    Return geom
                                Case 3
                                    Return oLineString
                                Case 5
                                    Return poly
                                Case Else
                                    Return Nothing
                            End Select
                        Else
                            Select Case geomType
                                Case 3
                                    Return oGeometryFactory.Factory.CreateMultiLineString(lineStrings)
                                Case 5
                                    Return oGeometryFactory.Factory.CreateMultiPolygon(polys)
                            End Select
                        End If
                    End If
                End If
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Ermittelt den Index des Punktes eines Geometry-Objekts, welches sich am dichtesten am übergebenen Point befindet.
    ''' </summary>
    ''' <param name="oGeo">Geometry, zu dem der Index ermittelt werden soll.</param>
    ''' <param name="oPoint">Point, zu dem der Index ermittelt werden soll.</param>
    Public Shared Function GetClosestPointIndex(oGeo As Geometry, oPoint As Point) As Integer

        Dim MinDist As Double = 0
        Dim ActDistGeom As Double
        Dim oFoundIndex As Integer = -1
        Dim oGeometryFactory As clsGeometryFactory = New clsGeometryFactory

        ' Nothing returns -1, and so does a geometry without points, because the loop never runs.
        If oGeo Is Nothing Then
            Return -1
        End If

        ' Each vertex becomes a point geometry measured against oPoint. The -1 test lets the first
        ' vertex seed MinDist, and the strict < keeps the earliest index on ties. Vertices (0,0),
        ' (3,0) and (1,0) measured against (2,0) give distances 2, 1 and 1, so the result is 1.
        For i As Integer = 0 To oGeo.NumPoints - 1
            Dim oGeom As Geometry = oGeometryFactory.Factory.CreatePoint(New Coordinate(oGeo.Coordinates(i).X, oGeo.Coordinates(i).Y))
            ActDistGeom = oGeom.Distance(oPoint)
            If ((oFoundIndex = -1) Or (ActDistGeom < MinDist)) Then
                MinDist = ActDistGeom
                oFoundIndex = i
            End If
        Next
        Return oFoundIndex
    End Function

#Region " Hilfsfunktionen für Umrechnungen "

    ''' <summary>
    ''' Serializes the geometry as WKB encoded in Base64, and Nothing gives an empty string;
    ''' StringToGeometry reverses this.
    ''' </summary>
    Public Shared Function GeometryToString(Geometry As Geometry) As String
        If Geometry Is Nothing Then Return ""
        Return Convert.ToBase64String(Geometry.AsBinary())
    End Function

    ''' <summary>
    ''' Blank input returns Nothing. Text that is not valid Base64 makes Convert.FromBase64String
    ''' throw, and that exception is not caught here.
    ''' </summary>
    Public Shared Function StringToGeometry(GeometryString As String) As Geometry
        If GeometryString.Trim = "" Then Return Nothing
        Dim bytes() As Byte = Convert.FromBase64String(GeometryString)
        If bytes Is Nothing Then Return Nothing
        Dim Result As Geometry = BinaryToGeometry(bytes)
        If Result Is Nothing Then Return Nothing

        ' Invalid polygons and multipolygons are rebuilt with Buffer(0); invalid geometries of any
        ' other type are returned unchanged.
        If Result.IsValid = False Then
            Select Case Result.OgcGeometryType
                Case OgcGeometryType.MultiPolygon, OgcGeometryType.Polygon
                    Result = Result.Buffer(0)
            End Select
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Decodes WKB bytes. It returns Nothing for null, empty or unreadable input, and also for
    ''' results that are empty or not of an accepted type.
    ''' </summary>
    Public Shared Function BinaryToGeometry(Bytes() As Byte) As Geometry
        If Bytes Is Nothing Then Return Nothing
        If Bytes.Length = 0 Then Return Nothing

        Dim GeometryResult As Geometry

        Dim MemoryStream As New MemoryStream
        MemoryStream.Write(Bytes, 0, Bytes.Length)
        ' The stream is rewound after writing; without this the reader would start at the end of
        ' the stream and find no data.
        MemoryStream.Position = 0

        Dim GeometryFeatureObject As Vektorobjekt
        ' Any read error is turned into a Nothing result instead of an exception.
        Try
            Dim binReader As New NetTopologySuite.IO.WKBReader
            GeometryFeatureObject = New Vektorobjekt(binReader.Read(MemoryStream))
        Catch ex As Exception
            Return Nothing
        End Try
        If GeometryFeatureObject Is Nothing Then Return Nothing
        If GeometryFeatureObject.Geometrie Is Nothing Then Return Nothing
        ' Each category keeps only its matching geometry types. On a mismatch TryCast gives
        ' Nothing, and the check after the Select turns that into a Nothing result.
        Select Case Vektorsatz.ArtVon(GeometryFeatureObject.Geometrie)
            Case Geometrieart.Linie
                If TypeOf GeometryFeatureObject.Geometrie Is MultiLineString Then
                    GeometryResult = TryCast(GeometryFeatureObject.Geometrie, MultiLineString)
                Else
                    GeometryResult = TryCast(GeometryFeatureObject.Geometrie, LineString)
                End If
            Case Geometrieart.Mehrpunkt
                GeometryResult = TryCast(GeometryFeatureObject.Geometrie, MultiPoint)
            Case Geometrieart.Punkt
                GeometryResult = GeometryFeatureObject.Geometrie
            Case Geometrieart.Flaeche
                If TypeOf GeometryFeatureObject.Geometrie Is MultiPolygon Then
                    GeometryResult = TryCast(GeometryFeatureObject.Geometrie, MultiPolygon)
                Else
                    GeometryResult = TryCast(GeometryFeatureObject.Geometrie, Polygon)
                End If
            Case Else
                GeometryResult = Nothing
        End Select
        If GeometryResult Is Nothing Then Return Nothing
        If GeometryResult.IsEmpty Then Return Nothing

        ' Buffer(0) rebuilds an invalid polygon from its area. If nothing is left after that, the
        ' function returns Nothing.
        If GeometryResult.IsValid = False Then
            Select Case GeometryResult.OgcGeometryType
                Case OgcGeometryType.MultiPolygon, OgcGeometryType.Polygon
                    GeometryResult = GeometryResult.Buffer(0)
                    If GeometryResult Is Nothing Then Return Nothing
                    If GeometryResult.IsEmpty Then Return Nothing
            End Select
        End If

        Return GeometryResult
    End Function

#End Region

End Class
