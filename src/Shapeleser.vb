Imports System.IO
Imports NetTopologySuite.Algorithm
Imports NetTopologySuite.Algorithm.Locate
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.Index.Strtree

''' <summary>
''' Liest Shape-Dateien (.shp) ein: Die Geometrien werden mit NetTopologySuite
''' aufgebaut, die Sachdaten stammen aus der zugehörigen .dbf-Datei, das
''' Bezugssystem aus der .prj-Datei.
''' </summary>
Friend Class Shapeleser

    Private Const cDateikennung As Integer = 9994
    Private Const cKopfLaenge As Integer = 100

    ''' <summary>
    ''' Ab dieser Anzahl Punkte wird zur Punkt-in-Flächen-Prüfung ein
    ''' Lagefinder verwendet; darunter reicht der einfache Strahltest.
    ''' </summary>
    Private Const cLagefinderAbPunkten As Integer = 64

    Friend Shared Function Lies(ByVal Dateiname As String) As Vektorsatz

        If Dateiname Is Nothing OrElse Dateiname.Trim() = "" Then
            Throw New ArgumentException("Kein Dateiname angegeben.", NameOf(Dateiname))
        End If

        ' Only the base name counts, so a path to the .dbf or .prj of the same set opens the set
        ' as well.
        Dim Basis As String = Path.Combine(Path.GetDirectoryName(Dateiname),
                                           Path.GetFileNameWithoutExtension(Dateiname))
        Dim ShapeDatei As String = Basis & ".shp"
        Dim DbfDatei As String = Basis & ".dbf"
        Dim PrjDatei As String = Basis & ".prj"

        If Not File.Exists(ShapeDatei) Then
            Throw New FileNotFoundException("Die Shape-Datei fehlt: " & ShapeDatei, ShapeDatei)
        End If

        Dim Ausgabe As New Vektorsatz With {
            .Dateiname = ShapeDatei
        }

        If File.Exists(DbfDatei) Then
            Ausgabe.Sachdaten = Sachdatendatei.Lies(DbfDatei)
        Else
            ' Without a table, every geometry gets a new empty row in the loop below.
            Ausgabe.Sachdaten = New DataTable()
        End If

        Dim Geometrien = LiesGeometrien(ShapeDatei, Ausgabe)
        Dim AnzahlGeometrien As Integer = Geometrien.Count
        Dim AnzahlZeilen As Integer = Ausgabe.Sachdaten.Rows.Count
        For i As Integer = 0 To AnzahlGeometrien - 1
            Dim Zeile As DataRow
            If i < AnzahlZeilen Then
                Zeile = Ausgabe.Sachdaten.Rows(i)
            Else
                Zeile = Ausgabe.Sachdaten.NewRow()
                Ausgabe.Sachdaten.Rows.Add(Zeile)
            End If
            Ausgabe.Objekte.Add(New Vektorobjekt(Geometrien(i), Zeile))
        Next
        ' Überzählige Sachdatenzeilen ohne zugehörige Geometrie entfernen.
        While Ausgabe.Sachdaten.Rows.Count > AnzahlGeometrien
            ' Rows are removed from the end until the table holds exactly one row per geometry.
            Ausgabe.Sachdaten.Rows.RemoveAt(Ausgabe.Sachdaten.Rows.Count - 1)
        End While
        ' Objects whose .dbf record is flagged as deleted go with their row.
        For i As Integer = Ausgabe.Objekte.Count - 1 To 0 Step -1
            If Ausgabe.Objekte(i).Datenzeile.RowState = DataRowState.Deleted Then Ausgabe.Entferne(i)
        Next

        ' The extent is recomputed after all objects are added, because the header bounds are
        ' ignored.
        Ausgabe.AusdehnungNeuRechnen()

        If File.Exists(PrjDatei) Then
            LiesBezugssystem(PrjDatei, Ausgabe)
        End If

        Return Ausgabe

    End Function

    ''' <summary>
    ''' Ermittelt Koordinatensystem und zugehörige PROJ4-Zeichenkette aus der
    ''' .prj-Datei.
    ''' </summary>
    Private Shared Sub LiesBezugssystem(ByVal PrjDatei As String, ByVal Satz As Vektorsatz)

        Try
            Dim Bezugssystem As New clsCoordinateSystems()
            Dim EPSG As Integer = Bezugssystem.GetEPSGFromESRIPRJFile(PrjDatei)
            Satz.EPSG = EPSG
            ' A PROJ4 string is looked up only for a positive code.
            If EPSG > 0 Then
                Satz.PROJ4 = Bezugssystem.GetProj4String(EPSG)
            End If
        Catch
            ' Any failure while reading the projection leaves EPSG at 0, and PROJ4 is not set
            ' here.
            Satz.EPSG = 0
        End Try

    End Sub

#Region "Geometrien aufbauen"

    ''' <summary>
    ''' Liest alle Geometrien der Shape-Datei. Jeder Datensatz beginnt nach
    ''' seinem Kopf mit dem Formtyp; nicht gelesene Z- und M-Werte werden
    ''' übersprungen.
    ''' </summary>
    Private Shared Function LiesGeometrien(ByVal Dateiname As String,
                                           ByVal Satz As Vektorsatz) As List(Of Geometry)

        Dim Ausgabe As New List(Of Geometry)()
        Dim Werk As New GeometryFactory()

        Using Strom As New FileStream(Dateiname, FileMode.Open, FileAccess.Read, FileShare.Read)
            Using Leser As New BinaryReader(Strom)
                If Strom.Length < cKopfLaenge Then
                    Throw New IOException("Die Shape-Datei ist zu kurz: " & Dateiname)
                End If

                ' Dateikennung prüfen (erstes Long, Big-Endian).
                Dim Kennung As Integer = LiesGross(Leser)
                If Kennung <> cDateikennung Then
                    Throw New IOException("Die Datei ist keine Shape-Datei (Kennung " &
                                          Kennung.ToString() & "): " & Dateiname)
                End If

                ' Dateilänge aus dem Kopf (in 16-bit-Wörtern).
                Strom.Seek(24, SeekOrigin.Begin)
                ' The header counts 16-bit words, and multiplying by 2L widens to Long before
                ' doubling. A value of 50 means 100 bytes, which is a header with no records.
                Dim DateilaengeByte As Long = LiesGross(Leser) * 2L

                ' Versionsnummer überspringen, Formtyp laden.
                Leser.ReadInt32()
                ' The file-level type only sets the layer kind; each record's own type decides how
                ' that record is read.
                Dim DateiFormtyp As Shapeformtyp = CType(Leser.ReadInt32(), Shapeformtyp)
                Satz.Geometrieart = ArtVon(DateiFormtyp)

                ' Rechteck- und Höhenangaben werden übergangen; die Ausdehnung
                ' wird neu gerechnet.
                If DateilaengeByte <= 0 OrElse DateilaengeByte > Strom.Length Then
                    ' An implausible header length, including 0 from a short read, falls back to
                    ' the real stream length.
                    DateilaengeByte = Strom.Length
                End If

                Strom.Seek(cKopfLaenge, SeekOrigin.Begin)

                ' The +8 makes sure a whole record header (number and length, 4 bytes each) still
                ' fits; a shorter tail ends the loop.
                While Strom.Position + 8 <= DateilaengeByte
                    ' Datensatzkopf: Nummer, Länge in 16-bit-Wörtern (je BE).
                    Leser.ReadInt32()
                    Dim LaengeWort As Integer = LiesGross(Leser)
                    If LaengeWort <= 0 Then Exit While
                    ' The content length counts 16-bit words after the 8-byte header, so 10 words
                    ' end the record 20 bytes past the current position. The seek to this end
                    ' skips Z and M values that are never read.
                    Dim DatensatzEnde As Long = Strom.Position + LaengeWort * 2L
                    ' A record that would run past the file end stops reading, and the geometries
                    ' read so far are kept.
                    If DatensatzEnde > Strom.Length Then Exit While

                    Dim Formtyp As Shapeformtyp = CType(Leser.ReadInt32(), Shapeformtyp)
                    Dim Geometrie As Geometry = LiesEineGeometrie(Leser, Formtyp, Werk)
                    ' Nothing is added for null and unknown shapes too, so list index i stays the
                    ' i-th record and matches attribute row i.
                    Ausgabe.Add(Geometrie)

                    ' Zum Beginn des nächsten Datensatzes springen, falls
                    ' einzelne Formtypen Bytes liegengelassen haben.
                    Strom.Seek(DatensatzEnde, SeekOrigin.Begin)
                End While
            End Using
        End Using

        Return Ausgabe

    End Function

    ''' <summary>
    ''' Liest eine einzelne Geometrie; Formtyp steht bereits fest.
    ''' </summary>
    Private Shared Function LiesEineGeometrie(ByVal Leser As BinaryReader,
                                              ByVal Formtyp As Shapeformtyp,
                                              ByVal Werk As GeometryFactory) As Geometry

        Select Case Formtyp
            Case Shapeformtyp.Leer
                Return Nothing

            Case Shapeformtyp.Punkt,
                 Shapeformtyp.PunktZ,
                 Shapeformtyp.PunktM
                ' Z and M variants store X and Y first; their extra values are skipped by the
                ' caller's seek.
                Dim X As Double = Leser.ReadDouble()
                Dim Y As Double = Leser.ReadDouble()
                Return Werk.CreatePoint(New Coordinate(X, Y))

            Case Shapeformtyp.Mehrpunkt,
                 Shapeformtyp.MehrpunktZ,
                 Shapeformtyp.MehrpunktM
                LiesRechteck(Leser)
                Dim AnzahlPunkte As Integer = Leser.ReadInt32()
                PruefeAnzahl(Leser, AnzahlPunkte, 16)
                ' A count of 0 gives an empty array and so an empty multipoint.
                Dim Punkte(AnzahlPunkte - 1) As Point
                For i As Integer = 0 To AnzahlPunkte - 1
                    Punkte(i) = Werk.CreatePoint(New Coordinate(Leser.ReadDouble(),
                                                                Leser.ReadDouble()))
                Next
                Return Werk.CreateMultiPoint(Punkte)

            Case Shapeformtyp.Linienzug,
                 Shapeformtyp.LinienzugZ,
                 Shapeformtyp.LinienzugM
                Dim Teile = LiesTeile(Leser)
                ' A part of a single point makes no line and is dropped.
                Teile.RemoveAll(Function(Teil) Teil.Length < 2)
                If Teile.Count = 0 Then Return Nothing
                If Teile.Count = 1 Then
                    Return Werk.CreateLineString(Teile(0))
                End If
                Dim Linien(Teile.Count - 1) As LineString
                For i As Integer = 0 To Teile.Count - 1
                    Linien(i) = Werk.CreateLineString(Teile(i))
                Next
                Return Werk.CreateMultiLineString(Linien)

            Case Shapeformtyp.Flaeche,
                 Shapeformtyp.FlaecheZ,
                 Shapeformtyp.FlaecheM
                Return BaueFlaeche(LiesTeile(Leser), Werk)

            Case Else
                Return Nothing
        End Select

    End Function

    ''' <summary>
    ''' Prüft, ob die angegebene Anzahl Einträge noch in der Datei Platz hat.
    ''' </summary>
    Private Shared Sub PruefeAnzahl(ByVal Leser As BinaryReader,
                                    ByVal Anzahl As Integer,
                                    ByVal BytesJeEintrag As Integer)
        Dim Rest As Long = Leser.BaseStream.Length - Leser.BaseStream.Position
        ' CLng keeps the product from overflowing Integer. For example, 200,000,000 points × 16
        ' bytes is 3.2 billion, more than Integer holds.
        If CLng(Anzahl) * BytesJeEintrag > Rest Then
            Throw New EndOfStreamException("Die Shape-Datei endet vor dem Ende des Datensatzes.")
        End If
    End Sub

    ''' <summary>
    ''' Liest ein Begrenzungsrechteck (4 Doubles).
    ''' </summary>
    Private Shared Sub LiesRechteck(ByVal Leser As BinaryReader)
        Leser.ReadDouble()
        Leser.ReadDouble()
        Leser.ReadDouble()
        Leser.ReadDouble()
    End Sub

    ''' <summary>
    ''' Liest Linienzüge/Flächen: Teileliste und Punktliste.
    ''' Liefert je Teil die Koordinaten.
    ''' </summary>
    Private Shared Function LiesTeile(ByVal Leser As BinaryReader) As List(Of Coordinate())

        LiesRechteck(Leser)
        Dim AnzahlTeile As Integer = Leser.ReadInt32()
        Dim AnzahlPunkte As Integer = Leser.ReadInt32()
        ' Zero or negative counts give an empty part list; the remaining record bytes are skipped
        ' by the caller's seek.
        If AnzahlTeile <= 0 OrElse AnzahlPunkte <= 0 Then
            Return New List(Of Coordinate())()
        End If

        ' The count is checked before allocating, so a corrupt count cannot request more entries
        ' than the bytes left in the file.
        PruefeAnzahl(Leser, AnzahlTeile, 4)
        Dim Indizes(AnzahlTeile - 1) As Integer
        For i As Integer = 0 To AnzahlTeile - 1
            Indizes(i) = Leser.ReadInt32()
        Next

        PruefeAnzahl(Leser, AnzahlPunkte, 16)
        Dim Punkte(AnzahlPunkte - 1) As Coordinate
        For i As Integer = 0 To AnzahlPunkte - 1
            Punkte(i) = New Coordinate(Leser.ReadDouble(), Leser.ReadDouble())
        Next

        Dim Ausgabe As New List(Of Coordinate())()
        For i As Integer = 0 To AnzahlTeile - 1
            Dim Anfang As Integer = Indizes(i)
            ' Each part ends just before the next part's start index, and the last part runs to
            ' the final point. With indices {0, 5} and 9 points the parts are 0–4 and 5–8.
            Dim Ende As Integer = If(i < AnzahlTeile - 1,
                                     Indizes(i + 1) - 1,
                                     AnzahlPunkte - 1)
            ' Parts with out-of-range or decreasing indices are skipped instead of failing the
            ' whole record.
            If Anfang < 0 OrElse Ende >= AnzahlPunkte OrElse Ende < Anfang Then
                Continue For
            End If
            Dim Teil(Ende - Anfang) As Coordinate
            Array.Copy(Punkte, Anfang, Teil, 0, Ende - Anfang + 1)
            Ausgabe.Add(Teil)
        Next
        Return Ausgabe

    End Function

    ''' <summary>
    ''' Baut eine Fläche aus ihren Ringen. Ob ein Ring Außenring oder Loch
    ''' ist, wird aus dem Lagebezug gewonnen: liegt er in einer ungeraden
    ''' Anzahl anderer Ringe, ist er ein Loch. Der kleinste ihn umschließende
    ''' Außenring ist sein Vater. Außenringe erhalten zum Schluss den Umlauf
    ''' im Uhrzeigersinn, Löcher gegen den Uhrzeigersinn.
    ''' </summary>
    Private Shared Function BaueFlaeche(ByVal Teile As List(Of Coordinate()),
                                        ByVal Werk As GeometryFactory) As Geometry

        If Teile Is Nothing OrElse Teile.Count = 0 Then Return Nothing
        Dim Ringe As New List(Of LinearRing)()
        For Each Teil In Teile
            Dim Ring As LinearRing = BaueRing(Teil, Werk)
            If Ring IsNot Nothing Then Ringe.Add(Ring)
        Next
        If Ringe.Count = 0 Then Return Nothing
        ' A single ring is returned as stored, without a hole test or a change of orientation.
        If Ringe.Count = 1 Then
            Return Werk.CreatePolygon(Ringe(0))
        End If

        ' Räumlicher Index zum Suchen potenzieller Väter / Löcher.
        Dim Suche As New STRtree(Of LinearRing)()
        For Each Ring In Ringe
            Suche.Insert(Ring.EnvelopeInternal, Ring)
        Next
        Suche.Build()

        ' Zuordnung aller Ringe: wie oft liegt ein Ring in anderen Ringen?
        Dim Lagefinder As New Dictionary(Of LinearRing, IndexedPointInAreaLocator)()
        Dim Inhalte As New Dictionary(Of LinearRing, Double)()
        Dim Aussenringe As New List(Of LinearRing)()
        Dim Lochringe As New List(Of LinearRing)()
        For Each Ring In Ringe
            Dim ZahlUmschliessend As Integer = 0
            ' The query only narrows the search by intersecting envelopes. LiegtIn still requires
            ' full envelope containment and a point test.
            For Each Andere In Suche.Query(Ring.EnvelopeInternal)
                If Not Object.ReferenceEquals(Ring, Andere) AndAlso
                   LiegtIn(Ring, Andere, Lagefinder) Then
                    ZahlUmschliessend += 1
                End If
            Next
            ' Gerade Anzahl umschließender Ringe: Außenring;
            ' ungerade Anzahl: Loch.
            If ZahlUmschliessend Mod 2 = 0 Then
                Aussenringe.Add(Ring)
            Else
                Lochringe.Add(Ring)
            End If
        Next
        ' This runs only when every ring counted as a hole. The largest ring is then promoted so
        ' that at least one polygon results. Lochringe(0) exists because there are at least two
        ' rings here.
        If Aussenringe.Count = 0 Then
            ' Kein Außenring gefunden; größten Ring als Außenring behandeln.
            Dim Groesster As LinearRing = Lochringe(0)
            For Each Ring In Lochringe
                If Flaecheninhalt(Ring, Inhalte) > Flaecheninhalt(Groesster, Inhalte) Then
                    Groesster = Ring
                End If
            Next
            Aussenringe.Add(Groesster)
            Lochringe.Remove(Groesster)
        End If

        ' Jedem Loch den Außenring mit der kleinsten Fläche zuordnen, der es
        ' umschließt.
        Dim Loecher As New Dictionary(Of LinearRing, List(Of LinearRing))()
        ' Rings with the same vertices count as one key, so they share one list instead of clashing.
        For Each Ring In Aussenringe
            Loecher(Ring) = New List(Of LinearRing)()
        Next
        For Each Ring In Lochringe
            Dim Vater As LinearRing = Nothing
            ' Among all outer rings that contain the hole, the smallest is its nearest parent.
            ' With nested rings A, B, C and D, the ring D lies in both A and C. C has the smaller
            ' area and wins.
            Dim KleinsteFlaeche As Double = Double.MaxValue
            For Each Andere In Suche.Query(Ring.EnvelopeInternal)
                If Loecher.ContainsKey(Andere) AndAlso
                   LiegtIn(Ring, Andere, Lagefinder) Then
                    Dim Flaeche As Double = Flaecheninhalt(Andere, Inhalte)
                    If Flaeche < KleinsteFlaeche Then
                        KleinsteFlaeche = Flaeche
                        Vater = Andere
                    End If
                End If
            Next
            If Vater IsNot Nothing Then
                Loecher(Vater).Add(Ring)
            Else
                ' Loch ohne umschließenden Außenring; als eigener Außenring
                ' behandeln.
                Aussenringe.Add(Ring)
                Loecher(Ring) = New List(Of LinearRing)()
            End If
        Next

        Dim Polygone As New List(Of Polygon)()
        For Each Ring In Aussenringe
            ' Outer rings are turned clockwise and holes counter-clockwise.
            Dim Rand As LinearRing = MitUmlauf(Ring, False, Werk)
            Dim LochListe As LinearRing() = Loecher(Ring).ToArray()
            Polygone.Add(Werk.CreatePolygon(Rand, LoecherMitUmlauf(LochListe, Werk)))
        Next
        If Polygone.Count = 1 Then
            Return Polygone(0)
        End If
        Return Werk.CreateMultiPolygon(Polygone.ToArray())

    End Function

    ''' <summary>
    ''' Prüft, ob <paramref name="Innen"/> innerhalb von <paramref name="Aussen"/>
    ''' liegt. Der kostspielige Punkt-in-Fläche-Lagefinder wird für große Ringe
    ''' über einen Cache wiederverwendet.
    ''' </summary>
    Private Shared Function LiegtIn(ByVal Innen As LinearRing,
                                    ByVal Aussen As LinearRing,
                                    ByVal Lagefinder As Dictionary(Of LinearRing,
                                                                     IndexedPointInAreaLocator)) As Boolean

        ' The cheap envelope test comes first, since a ring whose envelope sticks out cannot lie
        ' inside.
        If Not Aussen.EnvelopeInternal.Contains(Innen.EnvelopeInternal) Then
            Return False
        End If

        Dim Lageermittler As IndexedPointInAreaLocator = Nothing
        Dim Strahlpunkte As Coordinate() = Nothing
        ' Rings with at least 64 points get an indexed locator, built once and kept in the cache
        ' for all later tests within this area. Smaller rings use the plain ray test.
        If Aussen.NumPoints >= cLagefinderAbPunkten Then
            If Not Lagefinder.TryGetValue(Aussen,
                                          Lageermittler) Then
                Lageermittler = New IndexedPointInAreaLocator(Aussen)
                Lagefinder.Add(Aussen, Lageermittler)
            End If
        Else
            Strahlpunkte = Aussen.Coordinates
        End If

        For Each PunktImRing As Coordinate In Innen.Coordinates
            Dim Lage As Location
            If Lageermittler IsNot Nothing Then
                Lage = Lageermittler.Locate(PunktImRing)
            Else
                Lage = PointLocation.LocateInRing(PunktImRing, Strahlpunkte)
            End If
            ' The first vertex of Innen that lies clearly inside or outside decides. Vertices on
            ' the boundary of Aussen are skipped. If all of them lie on the boundary, the ring
            ' counts as not contained, so two identical rings never contain each other.
            If Lage = Location.Interior Then
                Return True
            ElseIf Lage = Location.Exterior Then
                Return False
            End If
        Next

        Return False

    End Function

    Private Shared Function MitUmlauf(ByVal Ring As LinearRing,
                                      ByVal GegenUhrzeigersinn As Boolean,
                                      ByVal Werk As GeometryFactory) As LinearRing

        ' If the ring already runs in the wanted direction, the same ring object is returned
        ' unchanged.
        If Orientation.IsCCW(Ring.Coordinates) = GegenUhrzeigersinn Then Return Ring
        Dim Punkte As Coordinate() = Ring.Coordinates
        Dim Umgekehrt(Punkte.Length - 1) As Coordinate
        For i As Integer = 0 To Punkte.Length - 1
            Umgekehrt(i) = Punkte(Punkte.Length - 1 - i)
        Next
        Return Werk.CreateLinearRing(Umgekehrt)

    End Function

    Private Shared Function LoecherMitUmlauf(ByVal Loecher As LinearRing(),
                                             ByVal Werk As GeometryFactory) As LinearRing()

        If Loecher Is Nothing OrElse Loecher.Length = 0 Then Return Loecher
        Dim Ausgabe(Loecher.Length - 1) As LinearRing
        For i As Integer = 0 To Loecher.Length - 1
            Ausgabe(i) = MitUmlauf(Loecher(i), True, Werk)
        Next
        Return Ausgabe

    End Function

    Private Shared Function BaueRing(ByVal Koordinaten As Coordinate(),
                                     ByVal Werk As GeometryFactory) As LinearRing

        If Koordinaten Is Nothing OrElse Koordinaten.Length < 3 Then Return Nothing
        Dim Punkte As Coordinate() = Koordinaten
        ' Ende an den Anfang schließen, falls nötig.
        If Not Punkte(0).Equals2D(Punkte(Punkte.Length - 1)) Then
            ' ReDim Preserve allocates a new array, so the caller's part array stays unchanged.
            ' Three distinct points become four once closed.
            ReDim Preserve Punkte(Punkte.Length)
            Punkte(Punkte.Length - 1) = New Coordinate(Punkte(0).X, Punkte(0).Y)
        End If
        ' Ein geschlossener Ring benötigt mindestens 4 Punkte.
        If Punkte.Length < 4 Then Return Nothing
        ' A ring the factory rejects is dropped instead of aborting the whole area.
        Try
            Return Werk.CreateLinearRing(Punkte)
        Catch
            Return Nothing
        End Try

    End Function

    Private Shared Function Flaecheninhalt(ByVal Ring As LinearRing,
                                           ByVal Inhalte As Dictionary(Of LinearRing, Double)) As Double

        Dim Ausgabe As Double
        If Inhalte.TryGetValue(Ring, Ausgabe) Then Return Ausgabe
        ' The area is cached per ring because it is compared repeatedly while choosing parents and
        ' the largest ring.
        Ausgabe = Math.Abs(Area.OfRing(Ring.CoordinateSequence))
        Inhalte.Add(Ring, Ausgabe)
        Return Ausgabe

    End Function

    ''' <summary>
    ''' Ordnet einem Shape-Formtyp die Ebenenart zu.
    ''' </summary>
    Friend Shared Function ArtVon(ByVal Formtyp As Shapeformtyp) As Geometrieart
        Select Case Formtyp
            Case Shapeformtyp.Punkt,
                 Shapeformtyp.PunktZ,
                 Shapeformtyp.PunktM
                Return Geometrieart.Punkt
            Case Shapeformtyp.Linienzug,
                 Shapeformtyp.LinienzugZ,
                 Shapeformtyp.LinienzugM
                Return Geometrieart.Linie
            Case Shapeformtyp.Flaeche,
                 Shapeformtyp.FlaecheZ,
                 Shapeformtyp.FlaecheM
                Return Geometrieart.Flaeche
            Case Shapeformtyp.Mehrpunkt,
                 Shapeformtyp.MehrpunktZ,
                 Shapeformtyp.MehrpunktM
                Return Geometrieart.Mehrpunkt
            Case Else
                ' Null shapes and unknown types map to Unbestimmt.
                Return Geometrieart.Unbestimmt
        End Select
    End Function

    ''' <summary>
    ''' Liest eine 32-bit-Ganzzahl im Big-Endian-Format und dreht die
    ''' Reihenfolge in Little-Endian.
    ''' </summary>
    Private Shared Function LiesGross(ByVal Leser As BinaryReader) As Integer

        Dim Rohe As Byte() = Leser.ReadBytes(4)
        ' A short read yields 0 instead of throwing. Callers then see a wrong identifier, an empty
        ' record or an unusable file length.
        If Rohe.Length < 4 Then Return 0
        Array.Reverse(Rohe)
        Return BitConverter.ToInt32(Rohe, 0)

    End Function

#End Region

End Class
