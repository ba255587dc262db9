' Converts between coordinates and numbered grid cells: TK25 cells on a geographic grid of 1/6
' degree by 0.1 degree, and LAEA cells on metric 1 km and 10 km grids. Each Num function turns a
' coordinate into a cell number, and each Extent function turns a number back into its Ausdehnung.
' A number from GetTK25Num, passed to GetTK25Extent, gives back the cell that holds the point.
' GetRasterItemTKOrLAEA wraps such an extent in a clsRasterItem. GetRasterValue and
' GetRasterQuadrant split an extent into quadrants through GetChildRaster, which shrinks the
' extent it is given in place.
Imports NetTopologySuite
Imports NetTopologySuite.Geometries

Public Class clsRasterFunctions

    ''' <summary>
    ''' Builds a raster item whose corners run clockwise from the top left: 1 is (MinX, MaxY), 2 is
    ''' (MaxX, MaxY), 3 is (MaxX, MinY) and 4 is (MinX, MinY). A missing extent or any exception,
    ''' including one from CheckRaster, gives Nothing instead of a partly filled item.
    ''' </summary>
    Public Shared Function GetRasterItemTKOrLAEA(Value As String, Extent As Ausdehnung, IsLAEARaster As Boolean) As clsRasterItem

        Dim NewItem As New clsRasterItem

        Try
            If Extent Is Nothing Then Return Nothing
            With NewItem
                .Name = Value
                .Value = Value
                .X1 = Extent.MinX
                .X2 = Extent.MaxX
                .X3 = Extent.MaxX
                .X4 = Extent.MinX
                .Y1 = Extent.MaxY
                .Y2 = Extent.MaxY
                .Y3 = Extent.MinY
                .Y4 = Extent.MinY
                If IsLAEARaster Then
                    .PROJ4 = clsCoordinateSystems.Proj4_LAEA
                    .RasterSystemGUID = "F03D4475-DBE3-4B01-94E4-11175C754D3F"
                    .RasterSystemName = "ETRS-LAEA Raster (Deutschland, 10 km)"
                Else
                    .PROJ4 = clsCoordinateSystems.Proj4_TK25
                    .RasterSystemGUID = "C68DBA3A-5072-4818-82C0-570591084306"
                    .RasterSystemName = "TK 25 Deutschland"
                End If
            End With
            NewItem.CheckRaster()
            Return NewItem
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the cell number as row * 100 + column, or 0 when the point lies off the grid. For
    ''' example, (6.9, 52.45) gives column floor(1.0667 / 0.1667) + 1 = 7 and row floor(2.65 / 0.1)
    ''' + 9 = 35, so the result is 3507.
    ''' </summary>
    Public Shared Function GetTK25Num(GeoX As Double, GeoY As Double) As Integer

        Dim MinX As Double = 5.833333333333333
        Dim MaxY As Double = 55.1
        Dim StepX As Double = 0.16666666666666666
        Dim StepY As Double = 0.1
        Dim X As Integer
        Dim Y As Integer

        ' NaN and infinite inputs would make the Floor and CInt steps below fail or overflow, so
        ' they return 0 first.
        If Double.IsNegativeInfinity(GeoX) Then Return 0
        If Double.IsNegativeInfinity(GeoY) Then Return 0
        If Double.IsNaN(GeoX) Then Return 0
        If Double.IsNaN(GeoY) Then Return 0
        If Double.IsPositiveInfinity(GeoX) Then Return 0
        If Double.IsPositiveInfinity(GeoY) Then Return 0

        If GeoX < MinX Then Return 0
        If GeoY > MaxY Then Return 0

        X = CInt(Math.Floor((GeoX - MinX) / StepX)) + 1
        ' Rows start at 9, not 1, so the top row is 9 and GetTK25Extent subtracts 8 to undo this.
        Y = CInt(Math.Floor((MaxY - GeoY) / StepY)) + 9
        If X > 59 Then Return 0
        If Y > 88 Then Return 0
        If Y * 100 + X < 100 Then Return 0
        If Y * 100 + X > 10000 Then Return 0
        Return Y * 100 + X

    End Function

    ''' <summary>
    ''' Encodes the kilometre indices as nine digits, a leading 1 then four X digits then four Y
    ''' digits. For example, (4321500, 3210999) gives X 4321 and Y 3210, which makes 143213210. The
    ''' range checks keep both indices at exactly four digits.
    ''' </summary>
    Public Shared Function GetLAEA1Num(LAEAX As Double, LAEAY As Double) As Integer

        Dim X As Integer
        Dim Y As Integer

        If LAEAX < 1000000.0# Then Return 0
        If LAEAX > 9999999.0# Then Return 0
        If LAEAY < 1000000.0# Then Return 0
        If LAEAY > 9999999.0# Then Return 0

        X = CInt(Math.Floor(LAEAX / 1000.0#))
        Y = CInt(Math.Floor(LAEAY / 1000.0#))

        Return 100000000 + X * 10000 + Y

    End Function

    ''' <summary>
    ''' Same scheme for 10 km cells, with eight digits: the prefix 10, then three X digits, then
    ''' three Y digits. For example, (4321500, 3210999) gives 10432321.
    ''' </summary>
    Public Shared Function GetLAEA10Num(LAEAX As Double, LAEAY As Double) As Integer

        Dim X As Integer
        Dim Y As Integer

        If LAEAX < 1000000.0# Then Return 0
        If LAEAX > 9999999.0# Then Return 0
        If LAEAY < 1000000.0# Then Return 0
        If LAEAY > 9999999.0# Then Return 0

        X = CInt(Math.Floor(LAEAX / 10000.0#))
        Y = CInt(Math.Floor(LAEAY / 10000.0#))

        Return 10000000 + X * 1000 + Y

    End Function

    ''' <summary>
    ''' Splits the number into row and column by its digits, since the last two digits are always
    ''' the column. For example, 3507 gives row 35 and column 7, so the cell spans 6.8333 to 7.0
    ''' east and 52.4 to 52.5 north, the cell that holds the GetTK25Num example point.
    ''' </summary>
    Public Shared Function GetTK25Extent(TK25Num As Integer) As Ausdehnung

        Dim MinX As Double = 5.833333333333333
        Dim MaxY As Double = 55.1
        Dim StepX As Double = 0.16666666666666666
        Dim StepY As Double = 0.1
        Dim X As Integer
        Dim Y As Integer
        Dim aMinX As Double = 0.0#
        Dim aMaxX As Double = 0.0#
        Dim aMinY As Double = 0.0#
        Dim aMaxY As Double = 0.0#

        Try

            ' Numbers outside three or four digits cannot come from GetTK25Num, so they give
            ' Nothing.
            If TK25Num.ToString.Length < 3 Then Return Nothing
            If TK25Num.ToString.Length > 4 Then Return Nothing

            If TK25Num.ToString.Length = 3 Then
                X = CInt(TK25Num.ToString.Substring(1, 2))
                Y = CInt(TK25Num.ToString.Substring(0, 1))
            Else
                X = CInt(TK25Num.ToString.Substring(2, 2))
                Y = CInt(TK25Num.ToString.Substring(0, 2))

            End If

            aMinX = MinX + (X - 1) * StepX
            aMaxX = aMinX + StepX
            aMinY = MaxY - (Y - 8) * StepY
            ' For example, cell 901 covers 5.8333 to 6.0 east and 55.0 to 55.1 north.
            aMaxY = aMinY + StepY

            Return New Ausdehnung(aMinX, aMinY, aMaxX, aMaxY)

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reverses GetLAEA10Num: characters 2 to 4 give X and characters 5 to 7 give Y, in units of 10
    ''' km. For example, 10432321 gives 4320000 to 4330000 by 3210000 to 3220000.
    ''' </summary>
    Public Shared Function GetLAEA10Extent(LAEA10Num As Long) As Ausdehnung

        Dim aMinX As Double = 0.0#
        Dim aMaxX As Double = 0.0#
        Dim aMinY As Double = 0.0#
        Dim aMaxY As Double = 0.0#

        Try

            If LAEA10Num < 10000000 Then Return Nothing
            If LAEA10Num > 10999999 Then Return Nothing

            Dim X As Integer = CInt(LAEA10Num.ToString.Substring(2, 3))
            Dim Y As Integer = CInt(LAEA10Num.ToString.Substring(5, 3))

            aMinX = X * 10000
            aMaxX = aMinX + 10000
            aMinY = Y * 10000
            aMaxY = aMinY + 10000

            Return New Ausdehnung(aMinX, aMinY, aMaxX, aMaxY)

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reverses GetLAEA1Num: characters 1 to 4 give X and characters 5 to 8 give Y, in units of 1
    ''' km. For example, 143213210 gives 4321000 to 4322000 by 3210000 to 3211000.
    ''' </summary>
    Public Shared Function GetLAEA1Extent(LAEA1Num As Long) As Ausdehnung

        Dim aMinX As Double = 0.0#
        Dim aMaxX As Double = 0.0#
        Dim aMinY As Double = 0.0#
        Dim aMaxY As Double = 0.0#

        Try

            If LAEA1Num < 100000000 Then Return Nothing
            If LAEA1Num > 199999999 Then Return Nothing


            Dim X As Integer = CInt(LAEA1Num.ToString.Substring(1, 4))
            Dim Y As Integer = CInt(LAEA1Num.ToString.Substring(5, 4))

            aMinX = X * 1000
            aMaxX = aMinX + 1000
            aMinY = Y * 1000
            aMaxY = aMinY + 1000

            Return New Ausdehnung(aMinX, aMinY, aMaxX, aMaxY)

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Accepts a code such as "E432N321" by removing the compass letters, then picks the grid by
    ''' the number of digits left. "432321" becomes 10432321 and is read as a 10 km cell, while
    ''' "43213210" becomes 143213210 and is read as a 1 km cell. Seven digits make an eight-digit
    ''' number below the 1 km range, and fewer than six digits make one below the 10 km range, so
    ''' both give Nothing.
    ''' </summary>
    Public Shared Function GetLAEAExtent(LAEA As String) As Ausdehnung

        Dim myLAEA As String = ""

        myLAEA = LAEA.Trim.ToUpper

        myLAEA = myLAEA.Replace("E", "").Replace("S", "").Replace("W", "").Replace("N", "").Replace("O", "")

        If Not IsNumeric(myLAEA) Then

            Return Nothing

        ElseIf myLAEA.Length > 6 Then

            Return GetLAEA1Extent(CLng("1" & myLAEA))

        Else

            Return GetLAEA10Extent(CLng("10" & myLAEA))

        End If

    End Function

    ''' <summary>
    ''' Builds a number from quadrant digits 1 to 4, one per level of halving, coarsest first, until
    ''' there are RasterLength digits. The loop tests its condition at the end, so a length of zero
    ''' or less still yields one digit. With more than nine digits the value can exceed the Integer
    ''' range, and the catch then returns 0.
    ''' </summary>
    Public Shared Function GetRasterValue(X As Double, Y As Double, RasterExtent As Ausdehnung, RasterLength As Integer) As Integer

        Dim SBValue As New System.Text.StringBuilder
        Dim Quadrant As Integer
        Dim Extent As Ausdehnung

        Try

            If RasterExtent Is Nothing Then Return 0

            ' Works on a copy because GetChildRaster shrinks the extent it receives, and the
            ' caller's extent must stay unchanged.
            Extent = New Ausdehnung(RasterExtent.MinX, RasterExtent.MinY, RasterExtent.MaxX, RasterExtent.MaxY)

            Do

                Quadrant = GetChildRaster(Extent, X, Y)

                ' A 0 means the split failed, so the digits gathered so far are kept.
                If Quadrant = 0 Then Exit Do

                SBValue.Append(Quadrant.ToString)

            Loop While SBValue.Length < RasterLength

            ' An empty builder is not numeric, so a failure at the first level returns 0.
            If Not IsNumeric(SBValue.ToString) Then Return 0

            Return CInt(SBValue.ToString)

        Catch ex As Exception
            Return 0
        End Try


    End Function

    ''' <summary>
    ''' Gives only the first-level quadrant of the point, on a copy so that the caller's extent
    ''' stays unchanged.
    ''' </summary>
    Public Shared Function GetRasterQuadrant(X As Double, Y As Double, RasterExtent As Ausdehnung) As Integer

        Dim Extent As Ausdehnung

        Try

            If RasterExtent Is Nothing Then Return 0

            Extent = New Ausdehnung(RasterExtent.MinX, RasterExtent.MinY, RasterExtent.MaxX, RasterExtent.MaxY)
            Return GetChildRaster(Extent, X, Y)

        Catch ex As Exception
            Return 0
        End Try

    End Function
    ''' <summary>
    ''' Picks the quadrant whose centre lies nearest the point, numbered 1 top left, 2 top right, 3
    ''' bottom left and 4 bottom right. It then shrinks RasterExtent to that quadrant, which lets
    ''' repeated calls walk down the levels. For example, on 0 to 100 in both axes, the point (80,
    ''' 30) lies nearest the centre (75, 25), so the result is 4 and the extent becomes 50 to 100 by
    ''' 0 to 50. A point outside the extent still gets its nearest quadrant.
    ''' </summary>
    Private Shared Function GetChildRaster(ByRef RasterExtent As Ausdehnung, X As Double, Y As Double) As Integer

        Dim Mittelpunkt As Coordinate = RasterExtent.Mitte

        Dim a1MinX As Double
        Dim a1MinY As Double
        Dim a1MaxX As Double
        Dim a1MaxY As Double
        Dim Diff1 As Double = 0.0#
        Dim DiffY As Double
        Dim DiffX As Double
        Dim Dist As Double = -1.0#
        Dim RasterId As Integer = 0
        Dim a2MinX As Double
        Dim a2MinY As Double
        Dim a2MaxX As Double
        Dim a2MaxY As Double

        Try

            If RasterExtent Is Nothing Then Return 0

            ' Each quadrant centre lies halfway between the midpoint and an edge, so the a1 values
            ' are the upper centres and the a2 values are the lower centres.
            a1MinX = (RasterExtent.MinX + Mittelpunkt.X) / 2
            a1MaxX = (RasterExtent.MaxX + Mittelpunkt.X) / 2
            a2MinX = a1MinX
            a2MaxX = a1MaxX
            a1MaxY = (RasterExtent.MaxY + Mittelpunkt.Y) / 2
            a2MinY = (RasterExtent.MinY + Mittelpunkt.Y) / 2
            a1MinY = a1MaxY
            a2MaxY = a2MinY

            For i As Integer = 1 To 4

                Select Case i

                    Case 1
                        DiffX = a1MinX - X
                        DiffY = a1MaxY - Y

                    Case 2
                        DiffX = a1MaxX - X
                        DiffY = a1MinY - Y

                    Case 3
                        DiffX = a2MinX - X
                        DiffY = a2MinY - Y

                    Case 4
                        DiffX = a2MaxX - X
                        DiffY = a2MaxY - Y

                End Select

                DiffX = DiffX * DiffX
                DiffY = DiffY * DiffY
                Diff1 = Math.Sqrt(DiffX + DiffY)

                ' The comparison is strict, so on a tie the lower number wins; a point exactly on
                ' the vertical midline goes to the left quadrant.
                If RasterId = 0 Or Diff1 < Dist Then
                    RasterId = i
                    Dist = Diff1
                End If

            Next

            Select Case RasterId

                Case 1
                    RasterExtent.SetzeWerte(RasterExtent.MinX, Mittelpunkt.Y, Mittelpunkt.X, RasterExtent.MaxY)

                Case 2
                    RasterExtent.SetzeWerte(Mittelpunkt.X, Mittelpunkt.Y, RasterExtent.MaxX, RasterExtent.MaxY)

                Case 3
                    RasterExtent.SetzeWerte(RasterExtent.MinX, RasterExtent.MinY, Mittelpunkt.X, Mittelpunkt.Y)

                Case 4
                    RasterExtent.SetzeWerte(Mittelpunkt.X, RasterExtent.MinY, RasterExtent.MaxX, Mittelpunkt.Y)

            End Select

            Return RasterId

        Catch ex As Exception
            Return 0
        End Try

    End Function

End Class
