''' <summary>
''' Edge cases of raster cells: corners given in another order, the value at a cell centre with the
''' point in LAEA metres or in WGS84, and a lower-case letter in a Mattfeld text.
''' </summary>
Public Class RasterGrenzfaelleTests

    <Fact>
    Public Sub EckenAbUntenRechtsGebenGueltigesVieleck()
        ' The corners start at the bottom right and run clockwise, so CheckRaster has to reorder
        ' them before Polygon is valid.
        Dim Zelle As New clsRasterItem With {.X1 = 10, .Y1 = 0, .X2 = 0, .Y2 = 0, .X3 = 0, .Y3 = 10, .X4 = 10, .Y4 = 10}
        Zelle.CheckRaster()
        Assert.True(Zelle.Polygon.IsValid)
    End Sub

    <Fact>
    Public Sub RasterwertNachRastermitteInAnderemSystem()
        Dim Zelle = New clsFunctions().GetLAEA10Item(10.05, 52.05, clsCoordinateSystems.Proj4_WGS84)
        Assert.NotNull(Zelle.GetRasterCenter(1))
        Assert.Equal(1444, Zelle.GetRasterValue(10.05, 52.05, clsCoordinateSystems.Proj4_WGS84))
    End Sub

    ' A point at the cell centre lies in quadrant 1 and there at its inner corner, as in clsRasterFunctions
    <Fact>
    Public Sub RasterwertDerZellmitte()
        ' Cell 10432321 spans 4320000 to 4330000 and 3210000 to 3220000, so (4325000, 3215000) is
        ' its centre.
        Dim Zelle = New clsFunctions().GetLAEA10Item(10432321)
        Assert.Equal(1444, Zelle.GetRasterValue(4325000, 3215000))
        Assert.Equal(1444, clsRasterFunctions.GetRasterValue(4325000, 3215000, clsRasterFunctions.GetLAEA10Extent(10432321), 4))
    End Sub

    <Fact>
    Public Sub KleinesJImMattfeld()
        Assert.Single(New clsFunctions().GetMattfeldItems("j II"))
    End Sub

End Class
