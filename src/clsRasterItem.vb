' Holds one raster cell as four corner points in a PROJ4 projection and derives polygons and
' quadrant codes from it. CheckRaster, which the oExtent setter runs, orders the corners by X and
' Y. GetChild's quadrant numbers 1 to 4 depend on that order. A code is a string of quadrant
' digits: GetRasterValue builds one from a point by calling GetChildRaster once per level, while
' ChildPolygon and GetRasterCenter walk a code back down through GetChild. ChildPolygonMinutenfeld
' splits one quadrant into a 5 by 3 grid, and ChildPolygonMattfeld hands Value to clsTK25Mattfeld.
' Each descent works on local copies of the corners, so apart from the X1 to Y4 setters only
' PROJ4, oExtent and CheckRaster change the stored corners.
Imports NORNERIO.Standard.BaseClasses
Imports NORNERIO.Standard.WebTile
Imports NetTopologySuite.Geometries
Public Class clsRasterItem

    ''' <summary>
    ''' Corners 1 to 4 of the cell. After CheckRaster, corners 1 and 4 are the two with the smallest
    ''' X, and corner 1 is the one with the larger Y. Corners 2 and 3 are the other two, and corner
    ''' 2 is the one with the larger Y. The X1 to Y4 setters never reset _IsRasterChecked.
    ''' </summary>
    Private _X1, _Y1, _X2, _Y2, _X3, _Y3 As Double, _X4, _Y4 As Double, _IsRasterChecked As Boolean = False
    ''' <summary>
    ''' Projection of the stored corners. GetPolygon, GetRasterValue and GetRasterCenter project
    ''' between it and a PROJ4 string given by the caller.
    ''' </summary>
    Private _PROJ4 As String
    Private _RasterSystemGUID As String
    Private _RasterSystemName As String
    Private _RasterValue As String
    Private _RasterName As String
    Private _Tag = Nothing

#Region "Komponenten"
    ''' <summary>
    ''' GetRasterValue and GetRasterCenter overwrite both fields on every call, so they hold only
    ''' the systems of the most recent call.
    ''' </summary>
    Private _Source As clsCoordinateSystem = Nothing
    Private _Target As clsCoordinateSystem = Nothing
    ''' <summary>
    ''' Supplies the NetTopologySuite factory that builds every polygon and point in this class.
    ''' </summary>
    Private _FactoryClass As New clsGeometryFactory
    Private ReadOnly Property Factory As NetTopologySuite.Geometries.GeometryFactory
        Get
            Return _FactoryClass.Factory
        End Get
    End Property
#End Region

    Property PROJ4 As String
        Get
            Return _PROJ4
        End Get
        Set(value As String)
            ' Corners are converted from the old projection to the new one only when an old
            ' one is set and none of the eight coordinates is zero. Otherwise the string is
            ' stored and the corners stay as they are. _PROJ4 is assigned after the
            ' conversion, which reads the old value.
            If Not _PROJ4 = "" And Not _X1 = 0 And Not _X2 = 0 And Not _X3 = 0 And Not _X4 = 0 And Not _Y1 = 0 And Not _Y2 = 0 And Not _Y3 = 0 And Not _Y4 = 0 Then
                Dim oProjection As New clsProjection
                oProjection.ProjectPoint(_X1, _Y1, _PROJ4, value)
                oProjection.ProjectPoint(_X2, _Y2, _PROJ4, value)
                oProjection.ProjectPoint(_X3, _Y3, _PROJ4, value)
                oProjection.ProjectPoint(_X4, _Y4, _PROJ4, value)
            End If
            _PROJ4 = value
        End Set
    End Property

    Property Tag As Object
        Get
            Return _Tag
        End Get
        Set(value As Object)
            _Tag = value
        End Set
    End Property

    Property RasterSystemName As String
        Get
            Return _RasterSystemName
        End Get
        Set(value As String)
            _RasterSystemName = value
        End Set
    End Property

    ''' <summary>
    ''' Raster code text that ChildPolygonMattfeld checks with IsNumber and passes to
    ''' clsTK25Mattfeld.
    ''' </summary>
    Property Value As String
        Get
            Return _RasterValue
        End Get
        Set(value As String)
            _RasterValue = value
        End Set
    End Property


    Property Name As String
        Get
            Return _RasterName
        End Get
        Set(value As String)
            _RasterName = value
        End Set
    End Property

    Property RasterSystemGUID As String
        Get
            Return _RasterSystemGUID
        End Get
        Set(value As String)
            _RasterSystemGUID = value
        End Set
    End Property

    ''' <summary>
    ''' True once CheckRaster has reordered the corners; from then on CheckRaster returns at once.
    ''' </summary>
    ReadOnly Property IsRasterChecked As Boolean
        Get
            Return _IsRasterChecked
        End Get
    End Property

    Property X1 As Double
        Get
            Return _X1
        End Get
        Set(value As Double)
            _X1 = value
        End Set
    End Property
    Property X2 As Double
        Get
            Return _X2
        End Get
        Set(value As Double)
            _X2 = value
        End Set
    End Property
    Property X3 As Double
        Get
            Return _X3
        End Get
        Set(value As Double)
            _X3 = value
        End Set
    End Property
    Property X4 As Double
        Get
            Return _X4
        End Get
        Set(value As Double)
            _X4 = value
        End Set
    End Property

    Property Y1 As Double
        Get
            Return _Y1
        End Get
        Set(value As Double)
            _Y1 = value
        End Set
    End Property
    Property Y2 As Double
        Get
            Return _Y2
        End Get
        Set(value As Double)
            _Y2 = value
        End Set
    End Property
    Property Y3 As Double
        Get
            Return _Y3
        End Get
        Set(value As Double)
            _Y3 = value
        End Set
    End Property
    Property Y4 As Double
        Get
            Return _Y4
        End Get
        Set(value As Double)
            _Y4 = value
        End Set
    End Property

    ''' <summary>
    ''' The ring runs through corners 1, 2, 3 and 4 and then repeats corner 1, because
    ''' NetTopologySuite needs a closed ring. Any exception from CreatePolygon, such as one for an
    ''' invalid ring, yields Nothing.
    ''' </summary>
    ReadOnly Property Polygon As Polygon
        Get
            Polygon = Nothing

            Try

                ' Dim oCoordinates(4) gives indexes 0 to 4, which is five entries: four corners
                ' plus the closing point.
                Dim oCoordinates(4) As Coordinate

                oCoordinates(0) = New Coordinate(X1, Y1)
                oCoordinates(1) = New Coordinate(X2, Y2)
                oCoordinates(2) = New Coordinate(X3, Y3)
                oCoordinates(3) = New Coordinate(X4, Y4)
                oCoordinates(4) = New Coordinate(X1, Y1)

                Polygon = Factory.CreatePolygon(oCoordinates)

            Catch ex As Exception
                Polygon = Nothing
            End Try

        End Get
    End Property
    ''' <summary>
    ''' Projects copies of the corners from this item's PROJ4 into the given one; the stored corners
    ''' stay unchanged. A blank string returns the unprojected Polygon. A PROJ4 of Nothing makes
    ''' Trim throw, and that or any other exception returns Nothing.
    ''' </summary>
    Function GetPolygon(PROJ4 As String) As Polygon
        GetPolygon = Nothing

        Try

            If PROJ4.Trim = "" Then Return Me.Polygon

            Dim oCoordinates(4) As Coordinate

            oCoordinates(0) = New Coordinate(X1, Y1)
            oCoordinates(1) = New Coordinate(X2, Y2)
            oCoordinates(2) = New Coordinate(X3, Y3)
            oCoordinates(3) = New Coordinate(X4, Y4)
            oCoordinates(4) = New Coordinate(X1, Y1)

            Dim oProjection As New clsProjection
            oProjection.ProjectPoint(oCoordinates(0).X, oCoordinates(0).Y, _PROJ4, PROJ4)
            oProjection.ProjectPoint(oCoordinates(1).X, oCoordinates(1).Y, _PROJ4, PROJ4)
            oProjection.ProjectPoint(oCoordinates(2).X, oCoordinates(2).Y, _PROJ4, PROJ4)
            oProjection.ProjectPoint(oCoordinates(3).X, oCoordinates(3).Y, _PROJ4, PROJ4)
            ' Element 4 was built before projection, so it is replaced with the projected first
            ' coordinate to keep the ring closed.
            oCoordinates(4) = oCoordinates(0)
            GetPolygon = Factory.CreatePolygon(oCoordinates)

        Catch ex As Exception
            GetPolygon = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Chooses what ChildPolygonMinutenfeld returns: the whole field, the half on the side of
    ''' corners 1 and 2, or the half on the side of corners 3 and 4.
    ''' </summary>
    Public Enum eMinutenFeldModus
        Central
        Nord
        Sued
    End Enum

    ''' <summary>
    ''' Plain X and Y offset, used as one step along a cell edge.
    ''' </summary>
    Private Structure Vector
        Public X As Double
        Public Y As Double
    End Structure


    ''' <summary>
    ''' Default property. It does not use the corners: it builds clsTK25Mattfeld from Value and
    ''' returns the polygon of the requested item, with -1 as the default for both child indexes. A
    ''' non-numeric Value, an item of Nothing or any other exception gives Nothing.
    ''' </summary>
    Default ReadOnly Property ChildPolygonMattfeld(IndexZeile As Integer, IndexSpalte As Integer, Optional IndexZeileChild As Integer = -1, Optional IndexSpalteChild As Integer = -1) As Polygon
        Get
            ChildPolygonMattfeld = Nothing
            Try
                If Not IsNumber(Value) Then Return Nothing

                Dim oMatrix As New clsTK25Mattfeld(Value)
                ChildPolygonMattfeld = oMatrix.GetMattfeldItem(IndexZeile, IndexSpalte, IndexZeileChild, IndexSpalteChild).Polygon

            Catch ex As Exception
                ChildPolygonMattfeld = Nothing
            End Try

        End Get
    End Property

    ''' <summary>
    ''' First narrows a copy of the corners to Quadrant through GetChild, then cuts that quadrant
    ''' into 5 columns by 3 rows and returns one field. Quadrant outside 1 to 4 or Minutenfeld
    ''' outside 1 to 15 returns Nothing, so the Select Case below always sets iX and iY.
    ''' </summary>
    ReadOnly Property ChildPolygonMinutenfeld(Quadrant As Integer, Minutenfeld As Integer, Optional ByVal Modus As eMinutenFeldModus = eMinutenFeldModus.Central) As Polygon
        Get
            ChildPolygonMinutenfeld = Nothing
            Try
                Dim oX1, oY1 As Double, oX2, oY2, oX3, oY3 As Double, oX4, oY4 As Double
                oX1 = _X1
                oX2 = _X2
                oX3 = _X3
                oX4 = _X4

                oY1 = _Y1
                oY2 = _Y2
                oY3 = _Y3
                oY4 = _Y4

                If Quadrant < 1 Or Quadrant > 4 Then Return Nothing
                If Minutenfeld < 1 Or Minutenfeld > 15 Then Return Nothing
                If Not GetChild(Quadrant, oX1, oY1, oX2, oY2, oX3, oY3, oX4, oY4) Then Return Nothing

                ' vColumnStep steps one fifth along the edge from corner 4 to corner 3, and
                ' vRowStep one third along the edge from corner 4 to corner 1. Both start at
                ' corner 4, so the field grid is a parallelogram spanned from corner 4.
                Dim vColumnStep As New Vector With {.X = (oX3 - oX4) / 5, .Y = (oY3 - oY4) / 5}
                Dim vRowStep As New Vector With {.X = (oX1 - oX4) / 3, .Y = (oY1 - oY4) / 3}
                Dim iX, iY As Integer

                ' iX is (Minutenfeld - 1) Mod 5 and iY is 2 - (Minutenfeld - 1) \ 5. Fields 1 to 5
                ' are therefore the row farthest from corner 4, toward corner 1, and fields 11 to
                ' 15 are the row that touches corner 4.
                Select Case Minutenfeld
                    Case 1 : iX = 0 : iY = 2
                    Case 2 : iX = 1 : iY = 2
                    Case 3 : iX = 2 : iY = 2
                    Case 4 : iX = 3 : iY = 2
                    Case 5 : iX = 4 : iY = 2

                    Case 6 : iX = 0 : iY = 1
                    Case 7 : iX = 1 : iY = 1
                    Case 8 : iX = 2 : iY = 1
                    Case 9 : iX = 3 : iY = 1
                    Case 10 : iX = 4 : iY = 1

                    Case 11 : iX = 0 : iY = 0
                    Case 12 : iX = 1 : iY = 0
                    Case 13 : iX = 2 : iY = 0
                    Case 14 : iX = 3 : iY = 0
                    Case 15 : iX = 4 : iY = 0
                End Select

                ' Corner 4 is set last because corners 1 to 3 are all offset from its original
                ' value. Example: with corner 4 at (0,0), vColumnStep (2,0) and vRowStep (0,2),
                ' field 8 (iX 2, iY 1) gives (4,4),(6,4),(6,2),(4,2).
                oX1 = oX4 + iX * vColumnStep.X + (iY + 1) * vRowStep.X
                oY1 = oY4 + iX * vColumnStep.Y + (iY + 1) * vRowStep.Y
                oX2 = oX4 + (iX + 1) * vColumnStep.X + (iY + 1) * vRowStep.X
                oY2 = oY4 + (iX + 1) * vColumnStep.Y + (iY + 1) * vRowStep.Y
                oX3 = oX4 + (iX + 1) * vColumnStep.X + iY * vRowStep.X
                oY3 = oY4 + (iX + 1) * vColumnStep.Y + iY * vRowStep.Y
                oX4 = oX4 + iX * vColumnStep.X + iY * vRowStep.X
                oY4 = oY4 + iX * vColumnStep.Y + iY * vRowStep.Y

                ' Nord moves corners 4 and 3 to the midpoints of edges 1–4 and 2–3, keeping the
                ' half on the side of corners 1 and 2. Sued moves corners 1 and 2 instead, and
                ' Central leaves the field whole. In Nord, field 8 from the example above becomes
                ' (4,4),(6,4),(6,3),(4,3).
                Select Case Modus
                    Case eMinutenFeldModus.Nord
                        oX4 = (oX1 + oX4) / 2
                        oY4 = (oY1 + oY4) / 2
                        oX3 = (oX2 + oX3) / 2
                        oY3 = (oY2 + oY3) / 2

                    Case eMinutenFeldModus.Sued
                        oX1 = (oX1 + oX4) / 2
                        oY1 = (oY1 + oY4) / 2
                        oX2 = (oX2 + oX3) / 2
                        oY2 = (oY2 + oY3) / 2

                End Select

                Dim oCoordinates(4) As Coordinate

                oCoordinates(0) = New Coordinate(oX1, oY1)
                oCoordinates(1) = New Coordinate(oX2, oY2)
                oCoordinates(2) = New Coordinate(oX3, oY3)
                oCoordinates(3) = New Coordinate(oX4, oY4)
                oCoordinates(4) = New Coordinate(oX1, oY1)

                ChildPolygonMinutenfeld = Factory.CreatePolygon(oCoordinates)

            Catch ex As Exception
                ChildPolygonMinutenfeld = Nothing
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Reads RasterWert digit by digit from the left and narrows a copy of the corners with
    ''' GetChild for each digit, so each digit picks a quadrant of the previous cell. Example: on
    ''' (0,10),(10,10),(10,0),(0,0), the value 23 first gives quadrant 2, which is
    ''' (5,10),(10,10),(10,5),(5,5). Its quadrant 3 is then (5,7.5),(7.5,7.5),(7.5,5),(5,5).
    ''' </summary>
    ReadOnly Property ChildPolygon(RasterWert As Integer) As Polygon
        Get
            ChildPolygon = Nothing
            Try
                Dim oX1, oY1 As Double, oX2, oY2, oX3, oY3 As Double, oX4, oY4 As Double
                oX1 = _X1
                oX2 = _X2
                oX3 = _X3
                oX4 = _X4

                oY1 = _Y1
                oY2 = _Y2
                oY3 = _Y3
                oY4 = _Y4
                Dim iSub As Integer
                Do
                    If IsNumber(RasterWert.ToString.Substring(0, 1)) Then
                        iSub = RasterWert.ToString.Substring(0, 1)
                        ' A digit outside 1 to 4, including 0, makes GetChild fail and the whole
                        ' result Nothing.
                        If Not GetChild(iSub, oX1, oY1, oX2, oY2, oX3, oY3, oX4, oY4) Then Return Nothing
                        ' The remaining digits are converted back to an Integer. Once none are
                        ' left, RasterWert becomes 0 and the loop ends.
                        If RasterWert.ToString.Length > 1 Then
                            RasterWert = RasterWert.ToString.Substring(1)
                        Else
                            RasterWert = 0
                        End If
                    End If
                Loop Until RasterWert <= 0

                Dim oCoordinates(4) As Coordinate

                oCoordinates(0) = New Coordinate(oX1, oY1)
                oCoordinates(1) = New Coordinate(oX2, oY2)
                oCoordinates(2) = New Coordinate(oX3, oY3)
                oCoordinates(3) = New Coordinate(oX4, oY4)
                oCoordinates(4) = New Coordinate(oX1, oY1)

                ChildPolygon = Factory.CreatePolygon(oCoordinates)

            Catch ex As Exception
                ChildPolygon = Nothing
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Midpoint of two points. GetChild and GetChildRaster use it to split a cell's edges and
    ''' diagonals.
    ''' </summary>
    Private Function GetMiddleCoordinate(oX1 As Double, oY1 As Double, oX2 As Double, oY2 As Double) As Coordinate

        Try


            GetMiddleCoordinate = New Coordinate((oX1 + oX2) / 2, (oY1 + oY2) / 2)

        Catch ex As Exception
            GetMiddleCoordinate = Nothing

        End Try

    End Function
    ''' <summary>
    ''' Same midpoint for two Coordinate objects. A Nothing argument makes the member access throw,
    ''' which returns Nothing.
    ''' </summary>
    Private Function GetMiddleCoordinate(Coord1 As Coordinate, Coord2 As Coordinate) As Coordinate

        Try
            GetMiddleCoordinate = New Coordinate((Coord1.X + Coord2.X) / 2, (Coord1.Y + Coord2.Y) / 2)

        Catch ex As Exception
            GetMiddleCoordinate = Nothing

        End Try

    End Function

    ''' <summary>
    ''' The getter passes corner 1's X, corner 3's Y, corner 2's X and corner 1's Y to Ausdehnung.
    ''' The setter writes an axis-aligned rectangle: corner 1 at (MinX,MaxY), 2 at (MaxX,MaxY), 3 at
    ''' (MaxX,MinY) and 4 at (MinX,MinY).
    ''' </summary>
    Property oExtent As Ausdehnung
        Get
            Return New Ausdehnung(_X1, _Y3, _X2, _Y1)
        End Get
        Set(value As Ausdehnung)


            _X1 = value.MinX
            _X2 = value.MaxX
            _X3 = value.MaxX
            _X4 = value.MinX

            _Y1 = value.MaxY
            _Y2 = value.MaxY
            _Y3 = value.MinY
            _Y4 = value.MinY

            ' CheckRaster acts only if it has not run before. These corners already follow its
            ' order, so it would leave them as they are.
            CheckRaster()

        End Set
    End Property

    ''' <summary>
    ''' Reorders the four stored corners, reading from copies of the original values. The two
    ''' corners with the smallest X become corners 1 and 4, with the larger Y going to 1. The other
    ''' two become corners 2 and 3, with the larger Y going to 2. Example:
    ''' (0,0),(10,10),(0,10),(10,0) becomes (0,10),(10,10),(10,0),(0,0).
    ''' </summary>
    Public Sub CheckRaster()
        Dim dMin As Double = 9999 : Dim d1 As Double, d2 As Double
        Dim id1 As Integer = 0 : Dim id2 As Integer = 0
        Dim ii1 As Integer = 0 : Dim ii2 As Integer = 0
        Dim ox1 As Double = _X1 : Dim oy1 As Double = _Y1
        Dim ox2 As Double = _X2 : Dim oy2 As Double = _Y2
        Dim ox3 As Double = _X3 : Dim oy3 As Double = _Y3
        Dim ox4 As Double = _X4 : Dim oy4 As Double = _Y4

        ' Runs only once: the flag is set at the end, and nothing in this class clears it.
        If _IsRasterChecked = True Then Exit Sub


        ' First pass: id1 is the first corner, in index order, that holds the smallest X.
        dMin = 9999999999999

        If _X1 < dMin Then dMin = _X1
        If _X2 < dMin Then dMin = _X2
        If _X3 < dMin Then dMin = _X3
        If _X4 < dMin Then dMin = _X4

        If _X1 = dMin And id1 = 0 Then
            id1 = 1
        End If
        If _X2 = dMin And id1 = 0 Then
            id1 = 2
        End If
        If _X3 = dMin And id1 = 0 Then
            id1 = 3
        End If
        If _X4 = dMin And id1 = 0 Then
            id1 = 4
        End If

        ' Second pass: id2 is the first of the other three corners that holds the smallest X, so
        ' id2 never equals id1.
        dMin = 9999999999999

        If Not id1 = 1 Then
            If _X1 < dMin Then dMin = _X1
        End If
        If Not id1 = 2 Then
            If _X2 < dMin Then dMin = _X2
        End If
        If Not id1 = 3 Then
            If _X3 < dMin Then dMin = _X3
        End If
        If Not id1 = 4 Then
            If _X4 < dMin Then dMin = _X4
        End If

        If Not id1 = 1 And _X1 = dMin And id2 = 0 Then
            id2 = 1
        End If
        If Not id1 = 2 And _X2 = dMin And id2 = 0 Then
            id2 = 2
        End If
        If Not id1 = 3 And _X3 = dMin And id2 = 0 Then
            id2 = 3
        End If
        If Not id1 = 4 And _X4 = dMin And id2 = 0 Then
            id2 = 4
        End If

        Select Case id1
            Case 1
                d1 = _Y1
            Case 2
                d1 = _Y2
            Case 3
                d1 = _Y3
            Case 4
                d1 = _Y4
        End Select

        Select Case id2
            Case 1
                d2 = _Y1
            Case 2
                d2 = _Y2
            Case 3
                d2 = _Y3
            Case 4
                d2 = _Y4
        End Select

        ' Of the two leftmost corners, the one with the larger Y becomes corner 1 and the other
        ' becomes corner 4. When both have the same Y, id2 goes to corner 1.
        If d1 > d2 Then
            Select Case id1
                Case 1
                    _X1 = ox1 : _Y1 = oy1
                Case 2
                    _X1 = ox2 : _Y1 = oy2
                Case 3
                    _X1 = ox3 : _Y1 = oy3
                Case 4
                    _X1 = ox4 : _Y1 = oy4
            End Select
            Select Case id2
                Case 1
                    _X4 = ox1 : _Y4 = oy1
                Case 2
                    _X4 = ox2 : _Y4 = oy2
                Case 3
                    _X4 = ox3 : _Y4 = oy3
                Case 4
                    _X4 = ox4 : _Y4 = oy4
            End Select
        Else
            Select Case id2
                Case 1
                    _X1 = ox1 : _Y1 = oy1
                Case 2
                    _X1 = ox2 : _Y1 = oy2
                Case 3
                    _X1 = ox3 : _Y1 = oy3
                Case 4
                    _X1 = ox4 : _Y1 = oy4
            End Select
            Select Case id1
                Case 1
                    _X4 = ox1 : _Y4 = oy1
                Case 2
                    _X4 = ox2 : _Y4 = oy2
                Case 3
                    _X4 = ox3 : _Y4 = oy3
                Case 4
                    _X4 = ox4 : _Y4 = oy4
            End Select
        End If

        ' 9999 marks d1 as not yet set, so the loop puts the first remaining corner into ii1 and
        ' d1 and the second into ii2 and d2.
        d1 = 9999
        d2 = 9999

        For i = 1 To 4
            If Not id1 = i And Not id2 = i Then
                If d1 = 9999 Then
                    Select Case i
                        Case 1
                            d1 = oy1
                            ii1 = 1
                        Case 2
                            d1 = oy2
                            ii1 = 2
                        Case 3
                            d1 = oy3
                            ii1 = 3
                        Case 4
                            d1 = oy4
                            ii1 = 4
                    End Select
                Else
                    Select Case i
                        Case 1
                            d2 = oy1
                            ii2 = 1
                        Case 2
                            d2 = oy2
                            ii2 = 2
                        Case 3
                            d2 = oy3
                            ii2 = 3
                        Case 4
                            d2 = oy4
                            ii2 = 4
                    End Select
                End If
            End If

        Next

        ' Of the remaining two corners, the one with the larger Y becomes corner 2 and the other
        ' becomes corner 3. When both have the same Y, ii2 goes to corner 2.
        If d1 > d2 Then
            Select Case ii1
                Case 1
                    _X2 = ox1 : _Y2 = oy1
                Case 2
                    _X2 = ox2 : _Y2 = oy2
                Case 3
                    _X2 = ox3 : _Y2 = oy3
                Case 4
                    _X2 = ox4 : _Y2 = oy4
            End Select
            Select Case ii2
                Case 1
                    _X3 = ox1 : _Y3 = oy1
                Case 2
                    _X3 = ox2 : _Y3 = oy2
                Case 3
                    _X3 = ox3 : _Y3 = oy3
                Case 4
                    _X3 = ox4 : _Y3 = oy4
            End Select
        Else
            Select Case ii2
                Case 1
                    _X2 = ox1 : _Y2 = oy1
                Case 2
                    _X2 = ox2 : _Y2 = oy2
                Case 3
                    _X2 = ox3 : _Y2 = oy3
                Case 4
                    _X2 = ox4 : _Y2 = oy4
            End Select
            Select Case ii1
                Case 1
                    _X3 = ox1 : _Y3 = oy1
                Case 2
                    _X3 = ox2 : _Y3 = oy2
                Case 3
                    _X3 = ox3 : _Y3 = oy3
                Case 4
                    _X3 = ox4 : _Y3 = oy4
            End Select
        End If

        _IsRasterChecked = True
    End Sub

    ''' <summary>
    ''' Finds which quadrant of the ByRef cell contains Point, shrinks the corners to that quadrant
    ''' and returns its number, so GetRasterValue can call it again for the next digit. When no
    ''' quadrant contains the point, or on any exception, it returns -1 and leaves the corners as
    ''' they were.
    ''' </summary>
    Private Function GetChildRaster(ByRef Point As Coordinate, ByRef oX1 As Double, ByRef oY1 As Double, ByRef oX2 As Double, ByRef oY2 As Double,
                                    ByRef oX3 As Double, ByRef oY3 As Double, ByRef oX4 As Double, ByRef oY4 As Double, Optional ByVal ReturnValueIfCenter As Integer = 1) As Integer
        GetChildRaster = -1
        Try
            Dim oList As New List(Of Coordinate)
            oList.Add(New Coordinate(oX1, oY1))
            oList.Add(New Coordinate(oX2, oY2))
            oList.Add(New Coordinate(oX3, oY3))
            oList.Add(New Coordinate(oX4, oY4))
            oList.Add(New Coordinate(oX1, oY1))
            Dim oPolygon As NetTopologySuite.Geometries.Polygon = Factory.CreatePolygon(oList.ToArray)

            ' A point at the cell centre touches all four quadrants, so this branch returns
            ' ReturnValueIfCenter instead of the first match. X is compared to 5 decimals and Y to
            ' 4. A ReturnValueIfCenter outside 1 to 4 is still returned, but GetChild then leaves
            ' the corners unchanged.
            If Math.Round(oPolygon.Centroid.X, 5) = Math.Round(Point.X, 5) And Math.Round(oPolygon.Centroid.Y, 4) = Math.Round(Point.Y, 4) Then
                GetChild(ReturnValueIfCenter, oX1, oY1, oX2, oY2, oX3, oY3, oX4, oY4)
                Return ReturnValueIfCenter
            End If

            ' Quadrants are tested in order 1 to 4. Distance = 0 also counts points on an edge, so
            ' a point on a shared edge goes to the lower number. For quadrant 2, the inner corner
            ' is the midpoint of corners 2 and 4 rather than of 1 and 3, as GetChild uses; the two
            ' are the same point when the cell is a parallelogram.
            For c = 1 To 4
                Select Case c
                    Case 1
                        oList = New List(Of Coordinate)
                        oList.Add(New Coordinate(oX1, oY1))
                        oList.Add(New Coordinate(GetMiddleCoordinate(oX1, oY1, oX2, oY2)))
                        oList.Add(New Coordinate(GetMiddleCoordinate(oX1, oY1, oX3, oY3)))
                        oList.Add(New Coordinate(GetMiddleCoordinate(oX1, oY1, oX4, oY4)))
                        oList.Add(New Coordinate(oX1, oY1))
                        oPolygon = Factory.CreatePolygon(oList.ToArray)

                        If oPolygon.Distance(Factory.CreatePoint(Point)) = 0 Then
                            ' The first four coordinates of the polygon become the new corners, in
                            ' the same 1 to 4 order in which the list was built.
                            oX1 = oPolygon.Coordinates(0).X
                            oY1 = oPolygon.Coordinates(0).Y
                            oX2 = oPolygon.Coordinates(1).X
                            oY2 = oPolygon.Coordinates(1).Y
                            oX3 = oPolygon.Coordinates(2).X
                            oY3 = oPolygon.Coordinates(2).Y
                            oX4 = oPolygon.Coordinates(3).X
                            oY4 = oPolygon.Coordinates(3).Y
                            Return 1
                        End If
                    Case 2
                        oList = New List(Of Coordinate)
                        oList.Add(New Coordinate(GetMiddleCoordinate(oX1, oY1, oX2, oY2)))
                        oList.Add(New Coordinate(oX2, oY2))
                        oList.Add(New Coordinate(GetMiddleCoordinate(oX2, oY2, oX3, oY3)))
                        oList.Add(New Coordinate(GetMiddleCoordinate(oX2, oY2, oX4, oY4)))
                        oList.Add(New Coordinate(GetMiddleCoordinate(oX1, oY1, oX2, oY2)))
                        oPolygon = Factory.CreatePolygon(oList.ToArray)

                        If oPolygon.Distance(Factory.CreatePoint(Point)) = 0 Then
                            oX1 = oPolygon.Coordinates(0).X
                            oY1 = oPolygon.Coordinates(0).Y
                            oX2 = oPolygon.Coordinates(1).X
                            oY2 = oPolygon.Coordinates(1).Y
                            oX3 = oPolygon.Coordinates(2).X
                            oY3 = oPolygon.Coordinates(2).Y
                            oX4 = oPolygon.Coordinates(3).X
                            oY4 = oPolygon.Coordinates(3).Y
                            Return 2
                        End If
                    Case 3
                        oList = New List(Of Coordinate)
                        oList.Add(New Coordinate(GetMiddleCoordinate(oX1, oY1, oX4, oY4)))
                        oList.Add(New Coordinate(GetMiddleCoordinate(oX2, oY2, oX4, oY4)))
                        oList.Add(New Coordinate(GetMiddleCoordinate(oX3, oY3, oX4, oY4)))
                        oList.Add(New Coordinate(oX4, oY4))
                        oList.Add(New Coordinate(GetMiddleCoordinate(oX1, oY1, oX4, oY4)))
                        oPolygon = Factory.CreatePolygon(oList.ToArray)

                        If oPolygon.Distance(Factory.CreatePoint(Point)) = 0 Then
                            oX1 = oPolygon.Coordinates(0).X
                            oY1 = oPolygon.Coordinates(0).Y
                            oX2 = oPolygon.Coordinates(1).X
                            oY2 = oPolygon.Coordinates(1).Y
                            oX3 = oPolygon.Coordinates(2).X
                            oY3 = oPolygon.Coordinates(2).Y
                            oX4 = oPolygon.Coordinates(3).X
                            oY4 = oPolygon.Coordinates(3).Y
                            Return 3
                        End If
                    Case 4
                        oList = New List(Of Coordinate)
                        oList.Add(New Coordinate(GetMiddleCoordinate(oX1, oY1, oX3, oY3)))
                        oList.Add(New Coordinate(GetMiddleCoordinate(oX2, oY2, oX3, oY3)))
                        oList.Add(New Coordinate(oX3, oY3))
                        oList.Add(New Coordinate(GetMiddleCoordinate(oX3, oY3, oX4, oY4)))
                        oList.Add(New Coordinate(GetMiddleCoordinate(oX1, oY1, oX3, oY3)))
                        oPolygon = Factory.CreatePolygon(oList.ToArray)

                        If oPolygon.Distance(Factory.CreatePoint(Point)) = 0 Then
                            oX1 = oPolygon.Coordinates(0).X
                            oY1 = oPolygon.Coordinates(0).Y
                            oX2 = oPolygon.Coordinates(1).X
                            oY2 = oPolygon.Coordinates(1).Y
                            oX3 = oPolygon.Coordinates(2).X
                            oY3 = oPolygon.Coordinates(2).Y
                            oX4 = oPolygon.Coordinates(3).X
                            oY4 = oPolygon.Coordinates(3).Y
                            Return 4
                        End If
                End Select
            Next
            GetChildRaster = -1

        Catch ex As Exception
            GetChildRaster = -1

        End Try

    End Function
    ''' <summary>
    ''' Returns the quadrant code of the point as an Integer of up to Length digits, each 1 to 4.
    ''' Length 0 gives 0, and lengths above 8 are cut to 8. A blank PROJ4 means the point is already
    ''' in the item's projection.
    ''' </summary>
    Function GetRasterValue(X As Double, Y As Double, Optional ByVal PROJ4 As String = "", Optional ByVal Length As Integer = 4, Optional ByVal ReturnValueIfCenter As Integer = 1) As Integer
        If Length = 0 Then Return 0
        If PROJ4 = "" Then PROJ4 = _PROJ4
        If Length > 8 Then Length = 8

        ' _Source and _Target are set on every call, so each call compares the systems it is
        ' given.
        _Source = New clsCoordinateSystem(_PROJ4)
        _Target = New clsCoordinateSystem(PROJ4)
        ' When _Source returns False for the target string, the point is projected from the
        ' caller's projection into the item's. A failed projection returns 0.
        If Not _Source(_Target.PROJ4String) Then
            If Not New clsProjection().ProjectPointUngerundet(X, Y, PROJ4, _PROJ4) Then Return 0
        End If

        Dim oPoint As New Coordinate(X, Y)
        Dim iChild As Integer, oRasterAdd As String = ""
        Dim oX1, oY1 As Double, oX2, oY2 As Double, oX3, oY3 As Double, oX4, oY4 As Double

        oX1 = _X1 : oX2 = _X2 : oX3 = _X3 : oX4 = _X4
        oY1 = _Y1 : oY2 = _Y2 : oY3 = _Y3 : oY4 = _Y4

        ' The loop ends when a level finds no quadrant or when the code reaches Length digits.
        ' A centre hit narrows the corners to quadrant ReturnValueIfCenter, of which the point
        ' is then a corner. With the default of 1 and Length 4, a point at the cell centre
        ' gives 1444.
        Do
            iChild = GetChildRaster(oPoint, oX1, oY1, oX2, oY2, oX3, oY3, oX4, oY4, ReturnValueIfCenter)

            If iChild > -1 Then
                oRasterAdd = oRasterAdd & iChild
            Else
                Exit Do

            End If

        Loop Until oRasterAdd.Length >= Length

        ' A point outside the cell stops at the first level with an empty string. A partial code
        ' from a later level that finds no quadrant is handed to IsNumber as it stands, and a
        ' result that IsNumber rejects returns 0.
        If IsNumber(oRasterAdd) Then Return oRasterAdd
        Return 0
    End Function
    ''' <summary>
    ''' Walks the digits of RasterValue from the left through GetChild on copies of the corners,
    ''' then returns the centre of the cell reached. The centre is projected into PROJ4 when that
    ''' differs from the item's projection. Descent stops at the first digit GetChild rejects and
    ''' keeps the cell reached so far, so the value 0 gives the centre of the whole item.
    ''' </summary>
    Function GetRasterCenter(RasterValue As Integer, Optional ByVal PROJ4 As String = "") As Coordinate

        Dim RasterValueRest As String = RasterValue
        Dim RasterValueCurrent As String

        Dim oX1, oY1 As Double, oX2, oY2 As Double, oX3, oY3 As Double, oX4, oY4 As Double

        oX1 = _X1 : oX2 = _X2 : oX3 = _X3 : oX4 = _X4
        oY1 = _Y1 : oY2 = _Y2 : oY3 = _Y3 : oY4 = _Y4

        Do
            RasterValueCurrent = Left(RasterValueRest, 1)
            RasterValueRest = Right(RasterValueRest, Len(RasterValueRest) - 1)
        Loop Until Not GetChild(RasterValueCurrent, oX1, oY1, oX2, oY2, oX3, oY3, oX4, oY4) Or RasterValueRest.Length <= 0

        ' The centre is the mean of the two diagonal midpoints. Example: the cell
        ' (5,10),(10,10),(10,5),(5,5) gives (7.5,7.5) from both diagonals.
        Dim oM1X As Double = (oX1 + oX3) / 2
        Dim oM1Y As Double = (oY1 + oY3) / 2
        Dim oM2X As Double = (oX2 + oX4) / 2
        Dim oM2Y As Double = (oY2 + oY4) / 2

        oM1X = (oM1X + oM2X) / 2
        oM1Y = (oM1Y + oM2Y) / 2

        If PROJ4 = "" Then PROJ4 = _PROJ4

        _Source = New clsCoordinateSystem(_PROJ4)
        _Target = New clsCoordinateSystem(PROJ4)
        If Not _Source(_Target.PROJ4String) Then
            ' Unlike GetRasterValue, this projects from the item's projection into the caller's,
            ' and a failed projection returns Nothing.
            If Not New clsProjection().ProjectPoint(oM1X, oM1Y, _PROJ4, PROJ4) Then Return Nothing
        End If

        Return New Coordinate(oM1X, oM1Y)
    End Function

    ''' <summary>
    ''' Shrinks the ByRef corners to the given quadrant. Any value outside 1 to 4, or an
    ''' exception, returns False and leaves the corners untouched. Quadrant 1 keeps corner 1, 2
    ''' keeps corner 2, 3 keeps corner 4 and 4 keeps corner 3. Example: with
    ''' (0,10),(10,10),(10,0),(0,0), quadrant 2 gives (5,10),(10,10),(10,5),(5,5).
    ''' </summary>
    Private Function GetChild(ByRef Quadrant As Integer, ByRef oX1 As Double, ByRef oY1 As Double, ByRef oX2 As Double, ByRef oY2 As Double, ByRef oX3 As Double, ByRef oY3 As Double, ByRef oX4 As Double, ByRef oY4 As Double) As Boolean
        If Quadrant < 1 Or Quadrant > 4 Then Return False

        Try
            Dim oCoord As Coordinate
            Select Case Quadrant
                Case 1
                    oX1 = oX1 : oY1 = oY1
                    oCoord = GetMiddleCoordinate(oX1, oY1, oX2, oY2) : oX2 = oCoord.X : oY2 = oCoord.Y
                    oCoord = GetMiddleCoordinate(oX1, oY1, oX3, oY3) : oX3 = oCoord.X : oY3 = oCoord.Y
                    oCoord = GetMiddleCoordinate(oX1, oY1, oX4, oY4) : oX4 = oCoord.X : oY4 = oCoord.Y
                    Return True
                Case 2
                    ' Corner 4 is taken from the midpoint of the original corners 1 and 3 before
                    ' corner 1 is overwritten. In the other cases, each midpoint uses the kept
                    ' corner, which does not change, and the corner being replaced before it is
                    ' overwritten.
                    oCoord = GetMiddleCoordinate(oX1, oY1, oX3, oY3) : oX4 = oCoord.X : oY4 = oCoord.Y
                    oX2 = oX2 : oY2 = oY2
                    oCoord = GetMiddleCoordinate(oX1, oY1, oX2, oY2) : oX1 = oCoord.X : oY1 = oCoord.Y
                    oCoord = GetMiddleCoordinate(oX2, oY2, oX3, oY3) : oX3 = oCoord.X : oY3 = oCoord.Y
                    Return True
                Case 3
                    oCoord = GetMiddleCoordinate(oX1, oY1, oX4, oY4) : oX1 = oCoord.X : oY1 = oCoord.Y
                    oCoord = GetMiddleCoordinate(oX2, oY2, oX4, oY4) : oX2 = oCoord.X : oY2 = oCoord.Y
                    oCoord = GetMiddleCoordinate(oX3, oY3, oX4, oY4) : oX3 = oCoord.X : oY3 = oCoord.Y
                    oX4 = oX4 : oY4 = oY4
                    Return True
                Case 4
                    oCoord = GetMiddleCoordinate(oX1, oY1, oX3, oY3) : oX1 = oCoord.X : oY1 = oCoord.Y
                    oCoord = GetMiddleCoordinate(oX2, oY2, oX3, oY3) : oX2 = oCoord.X : oY2 = oCoord.Y
                    oX3 = oX3 : oY3 = oY3
                    oCoord = GetMiddleCoordinate(oX3, oY3, oX4, oY4) : oX4 = oCoord.X : oY4 = oCoord.Y
                    Return True
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            Return False
        End Try


    End Function

End Class
