Imports System.IO
Imports NetTopologySuite.Geometries

Friend Class Shapeschreiber
    Private Const cDateikennung As Integer = 9994
    Private Const cVersion As Integer = 1000
    ''' <summary>
    ''' Header size in bytes, shared by .shp and .shx; it fixes the first record offset at 50 words
    ''' and the base of both file lengths.
    ''' </summary>
    Private Const cKopfLaenge As Integer = 100


    ''' <summary>
    ''' Uses today's date as the timestamp handed to the attribute file writer.
    ''' </summary>
    Friend Shared Sub Schreibe(Satz As Vektorsatz, Dateiname As String, Ueberschreiben As Boolean)
        Schreibe(Satz, Dateiname, Ueberschreiben, DateTime.Today)
    End Sub


    ''' <summary>
    ''' All record contents are built before any file is opened, so an unsupported geometry type
    ''' throws with no file touched; once writing starts the order is .shp, .shx, .dbf, and a
    ''' failure in a later step leaves the earlier files written.
    ''' </summary>
    Friend Shared Sub Schreibe(Satz As Vektorsatz, Dateiname As String, Ueberschreiben As Boolean, Zeitstempel As DateTime)
        If Satz Is Nothing Then Throw New ArgumentNullException("Satz")
        If Dateiname Is Nothing OrElse Dateiname.Trim() = "" Then
            Throw New ArgumentException("Kein Dateiname angegeben.", "Dateiname")
        End If

        ' Any given extension is dropped, so "daten\flur.dbf" and "daten\flur.shp" both give the
        ' base "daten\flur"; for a bare name the directory part is empty and the base is the name
        ' alone.
        Dim basis As String = Path.Combine(Path.GetDirectoryName(Dateiname), Path.GetFileNameWithoutExtension(Dateiname))
        Dim shpDatei As String = basis & ".shp"
        Dim shxDatei As String = basis & ".shx"
        Dim dbfDatei As String = basis & ".dbf"

        ' Only the .shp is checked; an existing .shx or .dbf beside it is replaced without asking.
        If Not Ueberschreiben AndAlso File.Exists(shpDatei) Then
            Throw New IOException("Die Datei besteht bereits: " & shpDatei)
        End If

        ' A set still of kind Unbestimmt maps to Leer here, which only succeeds when every
        ' geometry is empty, since BaueInhalt rejects any other geometry for that type.
        Dim formtyp As Shapeformtyp = FormtypVon(Satz.Geometrieart)
        Dim inhalte As New List(Of Byte())
        Dim gesamt As New Ausdehnung
        ' Every object yields exactly one record, empty ones included, so the record order follows
        ' the object list; only objects with geometry widen the extent, so null records do not
        ' pull the bounding box towards 0,0.
        For Each objekt As Vektorobjekt In Satz.Objekte
            Dim inhalt() As Byte = BaueInhalt(objekt.Geometrie, formtyp)
            inhalte.Add(inhalt)
            If Not objekt.OhneGeometrie Then gesamt.Erweitere(objekt.Ausdehnung)
        Next

        ' Header plus, per record, an 8-byte record header and its content: two points of 20
        ' content bytes each give 100 + 2 × 28 = 156 bytes, i.e. 78 words in the header.
        Dim dateilaenge As Long = cKopfLaenge
        For Each inhalt() As Byte In inhalte
            dateilaenge += 8 + inhalt.Length
        Next
        ' The header stores the length as a signed 32-bit count of words, so the byte total halved
        ' must fit in an Integer.
        If dateilaenge \ 2 > Integer.MaxValue Then
            Throw New IOException("Die Shape-Datei würde die Formatgrenze von 2 GB überschreiten.")
        End If

        SchreibeShp(shpDatei, inhalte, formtyp, gesamt, dateilaenge)
        SchreibeShx(shxDatei, inhalte, formtyp, gesamt)
        Sachdatendatei.Schreibe(Satz.Sachdaten, dbfDatei, Zeitstempel)
        ' The .dbf names its code page in byte 29; an old .cpg at the target would take precedence.
        File.Delete(basis & ".cpg")
    End Sub


    Private Shared Sub SchreibeShp(Dateiname As String, Inhalte As List(Of Byte()), Formtyp As Shapeformtyp, Gesamt As Ausdehnung, Dateilaenge As Long)
        Using strom As New FileStream(Dateiname, FileMode.Create, FileAccess.Write, FileShare.None)
            Using schreiber As New BinaryWriter(strom)
                ' The length is the precomputed total halved, which matches the bytes written
                ' below only because both come from the same content list.
                SchreibeKopf(schreiber, Formtyp, Gesamt, CInt(Dateilaenge \ 2))
                ' Record numbers start at 1; the length field excludes the 8-byte record header,
                ' so a 20-byte point content is written as 10.
                Dim datensatznummer As Integer = 1
                For Each inhalt() As Byte In Inhalte
                    SchreibeGross(schreiber, datensatznummer)
                    SchreibeGross(schreiber, inhalt.Length \ 2)
                    schreiber.Write(inhalt)
                    datensatznummer += 1
                Next
            End Using
        End Using
    End Sub


    Private Shared Sub SchreibeShx(Dateiname As String, Inhalte As List(Of Byte()), Formtyp As Shapeformtyp, Gesamt As Ausdehnung)
        ' Each index entry takes 8 bytes, so n records give (100 + 8n) / 2 words; three records
        ' give 62.
        Dim laenge As Integer = (cKopfLaenge + Inhalte.Count * 8) \ 2
        Using strom As New FileStream(Dateiname, FileMode.Create, FileAccess.Write, FileShare.None)
            Using schreiber As New BinaryWriter(strom)
                SchreibeKopf(schreiber, Formtyp, Gesamt, laenge)
                ' Offsets point at record headers in the .shp: the first is 50, and each step adds
                ' 4 words of record header plus the content words, so after a 10-word point the
                ' next offset is 64.
                Dim versatz As Integer = cKopfLaenge \ 2
                For Each inhalt() As Byte In Inhalte
                    SchreibeGross(schreiber, versatz)
                    SchreibeGross(schreiber, inhalt.Length \ 2)
                    versatz += 4 + inhalt.Length \ 2
                Next
            End Using
        End Using
    End Sub


    ''' <summary>
    ''' Lays out the 100-byte header: file code and five unused zeros big-endian, the word length
    ''' big-endian, version and shape type little-endian, the X/Y bounding box as four doubles, then
    ''' four zero doubles for the unused Z and M ranges; a missing or empty extent is written as all
    ''' zeros.
    ''' </summary>
    Private Shared Sub SchreibeKopf(Schreiber As BinaryWriter, Formtyp As Shapeformtyp, Gesamt As Ausdehnung, LaengeInWoertern As Integer)
        SchreibeGross(Schreiber, cDateikennung)
        For i As Integer = 1 To 5
            SchreibeGross(Schreiber, 0)
        Next
        SchreibeGross(Schreiber, LaengeInWoertern)
        Schreiber.Write(cVersion)
        Schreiber.Write(CInt(Formtyp))
        If Gesamt Is Nothing OrElse Gesamt.IstLeer() Then
            Schreiber.Write(0.0)
            Schreiber.Write(0.0)
            Schreiber.Write(0.0)
            Schreiber.Write(0.0)
        Else
            Schreiber.Write(Gesamt.MinX)
            Schreiber.Write(Gesamt.MinY)
            Schreiber.Write(Gesamt.MaxX)
            Schreiber.Write(Gesamt.MaxY)
        End If
        Schreiber.Write(0.0)
        Schreiber.Write(0.0)
        Schreiber.Write(0.0)
        Schreiber.Write(0.0)
    End Sub


    ''' <summary>
    ''' An empty or missing geometry becomes a 4-byte null shape (type 0) whatever the file type;
    ''' otherwise the content starts with the file's shape type, followed only by X and Y values, so
    ''' Z and M are not written.
    ''' </summary>
    Private Shared Function BaueInhalt(Geometrie As Geometry, Formtyp As Shapeformtyp) As Byte()
        If Geometrie Is Nothing OrElse Geometrie.IsEmpty Then Return BitConverter.GetBytes(0)
        Using strom As New MemoryStream
            Using schreiber As New BinaryWriter(strom)
                schreiber.Write(CInt(Formtyp))
                Select Case Formtyp
                    Case Shapeformtyp.Punkt
                        Dim k As Coordinate = Geometrie.Coordinate
                        schreiber.Write(k.X)
                        schreiber.Write(k.Y)
                    Case Shapeformtyp.Mehrpunkt
                        Dim knoten() As Coordinate = Geometrie.Coordinates
                        ' Multipoint layout: bounding box, point count, then X/Y pairs in the
                        ' geometry's coordinate order.
                        SchreibeRechteck(schreiber, Geometrie)
                        schreiber.Write(knoten.Length)
                        For Each k As Coordinate In knoten
                            schreiber.Write(k.X)
                            schreiber.Write(k.Y)
                        Next
                    ' Line and polygon layout: bounding box, part count, point count, the start
                    ' index of each part, then all points; a polygon with a closed 5-point shell
                    ' and a 4-point hole gives parts 0 and 5, 9 points and 4 + 32 + 8 + 8 + 144 =
                    ' 196 bytes.
                    Case Shapeformtyp.Linienzug, Shapeformtyp.Flaeche
                        Dim teile As List(Of Coordinate()) = TeileVon(Geometrie, Formtyp)
                        Dim anzahlKnoten As Integer = 0
                        For Each teil() As Coordinate In teile
                            anzahlKnoten += teil.Length
                        Next
                        SchreibeRechteck(schreiber, Geometrie)
                        schreiber.Write(teile.Count)
                        schreiber.Write(anzahlKnoten)
                        Dim versatz As Integer = 0
                        For Each teil() As Coordinate In teile
                            schreiber.Write(versatz)
                            versatz += teil.Length
                        Next
                        For Each teil() As Coordinate In teile
                            For Each k As Coordinate In teil
                                schreiber.Write(k.X)
                                schreiber.Write(k.Y)
                            Next
                        Next
                    ' Reached for Leer with a non-empty geometry, and for every Z, M and
                    ' Mehrflaeche type.
                    Case Else
                        Throw New NotSupportedException("Formtyp wird beim Schreiben nicht unterstützt: " & Formtyp.ToString())
                End Select
                ' The buffered writer is flushed so that ToArray sees every byte written.
                schreiber.Flush()
                Return strom.ToArray()
            End Using
        End Using
    End Function


    Private Shared Sub SchreibeRechteck(Schreiber As BinaryWriter, Geometrie As Geometry)
        Dim rahmen As Envelope = Geometrie.EnvelopeInternal
        Schreiber.Write(rahmen.MinX)
        Schreiber.Write(rahmen.MinY)
        Schreiber.Write(rahmen.MaxX)
        Schreiber.Write(rahmen.MaxY)
    End Sub


    ''' <summary>
    ''' For polygon files each shell is turned clockwise and each hole counter-clockwise, shell
    ''' first and then its holes; components that are not polygons, and empty ones, are skipped and
    ''' add no part.
    ''' </summary>
    Private Shared Function TeileVon(Geometrie As Geometry, Formtyp As Shapeformtyp) As List(Of Coordinate())
        Dim teile As New List(Of Coordinate())
        If Formtyp = Shapeformtyp.Flaeche Then
            For i As Integer = 0 To Geometrie.NumGeometries - 1
                Dim vieleck As Polygon = TryCast(Geometrie.GetGeometryN(i), Polygon)
                If vieleck Is Nothing OrElse vieleck.IsEmpty Then Continue For
                teile.Add(MitUmlauf(vieleck.ExteriorRing.Coordinates, False))
                For j As Integer = 0 To vieleck.NumInteriorRings - 1
                    teile.Add(MitUmlauf(vieleck.GetInteriorRingN(j).Coordinates, True))
                Next
            Next
        Else
            ' For line files each non-empty component becomes one part with its coordinates as
            ' stored.
            For i As Integer = 0 To Geometrie.NumGeometries - 1
                Dim einzel As Geometry = Geometrie.GetGeometryN(i)
                If einzel Is Nothing OrElse einzel.IsEmpty Then Continue For
                teile.Add(einzel.Coordinates)
            Next
        End If
        Return teile
    End Function


    ''' <summary>
    ''' Rings with fewer than 3 coordinates have no usable orientation and are returned as is; a
    ''' ring already in the wanted direction comes back as the same array, otherwise a reversed copy
    ''' is returned and the input stays unchanged.
    ''' </summary>
    Private Shared Function MitUmlauf(Koordinaten() As Coordinate, GegenUhrzeigersinn As Boolean) As Coordinate()
        If Koordinaten Is Nothing OrElse Koordinaten.Length < 3 Then Return Koordinaten
        If NetTopologySuite.Algorithm.Orientation.IsCCW(Koordinaten) = GegenUhrzeigersinn Then Return Koordinaten
        Dim gespiegelt(Koordinaten.Length - 1) As Coordinate
        For i As Integer = 0 To Koordinaten.Length - 1
            gespiegelt(i) = Koordinaten(Koordinaten.Length - 1 - i)
        Next
        Return gespiegelt
    End Function


    ''' <summary>
    ''' Unbestimmt and any other unmapped kind become Leer.
    ''' </summary>
    Friend Shared Function FormtypVon(Art As Geometrieart) As Shapeformtyp
        Select Case Art
            Case Geometrieart.Punkt
                Return Shapeformtyp.Punkt
            Case Geometrieart.Linie
                Return Shapeformtyp.Linienzug
            Case Geometrieart.Flaeche
                Return Shapeformtyp.Flaeche
            Case Geometrieart.Mehrpunkt
                Return Shapeformtyp.Mehrpunkt
            Case Else
                Return Shapeformtyp.Leer
        End Select
    End Function


    ''' <summary>
    ''' BitConverter gives little-endian bytes on the usual little-endian platforms, so reversing
    ''' them yields the big-endian order the header fields need.
    ''' </summary>
    Private Shared Sub SchreibeGross(Schreiber As BinaryWriter, Wert As Integer)
        Dim bytes As Byte() = BitConverter.GetBytes(Wert)
        Array.Reverse(bytes)
        Schreiber.Write(bytes)
    End Sub

End Class
