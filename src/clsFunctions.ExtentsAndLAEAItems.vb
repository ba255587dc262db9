Imports System.Drawing.Drawing2D

Imports NORNERIO.Standard.BaseClasses
Imports NORNERIO.Standard.WebTile.Geometrie
Imports NORNERIO.Standard.WebTile.Steuerung
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.Geometries.Prepared

Partial Public Class clsFunctions

    ''' <summary>
    ''' Erzeugt ein Array von SQL-Statements passend zum Raster, welche (vereinzelt) OGC-Geometrie-Statements sowie
    ''' geometrische Such-SQL-Statements enthalten. Für jedes Raster wird wiederum ein solcher Array erzeugt.
    ''' </summary>
    ''' <param name="oPolygonWGS84">Das Geometrieobjekt, welches abgerufen werden soll.</param>
    ''' <param name="WhereClause">Angehängte Bedingung(en) für den Datensatzabruf. Sollen dabei Attribute verwendet werden, muss es sich um die Attributtabelle von PostGIS handeln.</param>
    ''' <param name="oProgress">Optionaler Parameter zur Darstellung der Funktion die momentan aktiv ist.</param>
    ''' <param name="ProgressInfoText">Text, welcher im Fortschrittsbalken angezeigt werden soll.</param>
    ''' <param name="Delta">Gibt die Auflösung des Rasters an. Zur Zeit wird mit 0,25 Grad gerastert.</param>
    Public Function GetRectSQLs(ByVal oPolygonWGS84 As Geometry, Optional ByVal WhereClause As String = "", Optional ByVal oProgress As IProgressTask = Nothing,
                                Optional ByVal ProgressInfoText As String = "", Optional ByVal Delta As Double = 0.25) As List(Of String)
        Dim Result As New List(Of String)
        Dim koord(4) As Coordinate
        Dim PGon As Polygon
        Dim InterSection As Geometry
        Dim PreparedGeom As IPreparedGeometry
        Dim Text As New System.Text.StringBuilder
        Dim OpX As String, OpY As String
        Dim x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer
        Dim max As Integer = 0

        ' Only Polygon and MultiPolygon are searched. Any other type yields an empty list, as does
        ' an envelope beyond ±180 longitude or ±90 latitude below.
        If TypeOf oPolygonWGS84 IsNot Polygon And TypeOf oPolygonWGS84 IsNot MultiPolygon Then Return Result
        If oPolygonWGS84.EnvelopeInternal.MinX < -180 Then Return Result
        If oPolygonWGS84.EnvelopeInternal.MinY < -90 Then Return Result
        If oPolygonWGS84.EnvelopeInternal.MaxX > 180 Then Return Result
        If oPolygonWGS84.EnvelopeInternal.MaxY > 90 Then Return Result

        PreparedGeom = PreparedGeometryFactory.Prepare(oPolygonWGS84)

        ' The grid is snapped to whole degrees and always reaches one degree past the floor of the
        ' maximum, even when the maximum is already a whole number. Example: an envelope from 7.3
        ' to 8.6 gives x1 = 7 and x2 = 9, which is eight columns at Delta 0.25.
        x1 = Math.Floor(oPolygonWGS84.EnvelopeInternal.MinX)
        y1 = Math.Floor(oPolygonWGS84.EnvelopeInternal.MinY)
        x2 = Math.Floor(oPolygonWGS84.EnvelopeInternal.MaxX) + 1
        y2 = Math.Floor(oPolygonWGS84.EnvelopeInternal.MaxY) + 1

        If oProgress IsNot Nothing Then
            ' The number of grid cells is used as the progress maximum. Example: 2 degrees by 1
            ' degree at Delta 0.25 gives 8 * 4 = 32 cells, which is below the threshold of 50, so
            ' no progress is shown.
            max = (x2 - x1) / Delta
            max *= CInt((y2 - y1) / Delta)
            If max > 50 Then
                If ProgressInfoText = "" Then ProgressInfoText = "Geometrieobjekt wird aufbereitet... Bitte warten..."
                oProgress.InfoText = ProgressInfoText
                oProgress.MinValue = 0
                oProgress.MaxValue = max
                oProgress.Increment = 1
                oProgress.Value = 0
                oProgress.Refresh()
            End If
        End If

        ' Columns form the outer loop and rows the inner one, so the result lists cells column by
        ' column with one entry per cell. The equality checks below need the summed steps to hit
        ' x2 - Delta exactly, which holds for a binary fraction such as 0.25.
        For x As Double = x1 To x2 - Delta Step Delta
            For y As Double = y1 To y2 - Delta Step Delta
                ' Upper bounds are exclusive so that a point on a shared cell border is matched by
                ' one cell only. The last column and the last row use <= so that points on the
                ' outer grid edge are not lost.
                OpX = " < " : OpY = " < "
                If x = x2 - Delta Then OpX = " <= "
                If y = y2 - Delta Then OpY = " <= "

                ' The ring is closed by repeating the first corner as the fifth point.
                koord(0) = New Coordinate(x, y)
                koord(1) = New Coordinate(x, y + Delta)
                koord(2) = New Coordinate(x + Delta, y + Delta)
                koord(3) = New Coordinate(x + Delta, y)
                koord(4) = New Coordinate(x, y)
                CheckCoordinatesForPolygon(koord)

                PGon = Factory.CreatePolygon(koord)

                ' This uses the same condition as the setup block above, so steps are only counted
                ' when MaxValue was set.
                If oProgress IsNot Nothing And max > 50 Then
                    oProgress.PerformStep()
                    ' On cancel an empty list is returned instead of the cells built so far, so
                    ' callers never receive a partial cell list.
                    If oProgress.IsCancelRequested Then
                        Return New List(Of String)
                    End If
                End If
                ' When the cell lies completely inside the polygon, the full cell bounds are used
                ' as the condition.
                If PreparedGeom.Contains(PGon) Then
                    Text.Clear()
                    Text.Append("#CONTAINS#")
                    Text.Append("(")
                    ' ToString uses the current culture, which may write a decimal comma, but SQL
                    ' needs a point. Example: 7.25 becomes "7,25" under a German culture and is
                    ' turned back into "7.25".
                    Text.Append("xWGS84 >= " & x.ToString.Replace(",", ".") & " AND xWGS84 " & OpX & (x + Delta).ToString.Replace(",", ".") & " AND ")
                    Text.Append("yWGS84 >= " & y.ToString.Replace(",", ".") & " AND yWGS84 " & OpY & (y + Delta).ToString.Replace(",", "."))
                    Text.Append(")")
                    ' The extra condition is wrapped in parentheses so that an OR inside it cannot
                    ' bind to the box conditions. Blank or whitespace-only clauses are left out.
                    If WhereClause.Trim <> "" Then Text.Append(" AND (" & WhereClause & ")")
                    Result.Add(Text.ToString)
                Else
                    ' The cheap prepared test runs first, and the exact intersection is only
                    ' computed for cells that touch the polygon.
                    Dim Intersecting As Boolean = PreparedGeom.Intersects(PGon)
                    If Intersecting Then InterSection = oPolygonWGS84.Intersection(PGon) Else InterSection = Nothing
                    ' An intersection without area, touching only at an edge or a corner, counts
                    ' as outside. Outside cells are still emitted with the #OUTSIDE# tag, so every
                    ' cell has an entry.
                    If InterSection Is Nothing OrElse InterSection.Area = 0 Then
                        Text.Clear()
                        Text.Append("#OUTSIDE#")
                        Text.Append("(")
                        Text.Append("xWGS84 >= " & x.ToString.Replace(",", ".") & " AND xWGS84 " & OpX & (x + Delta).ToString.Replace(",", ".") & " AND ")
                        Text.Append("yWGS84 >= " & y.ToString.Replace(",", ".") & " AND yWGS84 " & OpY & (y + Delta).ToString.Replace(",", "."))
                        Text.Append(")")
                        If WhereClause.Trim <> "" Then Text.Append(" AND (" & WhereClause & ")")
                        Result.Add(Text.ToString)
                    Else
                        Text.Clear()
                        Text.Append("#INTERSECTS#")
                        Text.Append("(")
                        ' The condition narrows to the bounding box of the intersection, with
                        ' inclusive bounds on both sides. Neighbouring cells can therefore both
                        ' match points on their common edge, and the box can still include points
                        ' outside the polygon.
                        Text.Append("xWGS84 >= " & InterSection.EnvelopeInternal.MinX.ToString.Replace(",", ".") & " AND xWGS84 <= " & InterSection.EnvelopeInternal.MaxX.ToString.Replace(",", ".") & " AND ")
                        Text.Append("yWGS84 >= " & InterSection.EnvelopeInternal.MinY.ToString.Replace(",", ".") & " AND yWGS84 <= " & InterSection.EnvelopeInternal.MaxY.ToString.Replace(",", "."))
                        Text.Append(")")
                        If WhereClause.Trim <> "" Then Text.Append(" AND (" & WhereClause & ")")
                        Result.Add(Text.ToString)
                    End If
                End If
            Next
        Next

        Return Result
    End Function

    ''' <summary>
    ''' Fügt eine Geometrie in eine Ausdehnung ein bzw. erweitert die Ausdehnung um den Bereich 
    ''' des Geometrieobjekts.
    ''' </summary>
    ''' <param name="oExtent">Die Ausdehnung, in welche die Geometrie eingefügt werden soll. Falls die Ausdehnung nicht initialisiert ist
    ''' (wird als NULL-Wert übergeben), wird diese so erzeugt, dass das Geometrieobjekt hineinpasst.</param>
    ''' <param name="oGeometry">Das Geometrieobjekt, welches in die Ausdehnung eingefügt/aufgenommen werden soll.</param>
    ''' <returns>TRUE, falls die Ausdehnung erfolgreich aktualisiert wurde, andernfalls FALSE.</returns>
    Public Function AddToExtent(ByRef oExtent As Ausdehnung, ByVal oGeometry As Geometry) As Boolean
        ' The extent is passed ByRef, so a Nothing extent is replaced by a new one that the caller
        ' receives. For a point, the new extent has zero width and height. oGeometry must not be
        ' Nothing, because the envelope access would throw.
        If oExtent Is Nothing Then
            If TypeOf oGeometry Is Point Then
                oExtent = New Ausdehnung(CType(oGeometry, Point).X, CType(oGeometry, Point).Y,
                                         CType(oGeometry, Point).X, CType(oGeometry, Point).Y)
            Else
                oExtent = New Ausdehnung(oGeometry.EnvelopeInternal.MinX, oGeometry.EnvelopeInternal.MinY,
                                         oGeometry.EnvelopeInternal.MaxX, oGeometry.EnvelopeInternal.MaxY)
            End If
        ElseIf oExtent.IstLeer() Then
            oExtent.Erweitere(New Ausdehnung(oGeometry.EnvelopeInternal))
        Else
            If TypeOf oGeometry Is Point Then
                If oExtent.MinX > CType(oGeometry, Point).X Then oExtent.MinX = CType(oGeometry, Point).X
                If oExtent.MinY > CType(oGeometry, Point).Y Then oExtent.MinY = CType(oGeometry, Point).Y
                If oExtent.MaxX < CType(oGeometry, Point).X Then oExtent.MaxX = CType(oGeometry, Point).X
                If oExtent.MaxY < CType(oGeometry, Point).Y Then oExtent.MaxY = CType(oGeometry, Point).Y
            Else
                If oExtent.MinX > oGeometry.EnvelopeInternal.MinX Then oExtent.MinX = oGeometry.EnvelopeInternal.MinX
                If oExtent.MinY > oGeometry.EnvelopeInternal.MinY Then oExtent.MinY = oGeometry.EnvelopeInternal.MinY
                If oExtent.MaxX < oGeometry.EnvelopeInternal.MaxX Then oExtent.MaxX = oGeometry.EnvelopeInternal.MaxX
                If oExtent.MaxY < oGeometry.EnvelopeInternal.MaxY Then oExtent.MaxY = oGeometry.EnvelopeInternal.MaxY
            End If
        End If
        ' No path returns False, so the result is always True.
        Return True
    End Function

    ''' <summary>
    ''' Wandelt eine Koordinatenliste in eine Linie
    ''' </summary>
    ''' <param name="Coordinates">Enthält alle Stützpunkte der Strecke</param>
    ''' <returns>Den LineString mit allen Stützpunkten der Liste</returns>
    Public Function CoordinatesToLineString(ByVal Coordinates As List(Of Coordinate)) As LineString
        Return Factory.CreateLineString(Coordinates.ToArray)
    End Function

    ''' <summary>
    ''' Wandelt eine Geometrie in eine Liste von Koordinaten um.
    ''' </summary>
    ''' <param name="geometry">Das Geometrieobjekt, welches in die Koordinatenliste zerlegt werden soll.</param>
    ''' <returns>Die Koordinatenliste, oder Nothing, falls der Geometrietyp nicht unterstützt wird.</returns>
    Public Function GeometryToCoordinates(ByVal Geometry As Geometry) As List(Of Coordinate)
        ' Multi-part lines and polygons are refused and return Nothing, as do all types not listed
        ' below, so callers must handle Nothing. MultiPoint is accepted.
        If TypeOf Geometry Is MultiLineString Then Return Nothing
        If TypeOf Geometry Is MultiPolygon Then Return Nothing

        Dim CoordList As List(Of Coordinate)
        If TypeOf Geometry Is LineString Then
            CoordList = New List(Of Coordinate)
            For Each cc As Coordinate In CType(Geometry, LineString).Coordinates
                CoordList.Add(cc)
            Next
            Return CoordList
        ElseIf TypeOf Geometry Is Polygon Then
            CoordList = New List(Of Coordinate)
            ' For a polygon the shell points are followed by those of any holes in one flat list,
            ' and each ring repeats its first point at the end.
            For Each cc As Coordinate In CType(Geometry, Polygon).Coordinates
                CoordList.Add(cc)
            Next
            Return CoordList
        ElseIf TypeOf Geometry Is Point Then
            CoordList = New List(Of Coordinate)
            For Each cc As Coordinate In CType(Geometry, Point).Coordinates
                CoordList.Add(cc)
            Next
            Return CoordList
        ElseIf TypeOf Geometry Is MultiPoint Then
            CoordList = New List(Of Coordinate)
            For Each cc As Coordinate In CType(Geometry, MultiPoint).Coordinates
                CoordList.Add(cc)
            Next
            Return CoordList
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Wandelt ein Polygon in eine Linie um (mit dem Außenring im Urpsrungszustand).
    ''' </summary>
    ''' <param name="Polygon">Das zu wandelnde Polygon.</param>
    Private Function PolygonToLineString(ByVal Polygon As Polygon) As LineString
        ' Only the exterior ring is used and holes are dropped. The closing point stays, so the
        ' line ends where it starts.
        Return Factory.CreateLineString(Polygon.ExteriorRing.Coordinates)
    End Function

    ''' <summary>
    ''' Wandelt eine Linie (Polyline) in ein Polygon um, wobei im Polyline-Objekt bereits alle Stützpunkte vorliegen müssen.
    ''' Die Funktion schließt den Linienzug automatisch ab, falls nötig. 
    ''' </summary>
    ''' <param name="LineString">Die zu wandelnde Polyline, die alle Stützpunkte bereits enthalten muss. Ein Abschließen des 
    ''' Polygons ist nicht nötig.</param>
    Private Function LineStringToPolygon(ByVal LineString As LineString) As Polygon
        Dim Koords As Coordinate() = LineString.Coordinates

        ' Closes the ring when the first and last points differ. Example: points A, B, C, D become
        ' A, B, C, D, A. The LineString needs at least one point, otherwise Koords(0) throws.
        If Koords(0).X <> Koords(Koords.Length - 1).X Or Koords(0).Y <> Koords(Koords.Length - 1).Y Then
            ' ReDim takes the upper bound, so passing Length grows the array by exactly one slot.
            ' Preserve keeps the existing points.
            ReDim Preserve Koords(Koords.Length)
            Koords.SetValue(Koords(0), Koords.Length - 1)
        End If

        CheckCoordinatesForPolygon(Koords)
        Return Factory.CreatePolygon(Koords)
    End Function

    ''' <summary>
    ''' Wandelt eine Envelope in ein rechteckiges Polygon um.
    ''' </summary>
    ''' <param name="oEnvelope">Die Envelope, welche in ein Polygon umgerechnet werden soll.</param>
    Public Function EnvelopeToPolygon(oEnvelope As Envelope) As Geometry
        Dim Coords As New List(Of Coordinate)
        ' The corner order is the same as for the grid cells, with the first corner repeated to
        ' close the ring.
        Coords.Add(New Coordinate(oEnvelope.MinX, oEnvelope.MinY))
        Coords.Add(New Coordinate(oEnvelope.MinX, oEnvelope.MaxY))
        Coords.Add(New Coordinate(oEnvelope.MaxX, oEnvelope.MaxY))
        Coords.Add(New Coordinate(oEnvelope.MaxX, oEnvelope.MinY))
        Coords.Add(New Coordinate(oEnvelope.MinX, oEnvelope.MinY))
        Return Factory.CreatePolygon(Coords.ToArray)
    End Function

    ''' <summary>
    ''' Wandelt eine Liste von Punkten in ein Polygon um.
    ''' </summary>
    ''' <param name="oCoordinates">Die Punkte des Polygons.</param>
    ''' <returns>Den Zeiger auf das erzeugte Polygon.</returns>
    Public Function PointsToPolygon(oCoordinates As List(Of Coordinate)) As Geometry
        ' Unlike LineStringToPolygon, this does not close the list, so the first and last points
        ' must already match.
        Return Factory.CreatePolygon(oCoordinates.ToArray)
    End Function

    ''' <summary>
    ''' Wandelt eine Ausdehnung in ein rechteckiges Polygon um.
    ''' </summary>
    ''' <param name="oExtent">Die Ausdehnung, welche in ein Polygon umgerechnet werden soll.</param>
    Public Function ExtentToPolygon(ByVal oExtent As Ausdehnung) As Geometry
        Dim Coords As New List(Of Coordinate)
        ' The ring layout is the same as in EnvelopeToPolygon, taken from an Ausdehnung instead of
        ' an Envelope.
        Coords.Add(New Coordinate(oExtent.MinX, oExtent.MinY))
        Coords.Add(New Coordinate(oExtent.MinX, oExtent.MaxY))
        Coords.Add(New Coordinate(oExtent.MaxX, oExtent.MaxY))
        Coords.Add(New Coordinate(oExtent.MaxX, oExtent.MinY))
        Coords.Add(New Coordinate(oExtent.MinX, oExtent.MinY))
        Return Factory.CreatePolygon(Coords.ToArray)
    End Function

    ''' <summary>
    ''' Funktion liefert ein Rasterobjekt vom Typ Polygon für eine anzugebende LEAE1-Nummer.
    ''' </summary>
    ''' <param name="LAEA1Num">Die Nummer, nach der das Polygon bestimmt werden soll. Sie muss neunstellig sein und beginnt mit (1E+)xxxx(N+)xxxx.</param>
    Public Function GetLAEA1Item(ByVal LAEA1Num As Integer) As clsRasterItem
        Dim Extent As Ausdehnung
        Dim Koordinaten(4) As Coordinate

        ' Only nine-digit numbers starting with 1 are accepted, and all others yield Nothing.
        If LAEA1Num < 100000000 Then Return Nothing
        If LAEA1Num > 199999999 Then Return Nothing

        ' Digits 2 to 5 give E and digits 6 to 9 give N. Example: 123456789 gives E = 2345, N =
        ' 6789 and the name 1kmE2345N6789. Converting to Integer drops leading zeros, so 100120034
        ' gives the name 1kmE12N34.
        Dim E As Integer = LAEA1Num.ToString().Substring(1, 4)
        Dim N As Integer = LAEA1Num.ToString.Substring(5)

        Extent = clsRasterFunctions.GetLAEA1Extent(LAEA1Num)

        ' CreateRasterItem reads only the first four corners, and the fifth closes the ring.
        Koordinaten(0) = New Coordinate(Extent.MinX, Extent.MinY)
        Koordinaten(1) = New Coordinate(Extent.MinX, Extent.MaxY)
        Koordinaten(2) = New Coordinate(Extent.MaxX, Extent.MaxY)
        Koordinaten(3) = New Coordinate(Extent.MaxX, Extent.MinY)
        Koordinaten(4) = New Coordinate(Extent.MinX, Extent.MinY)

        ' The corners stay in the LAEA metres returned by GetLAEA1Extent, so the item carries the
        ' LAEA definition.
        Return CreateRasterItem(Koordinaten, "+proj=laea +lat_0=52 +lon_0=10 +x_0=4321000 +y_0=3210000 +ellps=GRS80 +units=m +no_defs", "1kmE" & E & "N" & N, "F7C89558-E1B8-40CF-9F7D-F87325BCF27A", "ETRS-LAEA Raster (Deutschland, 1 km)", LAEA1Num.ToString)
    End Function

    ''' <summary>
    ''' Funktion liefert ein Rasterobjekt vom Typ Polygon für eine anzugebende X- und Y-Koordinate, welche in der PROJ4-Syntax angegeben ist. Das Rasterobjekt liegt in der ETRS-LAEA Raster (Deutschland, 1 km) Projektion.
    ''' </summary>
    ''' <param name="X">x-Koordinate des zu bestimmenden Punktes. Default-Projektion: ETRS-LAEA (Inspire)</param>
    ''' <param name="Y">y-Koordinate des zu bestimmenden Punktes. Default-Projektion: ETRS-LAEA (Inspire)</param>
    ''' <param name="PROJ4">PROJ4-Formatierter String. Dient zur Projektion der Koordinaten, damit das Raster gefunden werden kann. Achtung: Die Rückgabekoordinaten werden wieder in PROJ4 zurückgegeben!</param>
    Public Function GetLAEA1Item(ByVal X As Double, ByVal Y As Double, ByVal PROJ4 As String) As clsRasterItem
        Dim Extent As Ausdehnung
        Dim Koordinaten(4) As Coordinate

        ' Projection runs only when PROJ4 differs from the grid system. A failed projection yields
        ' Nothing.
        If Not CoordSys.IsEqualData(PROJ4, "+proj=laea +lat_0=52 +lon_0=10 +x_0=4321000 +y_0=3210000 +ellps=GRS80 +units=m +no_defs") Then
            If Not Proj.ProjectPointUngerundet(X, Y, PROJ4, "+proj=laea +lat_0=52 +lon_0=10 +x_0=4321000 +y_0=3210000 +ellps=GRS80 +units=m +no_defs") Then Return Nothing
        End If
        ' The computed number gets the same range check as a number passed in directly.
        Dim LAEA1Num As Integer = clsRasterFunctions.GetLAEA1Num(X, Y)
        If LAEA1Num < 100000000 Then Return Nothing
        If LAEA1Num > 199999999 Then Return Nothing

        Dim E As Integer = LAEA1Num.ToString().Substring(1, 4)
        Dim N As Integer = LAEA1Num.ToString.Substring(5)

        Extent = clsRasterFunctions.GetLAEA1Extent(LAEA1Num)

        Koordinaten(0) = New Coordinate(Extent.MinX, Extent.MinY)
        Koordinaten(1) = New Coordinate(Extent.MinX, Extent.MaxY)
        Koordinaten(2) = New Coordinate(Extent.MaxX, Extent.MaxY)
        Koordinaten(3) = New Coordinate(Extent.MaxX, Extent.MinY)
        Koordinaten(4) = New Coordinate(Extent.MinX, Extent.MinY)

        ' The returned item uses the LAEA definition and LAEA corners, whatever PROJ4 the input
        ' point came in.
        Return CreateRasterItem(Koordinaten, "+proj=laea +lat_0=52 +lon_0=10 +x_0=4321000 +y_0=3210000 +ellps=GRS80 +units=m +no_defs", "1kmE" & E & "N" & N, "F7C89558-E1B8-40CF-9F7D-F87325BCF27A", "ETRS-LAEA Raster (Deutschland, 1 km)", LAEA1Num.ToString)
    End Function

    ''' <summary>
    ''' Funktion liefert ein Rasterobjekt vom Typ Polygon für eine anzugebende LEAE10-Nummer.
    ''' </summary>
    ''' <param name="LAEA10Num">Die Nummer, nach der das Polygon bestimmt werden soll. Sie muss achtstellig sein und beginnt mit (10E+)xxx(N+)xxx.</param>
    Public Function GetLAEA10Item(ByVal LAEA10Num As Integer) As clsRasterItem
        Dim Extent As Ausdehnung
        Dim Koordinaten(4) As Coordinate

        ' Only eight-digit numbers starting with 10 are accepted, and all others yield Nothing.
        If LAEA10Num < 10000000 Then Return Nothing
        If LAEA10Num > 10999999 Then Return Nothing

        ' Digits 3 to 5 give E and digits 6 to 8 give N. Example: 10123456 gives E = 123, N = 456
        ' and the name 10kmE123N456.
        Dim E As Integer = LAEA10Num.ToString().Substring(2, 3)
        Dim N As Integer = LAEA10Num.ToString.Substring(5)

        Extent = clsRasterFunctions.GetLAEA10Extent(LAEA10Num)

        Koordinaten(0) = New Coordinate(Extent.MinX, Extent.MinY)
        Koordinaten(1) = New Coordinate(Extent.MinX, Extent.MaxY)
        Koordinaten(2) = New Coordinate(Extent.MaxX, Extent.MaxY)
        Koordinaten(3) = New Coordinate(Extent.MaxX, Extent.MinY)
        Koordinaten(4) = New Coordinate(Extent.MinX, Extent.MinY)

        Return CreateRasterItem(Koordinaten, "+proj=laea +lat_0=52 +lon_0=10 +x_0=4321000 +y_0=3210000 +ellps=GRS80 +units=m +no_defs", "10kmE" & E & "N" & N, "F03D4475-DBE3-4B01-94E4-11175C754D3F", "ETRS-LAEA Raster (Deutschland, 10 km)", LAEA10Num.ToString)
    End Function

    ''' <summary>
    ''' Funktion liefert ein Rasterobjekt vom Typ Polygon für eine anzugebende X- und Y-Koordinate, welche in der PROJ4-Syntax angegeben ist. Das Rasterobjekt liegt in der ETRS-LAEA Raster (Deutschland, 10 km) Projektion.
    ''' </summary>
    ''' <param name="X">x-Koordinate des zu bestimmenden Punktes. Default-Projektion: ETRS-LAEA (Inspire)</param>
    ''' <param name="Y">y-Koordinate des zu bestimmenden Punktes. Default-Projektion: ETRS-LAEA (Inspire)</param>
    ''' <param name="PROJ4">PROJ4-Formatierter String. Dient zur Projektion der Koordinaten, damit das Raster gefunden werden kann. Achtung: Die Rückgabekoordinaten werden wieder in PROJ4 zurückgegeben!</param>
    Public Function GetLAEA10Item(ByVal X As Double, ByVal Y As Double, ByVal PROJ4 As String) As clsRasterItem
        Dim Extent As Ausdehnung
        Dim Koordinaten(4) As Coordinate

        If Not CoordSys.IsEqualData(PROJ4, "+proj=laea +lat_0=52 +lon_0=10 +x_0=4321000 +y_0=3210000 +ellps=GRS80 +units=m +no_defs") Then
            If Not Proj.ProjectPointUngerundet(X, Y, PROJ4, "+proj=laea +lat_0=52 +lon_0=10 +x_0=4321000 +y_0=3210000 +ellps=GRS80 +units=m +no_defs") Then Return Nothing
        End If
        Dim LAEA10Num As Integer = clsRasterFunctions.GetLAEA10Num(X, Y)
        If LAEA10Num < 10000000 Then Return Nothing
        If LAEA10Num > 10999999 Then Return Nothing

        Dim E As Integer = LAEA10Num.ToString().Substring(2, 3)
        Dim N As Integer = LAEA10Num.ToString.Substring(5)

        Extent = clsRasterFunctions.GetLAEA10Extent(LAEA10Num)

        Koordinaten(0) = New Coordinate(Extent.MinX, Extent.MinY)
        Koordinaten(1) = New Coordinate(Extent.MinX, Extent.MaxY)
        Koordinaten(2) = New Coordinate(Extent.MaxX, Extent.MaxY)
        Koordinaten(3) = New Coordinate(Extent.MaxX, Extent.MinY)
        Koordinaten(4) = New Coordinate(Extent.MinX, Extent.MinY)

        Return CreateRasterItem(Koordinaten, "+proj=laea +lat_0=52 +lon_0=10 +x_0=4321000 +y_0=3210000 +ellps=GRS80 +units=m +no_defs", "10kmE" & E & "N" & N, "F03D4475-DBE3-4B01-94E4-11175C754D3F", "ETRS-LAEA Raster (Deutschland, 10 km)", LAEA10Num.ToString)
    End Function

    ''' <summary>
    ''' Funktion liefert ein Rasterobjekt vom Typ Polygon für eine anzugebende X- und Y-Koordinate, welche in der PROJ4-Syntax angegeben ist.
    ''' Das Rasterobjekt liegt in der ETRS-LAEA Raster (Deutschland, 10 km) Projektion in WGS84-Koordinaten. 
    ''' </summary>
    ''' <param name="X">x-Koordinate des zu bestimmenden Punktes. Default-Projektion: ETRS-LAEA (Inspire)</param>
    ''' <param name="Y">y-Koordinate des zu bestimmenden Punktes. Default-Projektion: ETRS-LAEA (Inspire)</param>
    ''' <param name="PROJ4">PROJ4-Formatierter String. Dient zur Projektion der Koordinaten, damit das Raster gefunden werden kann. Achtung: Die Rückgabekoordinaten werden wieder in PROJ4 zurückgegeben!</param>
    Public Function GetLAEA10ItemWGS84(ByVal X As Double, ByVal Y As Double, ByVal PROJ4 As String) As clsRasterItem
        Dim Extent As Ausdehnung
        Dim Koordinaten(4) As Coordinate

        If Not CoordSys.IsEqualData(PROJ4, "+proj=laea +lat_0=52 +lon_0=10 +x_0=4321000 +y_0=3210000 +ellps=GRS80 +units=m +no_defs") Then
            If Not Proj.ProjectPointUngerundet(X, Y, PROJ4, "+proj=laea +lat_0=52 +lon_0=10 +x_0=4321000 +y_0=3210000 +ellps=GRS80 +units=m +no_defs") Then Return Nothing
        End If
        Dim LAEA10Num As Integer = clsRasterFunctions.GetLAEA10Num(X, Y)
        If LAEA10Num < 10000000 Then Return Nothing
        If LAEA10Num > 10999999 Then Return Nothing

        Dim E As Integer = LAEA10Num.ToString().Substring(2, 3)
        Dim N As Integer = LAEA10Num.ToString.Substring(5)

        Extent = clsRasterFunctions.GetLAEA10Extent(LAEA10Num)

        Dim x1 As Double = Extent.MinX : Dim y1 As Double = Extent.MinY
        ' Each corner is projected on its own from EPSG:3035 to EPSG:4326, so in degrees the cell
        ' becomes a general quadrilateral rather than an axis-aligned box. Corner 0 is reused as
        ' corner 4 to close the ring.
        Proj.ProjectPoint(x1, y1, 3035, 4326)
        Koordinaten(0) = New Coordinate(x1, y1)
        Koordinaten(4) = New Coordinate(x1, y1)

        x1 = Extent.MinX : y1 = Extent.MaxY
        Proj.ProjectPoint(x1, y1, 3035, 4326)
        Koordinaten(1) = New Coordinate(x1, y1)

        x1 = Extent.MaxX : y1 = Extent.MaxY
        Proj.ProjectPoint(x1, y1, 3035, 4326)
        Koordinaten(2) = New Coordinate(x1, y1)

        x1 = Extent.MaxX : y1 = Extent.MinY
        Proj.ProjectPoint(x1, y1, 3035, 4326)
        Koordinaten(3) = New Coordinate(x1, y1)

        ' The longlat definition matches the projected corners.
        Return CreateRasterItem(Koordinaten, "+proj=longlat +ellps=WGS84 +datum=WGS84 +no_defs", "10kmE" & E & "N" & N, "F03D4475-DBE3-4B01-94E4-11175C754D3F", "ETRS-LAEA Raster (Deutschland, 10 km)", LAEA10Num.ToString)
    End Function

    ''' <summary>
    ''' Funktion liefert ein Rasterobjekt vom Typ Polygon für eine anzugebende X- und Y-Koordinate, welche in der PROJ4-Syntax angegeben ist.
    ''' Das Rasterobjekt liegt in der ETRS-LAEA Raster (Deutschland, 1 km) Projektion in WGS84-Koordinaten.
    ''' </summary>
    ''' <param name="X">x-Koordinate des zu bestimmenden Punktes. Default-Projektion: ETRS-LAEA (Inspire)</param>
    ''' <param name="Y">y-Koordinate des zu bestimmenden Punktes. Default-Projektion: ETRS-LAEA (Inspire)</param>
    ''' <param name="PROJ4">PROJ4-Formatierter String. Dient zur Projektion der Koordinaten, damit das Raster gefunden werden kann. Achtung: Die Rückgabekoordinaten werden wieder in PROJ4 zurückgegeben!</param>
    Public Function GetLAEA1ItemWGS84(ByVal X As Double, ByVal Y As Double, ByVal PROJ4 As String) As clsRasterItem
        Dim Extent As Ausdehnung
        Dim Koordinaten(4) As Coordinate

        If Not CoordSys.IsEqualData(PROJ4, "+proj=laea +lat_0=52 +lon_0=10 +x_0=4321000 +y_0=3210000 +ellps=GRS80 +units=m +no_defs") Then
            If Not Proj.ProjectPointUngerundet(X, Y, PROJ4, "+proj=laea +lat_0=52 +lon_0=10 +x_0=4321000 +y_0=3210000 +ellps=GRS80 +units=m +no_defs") Then Return Nothing
        End If
        Dim LAEA1Num As Integer = clsRasterFunctions.GetLAEA1Num(X, Y)
        If LAEA1Num < 100000000 Then Return Nothing
        If LAEA1Num > 199999999 Then Return Nothing

        Dim E As Integer = LAEA1Num.ToString().Substring(1, 4)
        Dim N As Integer = LAEA1Num.ToString.Substring(5)

        Extent = clsRasterFunctions.GetLAEA1Extent(LAEA1Num)

        Dim x1 As Double = Extent.MinX : Dim y1 As Double = Extent.MinY
        ' The corners are projected the same way as in GetLAEA10ItemWGS84.
        Proj.ProjectPoint(x1, y1, 3035, 4326)
        Koordinaten(0) = New Coordinate(x1, y1)
        Koordinaten(4) = New Coordinate(x1, y1)

        x1 = Extent.MinX : y1 = Extent.MaxY
        Proj.ProjectPoint(x1, y1, 3035, 4326)
        Koordinaten(1) = New Coordinate(x1, y1)

        x1 = Extent.MaxX : y1 = Extent.MaxY
        Proj.ProjectPoint(x1, y1, 3035, 4326)
        Koordinaten(2) = New Coordinate(x1, y1)

        x1 = Extent.MaxX : y1 = Extent.MinY
        Proj.ProjectPoint(x1, y1, 3035, 4326)
        Koordinaten(3) = New Coordinate(x1, y1)

        Return CreateRasterItem(Koordinaten, "+proj=longlat +ellps=WGS84 +datum=WGS84 +no_defs", "1kmE" & E & "N" & N, "F7C89558-E1B8-40CF-9F7D-F87325BCF27A", "ETRS-LAEA Raster (Deutschland, 1 km)", LAEA1Num.ToString)
    End Function

    ''' <summary>
    ''' Erzeugt ein Rasterobjekt aus Punkteliste, Projektionsdefinition und Namen
    ''' </summary>
    ''' <param name="Points">4 Koordinaten, welche jeweils die Eckpunkte begrenzen.</param>
    ''' <param name="PROJ4">Projektionsangabe</param>
    ''' <param name="Name">Name des Rasterelements</param>
    ''' <returns>Nothing, falls zu wenig Koordinaten übergeben wurden.</returns>
    Private Function CreateRasterItem(ByVal Points() As Coordinate, ByVal PROJ4 As String, ByVal Name As String,
                                      ByVal RasterSystemGUID As String, ByVal RasterSystemName As String,
                                      ByVal RasterID As String) As clsRasterItem
        Dim Item As New clsRasterItem

        ' At least four corners are required, and a fifth, closing point is ignored.
        If Points.Length < 4 Then Return Nothing

        Item.PROJ4 = PROJ4 : Item.Name = Name
        Item.RasterSystemGUID = RasterSystemGUID
        Item.RasterSystemName = RasterSystemName
        Item.Value = RasterID

        ' Corners are stored in ring order, so X1/Y1 and X3/Y3 are opposite corners.
        Item.X1 = Points(0).X : Item.X2 = Points(1).X : Item.X3 = Points(2).X : Item.X4 = Points(3).X
        Item.Y1 = Points(0).Y : Item.Y2 = Points(1).Y : Item.Y3 = Points(2).Y : Item.Y4 = Points(3).Y
        Item.CheckRaster()

        Return Item
    End Function

    ''' <summary>
    ''' Wandelt ein WebTile-Kartenobjekt in ein Geometrieobjekt um.
    ''' </summary>
    ''' <param name="MapObject">Das in ein OGC-konformes Geometrieobjekt umzuwandelnde Kartenobjekt.</param>
    Public Function MapObjectToGeometry(ByVal MapObject As Object) As Object
        ' The result is typed Object, so callers must cast it. Unsupported map objects give
        ' Nothing.
        If MapObject Is Nothing Then Return Nothing

        If TypeOf (MapObject) Is Vieleck Then
            ' LinearRing needs a closed ring of at least four points, so the polygon's Punkte must
            ' already meet that.
            Dim ring As New LinearRing(AlsKoordinaten(CType(MapObject, Vieleck).Punkte))
            Dim Holes As List(Of LinearRing)

            If CType(MapObject, Vieleck).Loecher.Count = 0 Then
                Return Factory.CreatePolygon(ring)
            Else
                Holes = New List(Of LinearRing)

                ' Holes that are Nothing or have fewer than three points are skipped without
                ' notice, and the polygon is built with the rest.
                For Each Hole As List(Of PunktLatLng) In CType(MapObject, Vieleck).Loecher
                    If Hole IsNot Nothing Then
                        If Hole.Count < 3 Then Continue For
                        Holes.Add(New LinearRing(AlsKoordinaten(Hole)))
                    End If
                Next

                Return Factory.CreatePolygon(ring, Holes.ToArray)
            End If
        ElseIf TypeOf (MapObject) Is Linienzug Then
            Return Factory.CreateLineString(CType(MapObject, Linienzug).Punkte.Select(Function(e) New Coordinate(e.Lng, e.Lat)).ToArray)
        ElseIf TypeOf (MapObject) Is Markierung Then
            ' Longitude becomes X and latitude becomes Y, the same axis order as xWGS84 and
            ' yWGS84.
            Return Factory.CreatePoint(New Coordinate(CType(MapObject, Markierung).Position.Lng, CType(MapObject, Markierung).Position.Lat))
        Else
            Return Nothing
        End If
    End Function


End Class
