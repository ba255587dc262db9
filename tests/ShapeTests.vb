Imports NORNERIO.Standard.GIS

Public Class ShapeTests

    ''' <summary>
    ''' One factory shared by every test builds all the points, lines, rings and polygons.
    ''' </summary>
    Private Shared ReadOnly Fabrik As New GeometryFactory()

    Private Shared Function NeuerOrdner() As String
        ' Format "N" gives the GUID as 32 hex digits without hyphens, so each call gets its own
        ' empty folder and tests never share file names.
        Dim Ordner = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Ordner)
        Return Ordner
    End Function

    ''' <summary>
    ''' The order of columns matters: each value array passed to Hinzufuegen is matched to NAME,
    ''' ANZAHL, WERT, DATUM in turn, so a change here shifts every test's values.
    ''' </summary>
    Private Shared Function SatzMitFeldern() As Vektorsatz
        Dim Satz As New Vektorsatz()
        Satz.FeldAnlegen("NAME", clsFunctions.eShapeFieldType.StringField, 20)
        Satz.FeldAnlegen("ANZAHL", clsFunctions.eShapeFieldType.IntegerField, 6)
        Satz.FeldAnlegen("WERT", clsFunctions.eShapeFieldType.DoubleField, 12, 3)
        Satz.Sachdaten.Columns.Add(Sachfeld.AusTypzeichen("DATUM", "D"c, 8, 0))
        Return Satz
    End Function

    <Fact>
    Public Sub PunkteSchreibenUndLesenMitPrj()
        Dim Satz = SatzMitFeldern()
        ' The fixed values (7, 1.25, "20240131") are the ones the assertions expect to read back
        ' from the file.
        Satz.Hinzufuegen(Fabrik.CreatePoint(New Coordinate(550000, 5800000)), {"Hannover", 7, 1.25, "20240131"})
        ' Nothing for DATUM must come back as DBNull in the reopened row, not as an empty string.
        Satz.Hinzufuegen(Fabrik.CreatePoint(New Coordinate(551000.5, 5801000)), {"Linden", 8, -2.5, Nothing})
        Dim Datei = Path.Combine(NeuerOrdner(), "punkte.shp")

        Assert.True(Shapeablage.Schreibe(Satz, Datei, 25832))

        ' The EPSG code 25832 passed to Schreibe must come back here from the reopened file.
        Dim Gelesen = Vektorsatz.OeffneDatei(Datei)
        Assert.Equal(2, Gelesen.Anzahl)
        Assert.Equal(25832, Gelesen.EPSG)
        Assert.Equal(Geometrieart.Punkt, Gelesen.Geometrieart)
        ' Index 1 is the second point added, so rows keep insertion order, and the .5 checks that
        ' fractions are not rounded.
        Assert.Equal(551000.5, Gelesen(1).Geometrie.Coordinate.X)
        Assert.Equal("Hannover", Gelesen(0).Wert("NAME"))
        Assert.Equal(7, Gelesen(0).Wert("ANZAHL"))
        Assert.Equal(-2.5, Gelesen(1).Wert("WERT"))
        Assert.Equal("20240131", Gelesen(0).Wert("DATUM"))
        Assert.True(IsDBNull(Gelesen(1).Datenzeile("DATUM")))
        ' MinX is the smaller of the two X values, 550000 and 551000.5.
        Assert.Equal(550000, Gelesen.Ausdehnung.MinX)
    End Sub

    <Fact>
    Public Sub LinienUndFlaechenUeberSpeichereAlsUndOpenShapeFile()
        Dim Ordner = NeuerOrdner()
        Dim Linien = SatzMitFeldern()
        Linien.Hinzufuegen(Fabrik.CreateLineString({New Coordinate(0, 0), New Coordinate(10, 5), New Coordinate(20, 0)}), {"Weg", 1, 0.5, Nothing})
        ' No EPSG code is given here, which is why the reopened lines report 0.
        Linien.SpeichereAls(Path.Combine(Ordner, "linien.shp"))
        Dim Flaechen = SatzMitFeldern()
        Dim Ring = Fabrik.CreateLinearRing({New Coordinate(0, 0), New Coordinate(0, 10), New Coordinate(10, 10), New Coordinate(10, 0), New Coordinate(0, 0)})
        Dim Loch = Fabrik.CreateLinearRing({New Coordinate(2, 2), New Coordinate(4, 2), New Coordinate(4, 4), New Coordinate(2, 4), New Coordinate(2, 2)})
        Flaechen.Hinzufuegen(Fabrik.CreatePolygon(Ring, {Loch}), {"Feld", 2, 3.5, "19991231"})
        Flaechen.SpeichereAls(Path.Combine(Ordner, "flaechen.shp"))

        Dim L = clsFunctions.OpenShapeFile(Path.Combine(Ordner, "linien.shp"))
        Assert.Equal(Geometrieart.Linie, L.Geometrieart)
        Assert.Equal(3, L(0).Geometrie.NumPoints)
        Assert.Equal(0, L.EPSG)
        Dim F = clsFunctions.OpenShapeFile(Path.Combine(Ordner, "flaechen.shp"))
        ' The 10 by 10 outer ring less the 2 by 2 hole gives 100 − 4 = 96, compared to 6 decimal
        ' places.
        Assert.Equal(96.0, F(0).Geometrie.Area, 6)
        Assert.Equal("Feld", F(0).Wert("NAME"))
        Assert.True(F.IstStimmig())
    End Sub

    ' A name without .shp is written as name.shp; a network path is written locally and moved there.
    <Fact>
    Public Sub SchreibenOhneEndungUndAufNetzpfad()
        Dim Satz = SatzMitFeldern()
        ' A geometry may be added without any attribute values.
        Satz.Hinzufuegen(Fabrik.CreatePoint(New Coordinate(1, 2)))
        Dim Ordner = NeuerOrdner()
        Assert.True(Shapeablage.Schreibe(Satz, Path.Combine(Ordner, "ohne"), 25832))
        Assert.True(File.Exists(Path.Combine(Ordner, "ohne.shp")))
        Dim Netz = "/" & Path.Combine(Ordner, "netz.shp")
        Assert.True(Shapeablage.Schreibe(Satz, Netz, 25832))
        ' Dateiname keeps the path exactly as passed, including the leading slash.
        Assert.Equal(Netz, Satz.Dateiname)
        Assert.Equal(25832, Vektorsatz.OeffneDatei(Netz).EPSG)
    End Sub

    <Fact>
    Public Sub FehlerhafteDateinamen()
        ' The three bad names fail in three different ways: a blank name returns False, an empty
        ' name throws, and a missing file returns Nothing.
        Assert.False(Shapeablage.Schreibe(New Vektorsatz(), " ", 25832))
        Assert.Throws(Of ArgumentException)(Function() Vektorsatz.OeffneDatei(""))
        Assert.Null(clsFunctions.OpenShapeFile(Path.Combine(NeuerOrdner(), "fehlt.shp")))
    End Sub

End Class
