''' <summary>
''' Checks shapefile writing and reading at their edges. The cases are a logical dBASE field, .cpg
''' files on save, move and delete, features without geometry, query results, empty labels, repeated
''' rings, damaged part indexes, deleted records, long field names and date columns. Punkte builds
''' the point sets that most tests start from. Tests that touch the disk work in a fresh temporary
''' folder, which their Finally block removes.
''' </summary>
Public Class ShapeGrenzfaelleTests

    ''' <summary>
    ''' Value i goes to a point at (i, i), so a feature's x tells which input it came from. For
    ''' example, Punkte("A", "B", "A") puts the second A at x = 2.
    ''' </summary>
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
            ' L is the dBASE type letter for a logical field. Its value T must survive being read
            ' and then saved back over the file it was read from.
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
            ' The first save creates the set. The second save runs with a UTF-8 .cpg beside it,
            ' and the name with ö must still read back intact.
            Satz.SpeichereAls(Pfad)
            File.WriteAllText(Path.Combine(Ordner, "a.cpg"), "UTF-8")
            Satz.SpeichereAls(Pfad)
            Assert.Equal("Kröpcke", clsFunctions.OpenShapeFile(Pfad)(0).Wert("NAME"))

            File.WriteAllText(Path.Combine(Ordner, "a.cpg"), "1252")
            ' The move must also carry the .cpg, so after it only the four b files are left.
            ' DeleteShapeFile_Ex must then remove all of them.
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
        ' A feature may have Nothing as geometry, and the copy must keep it with its attribute at
        ' the same index.
        Satz.Hinzufuegen(Nothing, {"B"})
        Dim Kopie As Vektorsatz = New clsFunctions().CopyFeatureSet(Satz)
        Assert.Null(Kopie(1).Geometrie)
        Assert.Equal("B", Kopie(1).Wert("NAME"))
    End Sub

    <Fact>
    Public Sub AbfrageErgebnisTraegtSeineSachdaten()
        ' The filter matches the features at x = 0 and x = 2. Ergebnis(1) lying at x = 2 with NAME
        ' A shows that geometry and attributes stay paired.
        Dim Ergebnis As Vektorsatz = clsFunctions.GetQueryFeatureSet(Punkte("A", "B", "A"), "NAME = 'A'")
        Assert.Equal(2, Ergebnis.AnzahlZeilen)
        Assert.True(Ergebnis.IstStimmig())
        Assert.Equal(2.0, Ergebnis(1).Geometrie.Coordinate.X)
        Assert.Equal("A", Ergebnis(1).Wert("NAME"))
    End Sub

    <Fact>
    Public Sub LeereBeschriftungVerliertDieEbeneNicht()
        ' A Nothing label value still yields a marker, so both features appear.
        Dim Ebene = New clsFunctions().AlsKartenebene(Punkte("A", Nothing), "E", Color.Red, 1, Color.Empty, "NAME")
        Assert.Equal(2, Ebene.Markierungen.Count)
        Assert.Equal("A", Ebene.Markierungen(0).Hinweis)
    End Sub

    ' Two equal rings in one record become two parts; a single-point part of a line is dropped.
    <Fact>
    Public Sub GleicheRingeUndEinzelpunktTeil()
        Dim Ordner As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Try
            Dim Fabrik As New GeometryFactory()
            Dim Quadrat = CType(Fabrik.ToGeometry(New Envelope(0, 1, 0, 1)), Polygon)
            Dim Flaechen As New Vektorsatz()
            Flaechen.Hinzufuegen(Fabrik.CreateMultiPolygon({Quadrat, Quadrat.Copy()}))
            Flaechen.SpeichereAls(Path.Combine(Ordner, "f.shp"))
            ' The two identical squares must come back as two parts, not be merged into one.
            Assert.Equal(2, clsFunctions.OpenShapeFile(Path.Combine(Ordner, "f.shp"))(0).Geometrie.NumGeometries)

            Dim Linien As New Vektorsatz()
            Linien.Hinzufuegen(Fabrik.CreateMultiLineString({Fabrik.CreateLineString({New Coordinate(0, 0), New Coordinate(1, 1)}), Fabrik.CreateLineString({New Coordinate(5, 5), New Coordinate(6, 6)})}))
            Linien.SpeichereAls(Path.Combine(Ordner, "l.shp"))
            ' The second part now starts at the last point: parts of 3 points and of 1 point.
            Dim Bytes = File.ReadAllBytes(Path.Combine(Ordner, "l.shp"))
            ' A shapefile has a 100-byte file header and an 8-byte record header. Then come the
            ' shape type (4 bytes), the box (32), the part count (4) and the point count (4). The
            ' part indexes therefore begin at byte 152, and byte 156 is the low byte of the second
            ' part's little-endian start index.
            Bytes(156) = 3
            File.WriteAllBytes(Path.Combine(Ordner, "l.shp"), Bytes)
            Assert.Equal(3, clsFunctions.OpenShapeFile(Path.Combine(Ordner, "l.shp"))(0).Geometrie.NumPoints)
        Finally
            Directory.Delete(Ordner, True)
        End Try
    End Sub

    ' A record flagged as deleted goes with its geometry; names alike in their first ten letters stay apart;
    ' a date column becomes a text field.
    <Fact>
    Public Sub GeloeschterSatzLangeNamenUndDatumsspalte()
        Dim Ordner As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim Pfad As String = Path.Combine(Ordner, "a.shp")
        Try
            Punkte("A", "B").SpeichereAls(Pfad)
            Dim Bytes = File.ReadAllBytes(Path.ChangeExtension(Pfad, ".dbf"))
            ' Bytes 8 and 9 of a dBASE header hold the header length, which is where the first
            ' record begins. The first byte of a record is its deletion flag, and * marks the
            ' record deleted.
            Bytes(BitConverter.ToUInt16(Bytes, 8)) = AscW("*"c)
            File.WriteAllBytes(Path.ChangeExtension(Pfad, ".dbf"), Bytes)
            Dim Gelesen As Vektorsatz = clsFunctions.OpenShapeFile(Pfad)
            Assert.Equal(1, Gelesen.Anzahl)
            Assert.True(Gelesen.IstStimmig())
            ' Only the second feature is left, at x = 1 and with NAME B, so its geometry was
            ' dropped together with the first record.
            Assert.Equal(1.0, Gelesen(0).Geometrie.Coordinate.X)
            Assert.Equal("B", Gelesen(0).Wert("NAME"))

            Dim Satz As New Vektorsatz(Geometrieart.Punkt)
            Satz.FeldAnlegen("LANGERNAME1", clsFunctions.eShapeFieldType.StringField, 5)
            Satz.FeldAnlegen("LANGERNAME2", clsFunctions.eShapeFieldType.StringField, 5)
            Satz.Sachdaten.Columns.Add(New Sachfeld(New DataColumn("AM", GetType(Date))))
            Satz.Hinzufuegen(New GeometryFactory().CreatePoint(New Coordinate(1, 2)), {"eins", "zwei", New Date(2024, 1, 31)})
            Satz.SpeichereAls(Pfad)
            Gelesen = clsFunctions.OpenShapeFile(Pfad)
            ' dBASE field names hold at most ten characters. LANGERNAME1 is cut to LANGERNAME, and
            ' LANGERNAME2 would collide with it, so it becomes LANGERNA_2. The Date column is
            ' written as text.
            Assert.Equal({"LANGERNAME", "LANGERNA_2", "AM"}, Gelesen.Sachdaten.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
            Assert.Equal({"eins", "zwei"}, Gelesen(0).Datenzeile.ItemArray.Take(2).Cast(Of String))
            Assert.StartsWith("01/31/2024", Gelesen(0).Wert("AM"))
        Finally
            Directory.Delete(Ordner, True)
        End Try
    End Sub

End Class
