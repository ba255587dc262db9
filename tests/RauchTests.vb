Public Class RauchTests

    <Fact>
    Public Sub TK25NameFuerHannover()
        Assert.Equal("Hannover", New clsData().GetTK25Name(3624))
    End Sub

End Class
