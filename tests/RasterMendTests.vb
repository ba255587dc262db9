Public Class RasterMendTests

    <Fact>
    Public Sub EckenAbUntenRechtsGebenGueltigesVieleck()
        Dim Zelle As New clsRasterItem With {.X1 = 10, .Y1 = 0, .X2 = 0, .Y2 = 0, .X3 = 0, .Y3 = 10, .X4 = 10, .Y4 = 10}
        Zelle.CheckRaster()
        Assert.True(Zelle.Polygon.IsValid)
    End Sub

    <Fact>
    Public Sub KleinesJImMattfeld()
        Assert.Single(New clsFunctions().GetMattfeldItems("j II"))
    End Sub

End Class
