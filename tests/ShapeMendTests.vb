Public Class ShapeMendTests

    Private Shared Function Punkte(ParamArray Werte() As Object) As Vektorsatz
        Dim Satz As New Vektorsatz(Geometrieart.Punkt)
        Satz.FeldAnlegen("NAME", clsFunctions.eShapeFieldType.StringField, 10)
        Dim Fabrik As New GeometryFactory()
        For i = 0 To Werte.Length - 1
            Satz.Hinzufuegen(Fabrik.CreatePoint(New Coordinate(i, i)), {Werte(i)})
        Next
        Return Satz
    End Function

    <Fact>
    Public Sub LogischesFeldLaesstSichOeffnenUndZurueckschreiben()
        Dim Ordner As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim Pfad As String = Path.Combine(Ordner, "logisch.shp")
        Try
            Dim Satz As New Vektorsatz(Geometrieart.Punkt)
            Satz.Sachdaten.Columns.Add(Sachfeld.AusTypzeichen("OK", "L"c, 1, 0))
            Satz.Hinzufuegen(New GeometryFactory().CreatePoint(New Coordinate(1, 2)), {"T"})
            Satz.SpeichereAls(Pfad)
            Dim Gelesen As Vektorsatz = clsFunctions.OpenShapeFile(Pfad)
            Assert.NotNull(Gelesen)
            Gelesen.SpeichereAls(Pfad)
            Assert.Equal("T", clsFunctions.OpenShapeFile(Pfad)(0).Wert("OK"))
        Finally
            Directory.Delete(Ordner, True)
        End Try
    End Sub

    ' An old .cpg at the target goes when a set is written over it; a .cpg moves and goes with the set.
    <Fact>
    Public Sub CpgDateiGehtMitDemSatz()
        Dim Ordner As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim Pfad As String = Path.Combine(Ordner, "a.shp")
        Try
            Dim Satz As Vektorsatz = Punkte("Kröpcke")
            Satz.SpeichereAls(Pfad)
            File.WriteAllText(Path.Combine(Ordner, "a.cpg"), "UTF-8")
            Satz.SpeichereAls(Pfad)
            Assert.Equal("Kröpcke", clsFunctions.OpenShapeFile(Pfad)(0).Wert("NAME"))

            File.WriteAllText(Path.Combine(Ordner, "a.cpg"), "1252")
            Assert.True(clsFunctions.MoveShapeFile(Pfad, Path.Combine(Ordner, "b.shp")))
            Assert.Equal({"b.cpg", "b.dbf", "b.shp", "b.shx"}, Directory.GetFiles(Ordner).Select(Function(d) Path.GetFileName(d)).OrderBy(Function(d) d))
            Assert.True(New clsFunctions().DeleteShapeFile_Ex(Path.Combine(Ordner, "b.shp")))
            Assert.Empty(Directory.GetFiles(Ordner))
        Finally
            Directory.Delete(Ordner, True)
        End Try
    End Sub

    <Fact>
    Public Sub KopieBehaeltObjektOhneGeometrie()
        Dim Satz As Vektorsatz = Punkte("A")
        Satz.Hinzufuegen(Nothing, {"B"})
        Dim Kopie As Vektorsatz = New clsFunctions().CopyFeatureSet(Satz)
        Assert.Null(Kopie(1).Geometrie)
        Assert.Equal("B", Kopie(1).Wert("NAME"))
    End Sub

    <Fact>
    Public Sub AbfrageErgebnisTraegtSeineSachdaten()
        Dim Ergebnis As Vektorsatz = clsFunctions.GetQueryFeatureSet(Punkte("A", "B", "A"), "NAME = 'A'")
        Assert.Equal(2, Ergebnis.AnzahlZeilen)
        Assert.True(Ergebnis.IstStimmig())
        Assert.Equal(2.0, Ergebnis(1).Geometrie.Coordinate.X)
        Assert.Equal("A", Ergebnis(1).Wert("NAME"))
    End Sub

    <Fact>
    Public Sub LeereBeschriftungVerliertDieEbeneNicht()
        Dim Ebene = New clsFunctions().AlsKartenebene(Punkte("A", Nothing), "E", Color.Red, 1, Color.Empty, "NAME")
        Assert.Equal(2, Ebene.Markierungen.Count)
        Assert.Equal("A", Ebene.Markierungen(0).Hinweis)
    End Sub

End Class
