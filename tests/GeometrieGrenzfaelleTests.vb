Imports NORNERIO.Standard.WebTile.Geometrie

''' <summary>
''' Edge cases of clsFunctions: map objects turned into geometries, degree texts, nearest points,
''' ring orientation, extents, centre points and angles.
''' </summary>
Public Class GeometrieGrenzfaelleTests

    Private Shared ReadOnly Fabrik As New GeometryFactory()

    <Fact>
    Public Sub OffenerLinienzugBleibtOffen()
        ' A plain Linienzug, not a Vieleck, must become an open LineString with all three points
        ' and no added closing point.
        Dim Zug As New WebTile.Steuerung.Linienzug(New List(Of PunktLatLng) From {New PunktLatLng(0, 0), New PunktLatLng(0, 1), New PunktLatLng(1, 1)})
        Dim Linie As LineString = New clsFunctions().MapObjectToGeometry(Zug)
        Assert.Equal(3, Linie.NumPoints)
        Assert.False(Linie.IsClosed)
    End Sub

    <Fact>
    Public Sub GradUebertragGehtVonNullWeg()
        ' -48.99999 is 0.036'' short of 49°; that rounds to 00'', and the carry must reach the
        ' degrees, giving 49° 00' 00'' and not 48° 60'. Negative latitudes read S, negative
        ' longitudes W.
        Assert.Equal("49° 00' 00'' S", clsFunctions.Dezimalgrad2GradString(-48.99999, True))
        Assert.Equal("1° 00' 00'' W", clsFunctions.Dezimalgrad2GradString(-0.99999, False))
        Assert.Equal("49° 00' 00'' S", clsFunctions.Dezimalgrad2GradString(-48.99999, clsFunctions.eNotationGeographischeKoordinaten.Grad_Minute_Sekunde, True, False))
        Assert.StartsWith("49° 00' ", clsFunctions.Dezimalgrad2GradString(-48.99999, clsFunctions.eNotationGeographischeKoordinaten.Grad_Minute_DezimalSekunde, True, True))
    End Sub

    ' Left-out sixtieths add nothing, also to a text read; rounded decimal seconds of 31 to 59 stay in their minute.
    <Fact>
    Public Sub GradOhneSechzigstelUndGerundeteSekunden()
        ' 48 + 8/60 + 15/3600 = 48.1375.
        Assert.Equal(48.1375, clsFunctions.Grad2Dezimalgrad(48, 8, 15), 12)
        Dim X, Y As Double
        Assert.True(clsFunctions.String2Dezimalgrad("N52°00'07'' E9°00'07''", X, Y))
        ' 7/3600 is about 0.001944; the asserted values are that figure cut to four decimal
        ' places, compared exactly.
        Assert.Equal({9.0019, 52.0019}, {X, Y})
        ' 0.3755° is 22.53', and 0.53' is 31.8'', which rounds to 32'' and stays in minute 22;
        ' Replace makes the check work whatever decimal sign the culture uses.
        Assert.Equal("52° 22' 32.00000'' N", clsFunctions.Dezimalgrad2GradString(52.3755, clsFunctions.eNotationGeographischeKoordinaten.Grad_Minute_DezimalSekunde, True, True).Replace(",", "."))
    End Sub

    <Fact>
    Public Sub GenauerTrefferAufStuetzpunkt()
        Dim Linie = Fabrik.CreateLineString({New Coordinate(0, 0), New Coordinate(10, 0), New Coordinate(20, 0)})
        ' A point exactly on the first vertex must give index 0.
        Assert.Equal(0, clsFunctions.GetClosestPointIndex(Linie, Fabrik.CreatePoint(New Coordinate(0, 0))))
    End Sub

    <Fact>
    Public Sub UhrzeigersinnMitMinimumBeiXNull()
        ' The diamond runs bottom, left, top, right, which is clockwise; its leftmost vertex sits
        ' at X = 0.
        Dim Ring = Fabrik.CreatePolygon({New Coordinate(1, 0), New Coordinate(0, 1), New Coordinate(1, 2), New Coordinate(2, 1), New Coordinate(1, 0)})
        Assert.True(clsFunctions.IsClockwise(Ring))
    End Sub

    <Fact>
    Public Sub LeereAusdehnungWaechst()
        Dim Ausdehnung As New Ausdehnung()
        ' A new, empty Ausdehnung must take the point as both corners instead of keeping its
        ' starting bounds.
        Call New clsFunctions().AddToExtent(Ausdehnung, Fabrik.CreatePoint(New Coordinate(3, 4)))
        Assert.Equal(New Ausdehnung(3, 4, 3, 4), Ausdehnung)
    End Sub

    <Fact>
    Public Sub MittelpunktEinerLinie()
        Dim Funktionen As New clsFunctions()
        ' The centre lies halfway along the length: this line is √101 long, and half of it ends at
        ' (0.5, 5).
        Dim Schraeg = Funktionen.GetCenterPoint(Fabrik.CreateLineString({New Coordinate(0, 0), New Coordinate(1, 10)}))
        Assert.Equal(0.5, Schraeg.X, 6)
        Assert.Equal(5.0, Schraeg.Y, 6)
        ' Half of the length 10 ends at 5, inside the first segment, not at the vertex at 7.
        Dim Senkrecht = Funktionen.GetCenterPoint(Fabrik.CreateLineString({New Coordinate(0, 0), New Coordinate(0, 7), New Coordinate(0, 10)}))
        Assert.Equal(0.0, Senkrecht.X, 6)
        Assert.Equal(5.0, Senkrecht.Y, 6)
        ' Half the length ends exactly on the middle vertex.
        Assert.Equal(New Coordinate(2, 0), Funktionen.GetCenterPoint(Fabrik.CreateLineString({New Coordinate(0, 0), New Coordinate(2, 0), New Coordinate(2, 2)})))
    End Sub

    ' Two 1 km squares in UTM 32; the point lies 200 m from the first and 800 m from the second.
    <Fact>
    Public Sub NaechsterTeilInProjiziertenKoordinaten()
        Dim Teile = Fabrik.CreateMultiPolygon({
            CType(Fabrik.ToGeometry(New Envelope(500000, 501000, 5800000, 5801000)), Polygon),
            CType(Fabrik.ToGeometry(New Envelope(502000, 503000, 5800000, 5801000)), Polygon)})
        ' The answer is the nearest point on the first square's right edge, at the same Y as the
        ' point.
        Assert.Equal(New Coordinate(501000, 5800500), New clsFunctions().GetClosestPoint(Teile, New Coordinate(501200, 5800500)))
    End Sub

    ' Diagonal directions go through CourseAngle and the quadrant adjustments of GetAngle.
    <Theory>
    <InlineData(1, 1, 45)>
    <InlineData(1, -1, 135)>
    <InlineData(-1, -1, -135)>
    <InlineData(-1, 1, -45)>
    Public Sub WinkelInAllenQuadranten(dx As Double, dy As Double, Erwartet As Double)
        ' Angles count clockwise from north (+Y), so the two eastern diagonals give 45 and 135 and
        ' the two western ones -45 and -135.
        Assert.Equal(Erwartet, New clsFunctions().GetAngle(10, 50, 10 + dx, 50 + dy), 9)
    End Sub

End Class
