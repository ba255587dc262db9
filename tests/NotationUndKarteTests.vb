Imports NORNERIO.Standard.GIS
Imports NORNERIO.Standard.WebTile.Geometrie
Imports NORNERIO.Standard.WebTile.Kacheln
Imports NORNERIO.Standard.WebTile.Provider
Imports NORNERIO.Standard.WebTile.Steuerung

Public Class NotationUndKarteTests

    Private ReadOnly Funktionen As New clsFunctions()

    <Fact>
    Public Sub GradSchreibweisen()
        ' Minutes and seconds come from the fraction: 0.375 × 60 = 22.5 gives 22', and 0.5 × 60 =
        ' 30 gives 30''. True marks a latitude; False marks a longitude, whose minus sign becomes
        ' W, and 200 is out of range and gives an empty text.
        Assert.Equal("52° 22' 30'' N", clsFunctions.Dezimalgrad2GradString(52.375, True))
        Assert.Equal("9° 45' 00'' W", clsFunctions.Dezimalgrad2GradString(-9.75, False))
        Assert.Equal("", clsFunctions.Dezimalgrad2GradString(200, False))
        ' In decimal notation the value keeps four places and uses a comma as the decimal
        ' separator.
        Assert.Equal("52,3750° N", clsFunctions.Dezimalgrad2GradString(52.375, clsFunctions.eNotationGeographischeKoordinaten.Dezimalgrad, True, False))
        Assert.Equal(52.375, clsFunctions.GradString2Dezimalgrad("52° 22' 30''"), 9)
        ' Decimal text with a comma is read as well, and a blank string gives 0.
        Assert.Equal(52.5, clsFunctions.GradString2Dezimalgrad("52,5"), 9)
        Assert.Equal(0, clsFunctions.GradString2Dezimalgrad(" "))
    End Sub

    <Fact>
    Public Sub KoordinatentextLesen()
        Dim X, Y As Double
        ' X receives the longitude and Y the latitude. WKT gives them in x y order, while the
        ' semicolon form with decimal commas is read latitude first.
        Assert.True(clsFunctions.String2Dezimalgrad("POINT (9.73 52.37)", X, Y))
        Assert.Equal({9.73, 52.37}, {X, Y})
        Assert.True(clsFunctions.String2Dezimalgrad("52,37; 9,73", X, Y))
        Assert.Equal({9.73, 52.37}, {X, Y})
        Assert.True(clsFunctions.String2Dezimalgrad("N52°22'30'' E9°45'00''", X, Y))
        Assert.Equal({9.75, 52.375}, {X, Y})
        ' A longitude of 200 or an empty text makes the call return False.
        Assert.False(clsFunctions.String2Dezimalgrad("POINT (200 52)", X, Y))
        Assert.False(clsFunctions.String2Dezimalgrad("", X, Y))
    End Sub

    <Fact>
    Public Sub WKTUndMapWindow4Text()
        Dim Linie = Funktionen.WKTToGeometry("LINESTRING (0 0, 1.5 2, 3 -1)")
        Assert.Equal("LINESTRING (0 0, 1.5 2, 3 -1)", Funktionen.GeometryToWKT(Linie))
        Assert.Null(Funktionen.WKTToGeometry("  "))
        Dim Flaeche = Funktionen.WKTToGeometry("POLYGON ((0 0, 0 10, 10 10, 10 0, 0 0))")
        ' Each geometry must come back exactly from its MapWindow 4 text. The text is passed as
        ' the failure message, so a broken encoding shows in the report.
        For Each Geometrie In {Linie, Flaeche, Funktionen.WKTToGeometry("MULTILINESTRING ((0 0, 1 1), (5 5, 6 7.25))")}
            Dim Text = clsFunctions.Geometry2MapWindow4String(Geometrie)
            Assert.True(Geometrie.EqualsExact(clsFunctions.MapWindow4String2Geometry(Text)), Text)
        Next
        ' The text n.def. and a malformed string both convert to Nothing.
        Assert.Null(clsFunctions.MapWindow4String2Geometry("n.def."))
        Assert.Null(clsFunctions.MapWindow4String2Geometry("x;0;1|2|"))
        Assert.True(Linie.EqualsExact(clsFunctions.StringToGeometry(clsFunctions.GeometryToString(Linie))))
    End Sub

    <Fact>
    Public Sub KartenobjekteUndZurueck()
        Dim Flaeche = Funktionen.WKTToGeometry("POLYGON ((9 52, 9 53, 10 53, 10 52, 9 52), (9.2 52.2, 9.4 52.2, 9.4 52.4, 9.2 52.2))")
        ' The second argument becomes the Tag. Punkte(1).Lat = 53 shows that vertex (9 53) stores
        ' its y as latitude. The single inner ring goes into Loecher, and the way back rebuilds
        ' the identical polygon.
        Dim Vieleck = DirectCast(Funktionen.GeometryToMapObject(Flaeche, "Kennung", "Feld"), Vieleck)
        Assert.Equal(53.0, Vieleck.Punkte(1).Lat)
        Assert.Equal("Kennung", Vieleck.Tag)
        Assert.Single(Vieleck.Loecher)
        Assert.True(Flaeche.EqualsExact(DirectCast(Funktionen.MapObjectToGeometry(Vieleck), Geometry)))
        ' A point becomes a Markierung whose latitude is the point's y and whose longitude is its
        ' x.
        Dim Marke = DirectCast(Funktionen.GeometryToMapObject(Funktionen.WKTToGeometry("POINT (9.7 52.4)"), Nothing, "Hier"), Markierung)
        Assert.Equal({52.4, 9.7}, {Marke.Position.Lat, Marke.Position.Lng})
        Assert.Equal("POINT (9.7 52.4)", DirectCast(Funktionen.MapObjectToGeometry(Marke), Geometry).AsText())
        Assert.Null(Funktionen.GeometryToMapObject(Nothing))
        Assert.Null(Funktionen.MapObjectToGeometry("kein Kartenobjekt"))
    End Sub

    <Fact>
    Public Sub VektorsatzAlsKartenebene()
        Dim Satz As New Vektorsatz()
        Satz.FeldAnlegen("NAME", clsFunctions.eShapeFieldType.StringField, 20)
        Satz.FeldAnlegen("NR", clsFunctions.eShapeFieldType.IntegerField)
        Satz.Hinzufuegen(Funktionen.WKTToGeometry("POLYGON ((9 52, 9 53, 10 53, 9 52))"), {"Wald", 1})
        Satz.Hinzufuegen(Funktionen.WKTToGeometry("MULTILINESTRING ((9 52, 10 52), (9 53, 10 53))"), {"Bach", 2})
        Satz.Hinzufuegen(Funktionen.WKTToGeometry("POINT (9.5 52.5)"), {"Turm", 3})
        ' With Color.Empty as the fill, the polygon stays unfilled. It takes its name from NAME
        ' and its Tag from NR, and the two-part line yields two Linienzuege.
        Dim Ebene = Funktionen.AlsKartenebene(Satz, "Ebene", Color.Red, 2, Color.Empty, "NAME", "NR")
        Assert.Equal("Ebene", Ebene.Name)
        Assert.False(Ebene.Vielecke(0).IstGefuellt)
        Assert.Equal("Wald", Ebene.Vielecke(0).Name)
        Assert.Equal(1, Ebene.Vielecke(0).Tag)
        Assert.Equal(2, Ebene.Linienzuege.Count)
        Assert.Equal(Color.Red, Ebene.Markierungen(0).Farbe)
        Assert.Null(Funktionen.AlsKartenebene(Nothing, "", Color.Red, 1, Color.Blue))
    End Sub

    <Fact>
    Public Sub KachelanbieterUndKachelspeicher()
        ' {s} is filled with a, and the placeholders turn upper case. In the numbered form, index
        ' 0 becomes the two-digit {ZZ}, 1 becomes Y and 2 becomes X. A WMS base gets
        ' request=getcapabilities appended, and a local directory is returned as it is.
        Assert.Equal("https://a.tile.example/{Z}/{X}/{Y}.png", clsFunctions.GetMapProviderURLFormat(New UrlKachelProvider With {.Muster = "https://{s}.tile.example/{z}/{x}/{y}.png"}))
        Assert.Equal("t/{ZZ}/{X}/{Y}.png", clsFunctions.GetMapProviderURLFormat(New NummernKachelProvider With {.Muster = "t/{0:00}/{2}/{1}.png"}))
        Assert.Equal("http://wms.example/?map=a&request=getcapabilities", clsFunctions.GetMapProviderURLFormat(New WmsKachelProvider With {.Grundanschrift = "http://wms.example/?map=a"}))
        Assert.Equal("/kacheln", clsFunctions.GetMapProviderURLFormat(New OertlicherKachelProvider With {.Verzeichnis = "/kacheln"}))
        Assert.Equal("", clsFunctions.GetMapProviderURLFormat(Nothing))

        Dim Ordner = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        ' The file store creates its folder and keeps that folder as its Ort. A blank path gives
        ' Nothing.
        Dim Dateispeicher = DirectCast(clsFunctions.GetWebTileFileSpeicher(Ordner), DatenbankSpeicher)
        Assert.True(Directory.Exists(Ordner))
        Assert.Equal(Ordner, Dateispeicher.Ort)
        Assert.Null(clsFunctions.GetWebTileFileSpeicher(" "))

        ' The Provider key selects the store kind and is removed from Ort, while the other keys,
        ' the password included, stay in it.
        Dim Server = DirectCast(clsFunctions.GetWebTileServerSpeicher("Provider=PostgreSQL OLE DB Provider;Data Source=localhost;Location=kacheln;User ID=gis;Password=geheim"), DatenbankSpeicher)
        Assert.Equal(Speicherart.PostgreSql, Server.Art)
        Assert.DoesNotContain("provider", Server.Ort.ToLowerInvariant())
        Assert.Contains("password=geheim", Server.Ort.ToLowerInvariant())
        ' A SQL Server named instance is reached through its machine.
        Assert.Equal(Speicherart.SqlServer, DirectCast(clsFunctions.GetWebTileServerSpeicher("Provider=SQLOLEDB;Data Source=localhost\SQLEXPRESS;Initial Catalog=Kacheln;Integrated Security=SSPI"), DatenbankSpeicher).Art)
        Dim Fehler As String = ""
        ' An unknown provider gives Nothing and a non-empty message through the ByRef Fehler.
        Assert.Null(clsFunctions.GetWebTileServerSpeicher("Provider=Unbekannt;Data Source=localhost", Fehler))
        Assert.NotEqual("", Fehler)
    End Sub

    <Fact>
    Public Sub BildEinpassenUndPunktLinks()
        Using Bild As New Bitmap(800, 600)
            ' The image shrinks by the smaller ratio, min(400/800, 400/600) = 0.5, which gives 400
            ' × 300. An image that already fits is returned as the same object and is not
            ' enlarged.
            Dim Klein = clsFunctions.AutoSizeImage(Bild, 400, 400)
            Assert.Equal(New Size(400, 300), Klein.Size)
            Assert.Same(Bild, clsFunctions.AutoSizeImage(Bild, 1000, 1000))
        End Using
        ' Decimal commas become points, and latitude comes first. Zoom 25 is expected as z=18, and
        ' True adds t=k. For OpenStreetMap, zoom 0 is expected as 1, and Bing percent-encodes the
        ' label.
        Assert.Equal("https://www.google.com/maps?q=52.37,9.73&z=18&t=k", Funktionen.GetPointLink_GoogleMaps("9,73", "52,37", 25, True))
        Assert.Equal("https://www.openstreetmap.org/?mlat=52.37&mlon=9.73&zoom=1#map=1/52.37/9.73", Funktionen.GetPointLink_OSM("9.73", "52.37", 0))
        Assert.Equal("https://www.bing.com/maps/?cp=52.37~9.73&lvl=12&style=r&sp=point.52.37_9.73_Mein%20Punkt", Funktionen.GetPointLink_BingMaps("9.73", "52.37", 12, False, "Mein Punkt"))
    End Sub

End Class
