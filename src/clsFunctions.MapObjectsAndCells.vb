Imports NORNERIO.Standard.BaseClasses
Imports NORNERIO.Standard.WebTile
Imports NORNERIO.Standard.WebTile.Geometrie
Imports NORNERIO.Standard.WebTile.Steuerung
Imports NetTopologySuite.Geometries

Partial Public Class clsFunctions

    ''' <summary>
    ''' Turns map points into NetTopologySuite coordinates, the reverse of AlsPunkte: longitude goes
    ''' to X and latitude to Y.
    ''' </summary>
    Private Shared Function AlsKoordinaten(ByVal Punkte As List(Of PunktLatLng)) As Coordinate()

        Dim oPoints As List(Of Coordinate) = Punkte.Select(Function(e) New Coordinate(e.Lng, e.Lat)).ToList

        ' A list of three or more points whose last point differs from the first in 2D gets the
        ' first point appended, so the array forms a closed ring. Lists of one or two points stay
        ' open.
        If oPoints.Count > 2 AndAlso Not oPoints(0).Equals2D(oPoints(oPoints.Count - 1)) Then
            oPoints.Add(oPoints(0))
        End If

        Return oPoints.ToArray
    End Function

    ''' <summary>
    ''' Converts a geometry into a map object. Polygons become a Vieleck, lines a Linienzug and
    ''' points a Markierung, each carrying Tag. Name becomes the polygon or line name, or the
    ''' point's label. Multi types are tried before single ones, and any other type, such as a
    ''' multipoint, gives Nothing.
    ''' </summary>
    Public Function GeometryToMapObject(ByVal Geometry As Object, Optional ByVal Tag As Object = Nothing, Optional Name As String = "") As Object

        If Geometry Is Nothing Then Return Nothing

        Dim oMultiPolygon As MultiPolygon
        Dim oPolygon As Polygon
        Dim oMultiLine As MultiLineString
        Dim oLine As LineString = Nothing
        Dim oPoint As Point = Nothing

        oMultiPolygon = TryCast(Geometry, MultiPolygon)
        If oMultiPolygon IsNot Nothing Then
            ' Only the first polygon of a multipolygon is drawn and the others are dropped. An
            ' empty multipolygon gives Nothing. Tag is also written into that polygon's UserData,
            ' so the input geometry is changed.
            If oMultiPolygon.NumGeometries = 0 Then Return Nothing
            oPolygon = oMultiPolygon.Geometries(0)
            oPolygon.UserData = Tag
            Return AlsVieleck(oPolygon, Tag, Name)
        End If

        oPolygon = TryCast(Geometry, Polygon)
        If oPolygon IsNot Nothing Then Return AlsVieleck(oPolygon, Tag, Name)

        oMultiLine = TryCast(Geometry, MultiLineString)
        If oMultiLine IsNot Nothing Then
            If oMultiLine.NumGeometries = 0 Then Return Nothing
            ' As with multipolygons, only the first line of a multi line is converted.
            Return AlsLinienzug(oMultiLine.Geometries(0), Tag, Name)
        End If

        oLine = TryCast(Geometry, LineString)
        If oLine IsNot Nothing Then Return AlsLinienzug(oLine, Tag, Name)

        oPoint = TryCast(Geometry, Point)
        If oPoint IsNot Nothing Then
            ' PunktLatLng takes latitude first, so the point's Y comes first and its X second.
            Return New Markierung(New PunktLatLng(oPoint.Y, oPoint.X), Nadelart.Keine) With {.HinweisZeigen = HinweisArt.OhneRahmen, .Hinweis = Name, .NimmtTreffer = True, .Tag = Tag}
        End If

        Return Nothing

    End Function

    Private Shared Function AlsVieleck(ByVal oPolygon As Polygon, ByVal Tag As Object, Name As String) As Vieleck

        ' Holes are added after the outer ring, in the polygon's own order. Rings keep their
        ' closing point, because AlsPunkte copies coordinates one to one.
        Dim Ergebnis As New Vieleck(AlsPunkte(oPolygon.ExteriorRing.Coordinates), Name)

        For i = 0 To oPolygon.Holes.Length - 1
            Ergebnis.Loecher.Add(AlsPunkte(oPolygon.Holes(i).Coordinates))
        Next

        Ergebnis.Tag = Tag

        Return Ergebnis

    End Function

    Private Shared Function AlsLinienzug(ByVal oLine As LineString, ByVal Tag As Object, Name As String) As Linienzug

        Dim Ergebnis As New Linienzug(AlsPunkte(oLine.Coordinates), Name)
        Ergebnis.Tag = Tag

        Return Ergebnis

    End Function

    Private Shared Function AlsPunkte(ByVal Koordinaten As Coordinate()) As List(Of PunktLatLng)
        ' Each coordinate becomes a point with Y as latitude and X as longitude. Z values are
        ' dropped.
        Return Koordinaten.Select(Function(e) New PunktLatLng(e.Y, e.X)).ToList
    End Function

    ''' <summary>
    ''' Lines become polygons through LineStringToPolygon, one per part for a multi line, gathered
    ''' in a multipolygon from Factory. Polygons and multipolygons are returned as they are, and
    ''' every other type gives Nothing.
    ''' </summary>
    Public Function GeometryToPolygon(Geometry As NetTopologySuite.Geometries.Geometry) As NetTopologySuite.Geometries.Geometry

        Dim oLine As LineString = Nothing
        Dim oMLine As MultiLineString = Nothing
        Dim Polygons() As Polygon = Nothing

        If TypeOf Geometry Is MultiLineString Then
            oMLine = Geometry
            ' ReDim on the still empty array gives it one slot per part. An empty multi line gives
            ' an empty array.
            ReDim Preserve Polygons(oMLine.Count - 1)
            For i = 0 To oMLine.Count - 1
                oLine = oMLine(i)
                Polygons(i) = LineStringToPolygon(oLine)
            Next
            Return Factory.CreateMultiPolygon(Polygons)
        ElseIf TypeOf Geometry Is LineString Then
            oLine = Geometry
            Return LineStringToPolygon(oLine)
        ElseIf TypeOf Geometry Is Polygon Then
            Return Geometry
        ElseIf TypeOf Geometry Is MultiPolygon Then
            Return Geometry
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Lists the codes of all LAEA1 cells that cover a bounding box given in the system of PROJ4.
    ''' Each of the four corners is projected to EPSG 3035 and mapped to a cell. The smallest and
    ''' largest east and north indexes over all corners span the block of cells that is returned. A
    ''' failed projection at any corner gives an empty list.
    ''' </summary>
    Public Function GetLAEA1CellCodes(ByVal xMin As Double, ByVal yMin As Double, ByVal xMax As Double, ByVal yMax As Double, ByVal PROJ4 As String) As List(Of Integer)

        Dim oEPSG As Integer = 0
        Dim Ergebnis As New List(Of Integer)
        Dim eMin As Integer = 0
        Dim eMax As Integer = 0
        Dim nMax As Integer = 0
        Dim nMin As Integer = 0
        Dim LAEACode As Integer = 0
        Dim e As Integer = 0
        Dim n As Integer = 0

        oEPSG = CoordSys.GetEPSGFromProj4String(PROJ4)
        '1. Eckpunkt
        Dim x As Double = xMin
        Dim y As Double = yMin
        ' Projection is skipped when the input already is EPSG 3035. Otherwise x and y are
        ' overwritten with the projected values.
        If oEPSG <> 3035 AndAlso Not Proj.ProjectPointUngerundet(x, y, oEPSG, 3035) Then Return Ergebnis
        LAEACode = clsRasterFunctions.GetLAEA1Num(x, y)

        ' A corner with no cell code (0) is replaced by the grid edge in its direction. This
        ' lower-left corner uses 1 for both indexes, and the upper-right corner uses 9999 for
        ' both. Such an extreme usually pushes the block past the size limit below, so the list
        ' comes back empty.
        If LAEACode = 0 Then
            e = 1
            n = 1
        Else
            ' A code is a leading 1, four east digits and four north digits, as built below.
            ' Example: 143213210 gives east "4321" and north "3210", which become Integers on
            ' assignment.
            e = LAEACode.ToString.Substring(1, 4)
            n = LAEACode.ToString.Substring(5)
        End If

        eMin = e
        eMax = e
        nMin = n
        nMax = n

        '2. Eckpunkt
        x = xMin
        y = yMax
        If oEPSG <> 3035 AndAlso Not Proj.ProjectPointUngerundet(x, y, oEPSG, 3035) Then Return Ergebnis
        LAEACode = clsRasterFunctions.GetLAEA1Num(x, y)

        If LAEACode = 0 Then
            e = 1
            n = 9999
        Else
            e = LAEACode.ToString.Substring(1, 4)
            n = LAEACode.ToString.Substring(5)
        End If

        ' Each further corner can only widen the range, so a box that is rotated or skewed after
        ' projection is still fully covered.
        If e < eMin Then eMin = e
        If n < nMin Then nMin = n
        If e > eMax Then eMax = e
        If n > nMax Then nMax = n

        '3. Eckpunkt
        x = xMax
        y = yMax
        If oEPSG <> 3035 AndAlso Not Proj.ProjectPointUngerundet(x, y, oEPSG, 3035) Then Return Ergebnis

        LAEACode = clsRasterFunctions.GetLAEA1Num(x, y)


        If LAEACode = 0 Then
            e = 9999
            n = 9999
        Else
            e = LAEACode.ToString.Substring(1, 4)
            n = LAEACode.ToString.Substring(5)
        End If

        If e < eMin Then eMin = e
        If n < nMin Then nMin = n
        If e > eMax Then eMax = e
        If n > nMax Then nMax = n


        '4. Eckpunkt
        x = xMax
        y = yMin
        If oEPSG <> 3035 AndAlso Not Proj.ProjectPointUngerundet(x, y, oEPSG, 3035) Then Return Ergebnis
        LAEACode = clsRasterFunctions.GetLAEA1Num(x, y)

        If LAEACode = 0 Then
            e = 9999
            n = 1
        Else
            e = LAEACode.ToString.Substring(1, 4)
            n = LAEACode.ToString.Substring(5)
        End If

        If e < eMin Then eMin = e
        If n < nMin Then nMin = n
        If e > eMax Then eMax = e
        If n > nMax Then nMax = n

        ' The limit is on the product of the spans, not on the cell count. Spans of 2 and 3 give
        ' 6, while 3 × 4 = 12 cells are produced.
        If ((eMax - eMin) * (nMax - nMin)) > 3000 Then
            Return Ergebnis
        End If


        For iEast = eMin To eMax
            For iNorth = nMin To nMax
                ' Rebuilds the code format read above. East 4321 and north 3210 give 100000000 +
                ' 43210000 + 3210 = 143213210.
                Ergebnis.Add(100000000 + iEast * 10000 + iNorth)
            Next
        Next

        Return Ergebnis

    End Function

    ''' <summary>
    ''' Works like GetLAEA1CellCodes, but on the LAEA10 grid. Its codes hold three digits each for
    ''' east and north, and 999 is the far edge.
    ''' </summary>
    Public Function GetLAEA10CellCodes(ByVal xMin As Double, ByVal yMin As Double, ByVal xMax As Double, ByVal yMax As Double, ByVal PROJ4 As String) As List(Of Integer)

        Dim oEPSG As Integer = 0
        Dim Ergebnis As New List(Of Integer)
        Dim eMin As Integer = 0
        Dim eMax As Integer = 0
        Dim nMax As Integer = 0
        Dim nMin As Integer = 0
        Dim LAEACode As Integer = 0
        Dim e As Integer = 0
        Dim n As Integer = 0

        oEPSG = CoordSys.GetEPSGFromProj4String(PROJ4)
        '1. Eckpunkt
        Dim x As Double = xMin
        Dim y As Double = yMin
        If oEPSG <> 3035 AndAlso Not Proj.ProjectPointUngerundet(x, y, oEPSG, 3035) Then Return Ergebnis
        LAEACode = clsRasterFunctions.GetLAEA10Num(x, y)

        If LAEACode = 0 Then
            e = 1
            n = 1
        Else
            ' A code is 1, 0, three east digits and three north digits, so east starts at index 2.
            ' Example: 10432321 gives east 432 and north 321.
            e = LAEACode.ToString.Substring(2, 3)
            n = LAEACode.ToString.Substring(5)
        End If

        eMin = e
        eMax = e
        nMin = n
        nMax = n

        '2. Eckpunkt
        x = xMin
        y = yMax
        If oEPSG <> 3035 AndAlso Not Proj.ProjectPointUngerundet(x, y, oEPSG, 3035) Then Return Ergebnis
        LAEACode = clsRasterFunctions.GetLAEA10Num(x, y)

        If LAEACode = 0 Then
            e = 1
            n = 999
        Else
            e = LAEACode.ToString.Substring(2, 3)
            n = LAEACode.ToString.Substring(5)
        End If

        If e < eMin Then eMin = e
        If n < nMin Then nMin = n
        If e > eMax Then eMax = e
        If n > nMax Then nMax = n

        '3. Eckpunkt
        x = xMax
        y = yMax
        If oEPSG <> 3035 AndAlso Not Proj.ProjectPointUngerundet(x, y, oEPSG, 3035) Then Return Ergebnis

        LAEACode = clsRasterFunctions.GetLAEA10Num(x, y)


        If LAEACode = 0 Then
            e = 999
            n = 999
        Else
            e = LAEACode.ToString.Substring(2, 3)
            n = LAEACode.ToString.Substring(5)
        End If

        If e < eMin Then eMin = e
        If n < nMin Then nMin = n
        If e > eMax Then eMax = e
        If n > nMax Then nMax = n


        '4. Eckpunkt
        x = xMax
        y = yMin
        If oEPSG <> 3035 AndAlso Not Proj.ProjectPointUngerundet(x, y, oEPSG, 3035) Then Return Ergebnis

        LAEACode = clsRasterFunctions.GetLAEA10Num(x, y)

        If LAEACode = 0 Then
            e = 999
            n = 1
        Else
            e = LAEACode.ToString.Substring(2, 3)
            n = LAEACode.ToString.Substring(5)
        End If

        If e < eMin Then eMin = e
        If n < nMin Then nMin = n
        If e > eMax Then eMax = e
        If n > nMax Then nMax = n

        If ((eMax - eMin) * (nMax - nMin)) > 3000 Then
            Return Ergebnis
        End If


        For iEast = eMin To eMax
            For iNorth = nMin To nMax
                ' Example: east 432 and north 321 give 10000000 + 432000 + 321 = 10432321.
                Ergebnis.Add(10000000 + iEast * 1000 + iNorth)
            Next
        Next

        Return Ergebnis

    End Function


    ''' <summary>
    ''' Lists the TK25 sheet numbers covering a bounding box, using the same four-corner method as
    ''' the LAEA methods. Here the box is projected into the TK25 system, north is the row and east
    ''' is the column. Rows grow southward, so the lower corners fall back to row 88 and the upper
    ''' ones to row 9. Columns fall back to 1 on the west and 56 on the east.
    ''' </summary>
    Public Function GetTK25Nums(ByVal xMin As Double, ByVal yMin As Double, ByVal xMax As Double, ByVal yMax As Double, ByVal PROJ4 As String) As List(Of Integer)

        Dim oEPSG As Integer = 0
        Dim Ergebnis As New List(Of Integer)
        Dim eMin As Integer = 0
        Dim eMax As Integer = 0
        Dim nMax As Integer = 0
        Dim nMin As Integer = 0
        Dim TK25Code As Integer = 0
        Dim e As Integer = 0
        Dim n As Integer = 0

        oEPSG = CoordSys.GetEPSGFromProj4String(PROJ4)
        '1. Eckpunkt
        Dim x As Double = xMin
        Dim y As Double = yMin
        If oEPSG <> clsCoordinateSystems.EPSG_TK25 AndAlso Not Proj.ProjectPoint(x, y, oEPSG, clsCoordinateSystems.EPSG_TK25) Then Return Ergebnis

        TK25Code = clsRasterFunctions.GetTK25Num(x, y)

        If TK25Code = 0 Then
            n = 88
            e = 1
        ElseIf TK25Code < 1000 Then
            n = TK25Code.ToString.Substring(0, 1)
            e = TK25Code.ToString.Substring(1)
        Else
            n = TK25Code.ToString.Substring(0, 2)
            e = TK25Code.ToString.Substring(2)
        End If

        eMin = e
        eMax = e
        nMin = n
        nMax = n

        '2. Eckpunkt
        x = xMin
        y = yMax
        If oEPSG <> clsCoordinateSystems.EPSG_TK25 AndAlso Not Proj.ProjectPoint(x, y, oEPSG, clsCoordinateSystems.EPSG_TK25) Then Return Ergebnis


        TK25Code = clsRasterFunctions.GetTK25Num(x, y)

        If TK25Code = 0 Then
            n = 9
            e = 1
        ElseIf TK25Code < 1000 Then
            n = TK25Code.ToString.Substring(0, 1)
            e = TK25Code.ToString.Substring(1)
        Else
            n = TK25Code.ToString.Substring(0, 2)
            e = TK25Code.ToString.Substring(2)
        End If

        If e < eMin Then eMin = e
        If n < nMin Then nMin = n
        If e > eMax Then eMax = e
        If n > nMax Then nMax = n


        '3. Eckpunkt
        x = xMax
        y = yMax
        If oEPSG <> clsCoordinateSystems.EPSG_TK25 AndAlso Not Proj.ProjectPoint(x, y, oEPSG, clsCoordinateSystems.EPSG_TK25) Then Return Ergebnis


        TK25Code = clsRasterFunctions.GetTK25Num(x, y)

        If TK25Code = 0 Then
            n = 9
            e = 56
        ElseIf TK25Code < 1000 Then
            n = TK25Code.ToString.Substring(0, 1)
            e = TK25Code.ToString.Substring(1)
        Else
            n = TK25Code.ToString.Substring(0, 2)
            e = TK25Code.ToString.Substring(2)
        End If

        If e < eMin Then eMin = e
        If n < nMin Then nMin = n
        If e > eMax Then eMax = e
        If n > nMax Then nMax = n

        '4. Eckpunkt
        x = xMax
        y = yMin
        If oEPSG <> clsCoordinateSystems.EPSG_TK25 AndAlso Not Proj.ProjectPoint(x, y, oEPSG, clsCoordinateSystems.EPSG_TK25) Then Return Ergebnis
        TK25Code = clsRasterFunctions.GetTK25Num(x, y)

        If TK25Code = 0 Then
            n = 88
            e = 56
        ElseIf TK25Code < 1000 Then
            n = TK25Code.ToString.Substring(0, 1)
            e = TK25Code.ToString.Substring(1)
        Else
            n = TK25Code.ToString.Substring(0, 2)
            e = TK25Code.ToString.Substring(2)
        End If

        If e < eMin Then eMin = e
        If n < nMin Then nMin = n
        If e > eMax Then eMax = e
        If n > nMax Then nMax = n

        ' Here the span product may reach 2000 before the box is rejected with an empty list.
        If ((eMax - eMin) * (nMax - nMin)) > 2000 Then
            Return Ergebnis
        End If

        For iEast = eMin To eMax
            For iNorth = nMin To nMax
                ' Example: row 34 and column 25 give 3425.
                Ergebnis.Add(iNorth * 100 + iEast)
            Next iNorth
        Next

        Return Ergebnis

    End Function

    ''' <summary>
    ''' Turns each LAEA1 cell code of the box into a raster item through GetLAEA1Item. Codes for
    ''' which no item is returned are skipped, and the list keeps the east-then-north order of the
    ''' codes.
    ''' </summary>
    Public Function GetLAEA1Items(ByVal xMin As Double, ByVal yMin As Double, ByVal xMax As Double, ByVal yMax As Double, ByVal PROJ4 As String) As List(Of clsRasterItem)

        GetLAEA1Items = New List(Of clsRasterItem)

        Dim oItems As List(Of Integer) = GetLAEA1CellCodes(xMin, yMin, xMax, yMax, PROJ4)
        Dim oItem As clsRasterItem

        For Each i In oItems
            oItem = GetLAEA1Item(i)
            If Not oItem Is Nothing Then GetLAEA1Items.Add(oItem)
        Next

    End Function

    ''' <summary>
    ''' Same as GetLAEA1Items, but for the LAEA10 grid.
    ''' </summary>
    Public Function GetLAEA10Items(ByVal xMin As Double, ByVal yMin As Double, ByVal xMax As Double, ByVal yMax As Double, ByVal PROJ4 As String) As List(Of clsRasterItem)

        GetLAEA10Items = New List(Of clsRasterItem)

        Dim oItems As List(Of Integer) = GetLAEA10CellCodes(xMin, yMin, xMax, yMax, PROJ4)
        Dim oItem As clsRasterItem

        For Each i In oItems
            oItem = GetLAEA10Item(i)
            If Not oItem Is Nothing Then GetLAEA10Items.Add(oItem)
        Next

    End Function


    ''' <summary>
    ''' Same pattern for TK25 sheets, using the sheet-number overload of GetTK25Item.
    ''' </summary>
    Public Function GetTK25Items(ByVal xMin As Double, ByVal yMin As Double, ByVal xMax As Double, ByVal yMax As Double, ByVal PROJ4 As String) As List(Of clsRasterItem)

        GetTK25Items = New List(Of clsRasterItem)

        Dim oTKs As List(Of Integer) = GetTK25Nums(xMin, yMin, xMax, yMax, PROJ4)
        Dim oItem As clsRasterItem

        For Each iTK25 In oTKs
            oItem = GetTK25Item(iTK25)
            If Not oItem Is Nothing Then GetTK25Items.Add(oItem)
        Next

    End Function

    ''' <summary>
    ''' Finds the TK25 sheet that holds a single point given in the system of PROJ4. X and Y are
    ''' ByVal, so the projection, which writes into them, leaves the caller's values unchanged. A
    ''' failed projection or a number outside the sheet range gives Nothing.
    ''' </summary>
    Public Function GetTK25Item(ByVal X As Double, ByVal Y As Double, ByVal PROJ4 As String) As clsRasterItem

        Dim oEPSG As Integer = 0
        Dim TK25Code As Integer = 0
        Dim oTK25 As clsRasterItem

        oEPSG = CoordSys.GetEPSGFromProj4String(PROJ4)
        If oEPSG <> clsCoordinateSystems.EPSG_TK25 AndAlso Not Proj.ProjectPoint(X, Y, oEPSG, clsCoordinateSystems.EPSG_TK25) Then Return Nothing

        TK25Code = clsRasterFunctions.GetTK25Num(X, Y)
        oTK25 = GetTK25Item(TK25Code)
        If oTK25 Is Nothing Then
            GetTK25Item = Nothing
        Else
            oTK25.CheckRaster()
            GetTK25Item = oTK25
        End If


    End Function

    ''' <summary>
    ''' Builds a raster item for a sheet number, with its four corners in degrees. Numbers outside
    ''' 100 to 9999 give Nothing, and so do numbers whose digits do not form numbers.
    ''' </summary>
    Public Function GetTK25Item(ByVal TK25 As Integer) As clsRasterItem

        'Liegt die Kachel im sinnvollen Bereich
        If TK25 < 100 Or TK25 > 9999 Then Return Nothing

        Dim Item As clsRasterItem = Nothing
        ' Sheets are 10 minutes wide and 0.1 degrees high. X0 is the western edge of column 1, at
        ' 5°50', and Y0 is the northern edge of row 9, at 55.1.
        Const X0 As Double = 5 + (50 / 60)
        Const Y0 As Double = 55.1
        Dim x As String
        Dim y As String

        ' _Data is created on first use and kept for later calls.
        If _Data Is Nothing Then _Data = New clsData
        Item = New clsRasterItem

        With Item
            .PROJ4 = clsCoordinateSystems.Proj4_TK25
            .Name = _Data.GetTK25Name(TK25)
            .RasterSystemGUID = "C68DBA3A-5072-4818-82C0-570591084306"
            .RasterSystemName = "TK 25 Deutschland"
            .Value = TK25.ToString

            ' Right and Left work on the number's text. The last two digits are the column and the
            ' rest is the row.
            x = Microsoft.VisualBasic.Right(TK25, 2)

            If TK25.ToString.Length = 4 Then
                y = Microsoft.VisualBasic.Left(TK25, 2)
            Else
                y = Microsoft.VisualBasic.Left(TK25, 1)
            End If

            If Not clsGlobalFunctions.IsNumber(x) Or Not clsGlobalFunctions.IsNumber(y) Then Return Nothing

            ' Corner 1 is north-west, 2 north-east, 3 south-east and 4 south-west. Example: 3425
            ' spans 9.8333 to 10.0 east and 52.5 to 52.6 north.
            .X1 = X0 + (CInt(x) - 1) * (10 / 60)
            .X2 = X0 + CInt(x) * (10 / 60)
            .X3 = X0 + CInt(x) * (10 / 60)
            .X4 = X0 + (CInt(x) - 1) * (10 / 60)
            .Y1 = Y0 - (CInt(y) - 9) * 0.1
            .Y2 = Y0 - (CInt(y) - 9) * 0.1
            .Y3 = Y0 - (CInt(y) - 8) * 0.1
            .Y4 = Y0 - (CInt(y) - 8) * 0.1


        End With

        Item.CheckRaster()

        Return Item

    End Function

    ''' <summary>
    ''' Mirror of GeometryToPolygon. Polygons become lines through PolygonToLineString, and a
    ''' multipolygon gives one line per part in a multi line. Lines are returned as they are, and
    ''' any other type gives Nothing.
    ''' </summary>
    Public Function GeometryToLine(ByVal Geometry As NetTopologySuite.Geometries.Geometry) As NetTopologySuite.Geometries.Geometry

        Dim oPolygon As Polygon = Nothing
        Dim oMPolygon As MultiPolygon = Nothing
        Dim oLines() As LineString = Nothing

        If TypeOf Geometry Is MultiPolygon Then
            oMPolygon = Geometry
            ReDim Preserve oLines(oMPolygon.Count - 1)
            For i = 0 To oMPolygon.Count - 1
                oPolygon = oMPolygon(i)
                oLines(i) = PolygonToLineString(oPolygon)
            Next
            Return Factory.CreateMultiLineString(oLines)
        ElseIf TypeOf Geometry Is Polygon Then
            oPolygon = Geometry
            Return PolygonToLineString(oPolygon)
        ElseIf TypeOf Geometry Is MultiLineString Then
            Return Geometry
        ElseIf TypeOf Geometry Is LineString Then
            Return Geometry
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Builds all codes of RasterLength digits, where each digit runs from 1 to 4. Example: 2 gives
    ''' 16 codes, 11, 12 and so on up to 44. A length of zero or less gives an empty list.
    ''' </summary>
    Public Function GetAllRasterValues(ByVal RasterLength As Integer) As List(Of Integer)

        Dim oList As New List(Of Integer)

        Try

            For i = 1 To RasterLength
                AddRasterStepValues(oList)
            Next

            GetAllRasterValues = oList

        Catch ex As Exception
            ' An exception in a step returns the list as it stands. From ten steps on, codes above
            ' 2147483647, such as 2211111111, no longer fit in an Integer, so the conversion fails
            ' partway. The list then holds only part of that step, because it was cleared first.
            GetAllRasterValues = oList
        End Try

    End Function

    ''' <summary>
    ''' Adds one digit to every code. An empty list is seeded with 1 to 4 instead. Otherwise the
    ''' codes are copied aside, the list is cleared and each old code is replaced in place by four
    ''' new ones. This keeps the order sorted: 1, 2 become 11, 12, 13, 14, 21 and so on.
    ''' </summary>
    Private Sub AddRasterStepValues(ByRef oItems As List(Of Integer))

        Dim oTempList As New List(Of Integer)

        If oItems.Count = 0 Then
            oItems.Add(1)
            oItems.Add(2)
            oItems.Add(3)
            oItems.Add(4)
            Exit Sub
        End If

        For Each item In oItems
            oTempList.Add(item)
        Next

        oItems.Clear()

        For Each item In oTempList
            ' The text with the appended digit is converted back to an Integer on Add.
            oItems.Add(item.ToString & "1")
            oItems.Add(item.ToString & "2")
            oItems.Add(item.ToString & "3")
            oItems.Add(item.ToString & "4")
        Next

    End Sub

End Class
