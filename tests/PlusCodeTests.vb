Public Class PlusCodeTests

    <Fact>
    Public Sub HannoverHinUndZurueck()
        Dim oFunctions As New clsFunctions()
        Dim sCode As String = oFunctions.GooglePlus_Encode(9.7318, 52.3756)
        Dim oPunkt As Coordinate = oFunctions.GooglePlus_DecodeToCoordinate(sCode)
        ' A place name after the code is ignored.
        Assert.Equal(oPunkt, oFunctions.GooglePlus_DecodeToCoordinate(sCode & " Hannover"))
        ' The centre of a cell of 1/8000 degree lies at most half a cell away.
        Assert.InRange(oPunkt.X, 9.7318 - 1 / 16000, 9.7318 + 1 / 16000)
        Assert.InRange(oPunkt.Y, 52.3756 - 1 / 16000, 52.3756 + 1 / 16000)
    End Sub

    <Fact>
    Public Sub KodierungNachDenRegeln()
        Dim oFunctions As New clsFunctions()
        Assert.Equal("6FG22222+22", oFunctions.GooglePlus_EncodeFromCoordinate(New Coordinate(0, 0)))
        ' Latitude 90 falls into the top cell, longitude 180 wraps to -180.
        Assert.Equal("C2X2X2X2+X2", oFunctions.GooglePlus_Encode(180, 90))
    End Sub

    <Fact>
    Public Sub GepolsterterCodeGibtMitteDerZelle()
        ' 9F: 20 degree cell from 50 N / 0 E.
        Assert.Equal(New Coordinate(10, 60), New clsFunctions().GooglePlus_DecodeToCoordinate("9f000000+"))
    End Sub

    <Theory>
    <InlineData("9G8F+6X")>
    <InlineData("Hannover")>
    <InlineData("9F4MGC00+22")>
    <InlineData("9F4MGCJM+2")>
    <InlineData("WF4MGCJM+22")>
    Public Sub NichtDekodierbar(ByVal PlusCode As String)
        Dim oFunctions As New clsFunctions()
        Assert.False(oFunctions.GooglePlus_CanDecode(PlusCode))
        Assert.Equal(New Coordinate(0, 0), oFunctions.GooglePlus_DecodeToCoordinate(PlusCode))
    End Sub

End Class
