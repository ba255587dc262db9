' Stand-in server for the three remote web services that NORNERIO.Standard.GIS calls: a WMS
' (GetCapabilities only, answered with Faehigkeiten.xml beside the program), the mapcode service
' (api.mapcode.com: /mapcode/codes/{lat},{lon} and /mapcode/coords/{code}[?context=...]) and the
' what3words service (api.what3words.com: /v3/convert-to-3wa and /v3/convert-to-coordinates).
' Usage: mono Dienste.exe PORT. It listens on 127.0.0.1:PORT and takes both ordinary request lines
' ("GET /wms?... HTTP/1.1") and, as a forward proxy, absolute ones ("GET https://api.mapcode.com/...
' HTTP/1.1"), answering by path. The codes follow simple reversible rules of its own (below), not
' those of the real services: only codes that it made itself can be decoded.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Dienste

    Private Const W3WSchluessel As String = "YOUR_W3W_API_KEY"

    Sub Main(ByVal Argumente As String())

        Dim oHoerer As New TcpListener(IPAddress.Loopback, CInt(Argumente(0)))
        oHoerer.Start()
        Console.WriteLine("Dienste hoeren auf 127.0.0.1:" & Argumente(0))

        Do
            Dim oClient As TcpClient = oHoerer.AcceptTcpClient()
            ' A client that goes away before its answer is written costs only its own connection.
            ThreadPool.QueueUserWorkItem(Sub()
                                             Try
                                                 Bediene(oClient)
                                             Catch ex As IOException
                                             End Try
                                         End Sub)
        Loop

    End Sub

    ''' <summary>Reads one GET request, answers it and closes the connection.</summary>
    Private Sub Bediene(ByVal Client As TcpClient)

        Using Client

            Dim oStrom As NetworkStream = Client.GetStream()
            Dim oLeser As New StreamReader(oStrom, Encoding.ASCII)
            Dim oZeile As String = oLeser.ReadLine()
            Do While oLeser.ReadLine() <> ""
            Loop

            Dim oStatus As Integer = 200
            Dim oArt As String = "application/json; charset=utf-8"
            Dim oInhalt As String

            Try
                ' An absolute request target stays as it is; a path is taken relative to this server.
                Dim oZiel As New Uri(New Uri("http://127.0.0.1/"), oZeile.Split(" "c)(1))
                Dim oPfad As String = Uri.UnescapeDataString(oZiel.AbsolutePath)
                Dim oWerte As Dictionary(Of String, String) = Parameter(oZiel.Query)

                If oPfad.StartsWith("/mapcode/codes/") Then
                    Dim oLage = oPfad.Substring(15).Split(","c)
                    oInhalt = MapcodeCodes(Zahl(oLage(0)), Zahl(oLage(1)))
                ElseIf oPfad.StartsWith("/mapcode/coords/") Then
                    oInhalt = MapcodeKoordinaten(oPfad.Substring(16), If(oWerte.ContainsKey("context"), oWerte("context"), ""))
                ElseIf oPfad.StartsWith("/v3/") AndAlso If(oWerte.ContainsKey("key"), oWerte("key"), "") <> W3WSchluessel Then
                    oStatus = 401
                    oInhalt = "{""error"":{""code"":""InvalidKey"",""message"":""Unbekannter Schluessel""}}"
                ElseIf oPfad = "/v3/convert-to-3wa" Then
                    Dim oLage = oWerte("coordinates").Split(","c)
                    oInhalt = DreiWorte(Zahl(oLage(0)), Zahl(oLage(1)))
                ElseIf oPfad = "/v3/convert-to-coordinates" Then
                    oInhalt = DreiWorteZurueck(oWerte("words"))
                ElseIf oWerte.ContainsKey("request") AndAlso oWerte("request").ToLower = "getcapabilities" Then
                    oArt = "text/xml; charset=utf-8"
                    oInhalt = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Faehigkeiten.xml"))
                Else
                    oStatus = 404
                    oInhalt = "{""error"":""Unbekannte Adresse""}"
                End If
            Catch ex As Exception
                ' Unreadable numbers or codes, missing parameters.
                oStatus = 400
                oInhalt = "{""error"":""" & ex.GetType().Name & """}"
            End Try

            Dim oKoerper As Byte() = Encoding.UTF8.GetBytes(oInhalt)
            Dim oKopf As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 " & oStatus & " " & CType(oStatus, HttpStatusCode).ToString() & vbCrLf &
                                                          "Content-Type: " & oArt & vbCrLf &
                                                          "Content-Length: " & oKoerper.Length & vbCrLf &
                                                          "Connection: close" & vbCrLf & vbCrLf)
            oStrom.Write(oKopf, 0, oKopf.Length)
            oStrom.Write(oKoerper, 0, oKoerper.Length)

        End Using

    End Sub

    Private Function Parameter(ByVal Abfrage As String) As Dictionary(Of String, String)
        Dim oWerte As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each oTeil In Abfrage.TrimStart("?"c).Split("&"c)
            Dim oPaar = oTeil.Split({"="c}, 2)
            If oPaar(0) <> "" Then oWerte(Uri.UnescapeDataString(oPaar(0))) = If(oPaar.Length > 1, Uri.UnescapeDataString(oPaar(1).Replace("+", " ")), "")
        Next
        Return oWerte
    End Function

    Private Function Zahl(ByVal Text As String) As Double
        Return Double.Parse(Text, NumberStyles.Float, CultureInfo.InvariantCulture)
    End Function

    Private Function Zahltext(ByVal Wert As Double) As String
        Return Wert.ToString("0.0######", CultureInfo.InvariantCulture)
    End Function

#Region "Mapcode"

    ' Rule of this stand-in: positions are counted in steps of 1/10000 degree. The international code
    ' counts from 90°S and 180°W in five base-32 digits each for latitude and longitude, "LLLLL.OOOOO".
    ' A territory is a square of 1 or 10 degrees named by its south-west corner and size, e.g.
    ' "N52E009-1" or "N50E000-10"; its local code counts from that corner in 3 or 4 digits.

    Private Const Ziffernsatz As String = "0123456789ABCDEFGHJKMNPQRSTVWXYZ"
    Private Const Schritte As Integer = 10000

    Private Function Ziffern(ByVal Wert As Long, ByVal Stellen As Integer) As String
        Dim oText As String = ""
        For lp As Integer = 1 To Stellen
            oText = Ziffernsatz(CInt(Wert Mod 32)) & oText
            Wert \= 32
        Next
        Return oText
    End Function

    Private Function Wert(ByVal Ziffern As String) As Long
        Dim oWert As Long = 0
        For Each oZeichen In Ziffern.ToUpper
            Dim oZiffer As Integer = Ziffernsatz.IndexOf(oZeichen)
            If oZiffer < 0 Then Throw New FormatException()
            oWert = oWert * 32 + oZiffer
        Next
        Return oWert
    End Function

    ''' <summary>Name of the territory of Groesse degrees that holds the point.</summary>
    Private Function Gebiet(ByVal Lat As Double, ByVal Lon As Double, ByVal Groesse As Integer) As String
        Dim oLat As Integer = CInt(Math.Floor(Lat / Groesse)) * Groesse
        Dim oLon As Integer = CInt(Math.Floor(Lon / Groesse)) * Groesse
        Return If(oLat < 0, "S", "N") & Math.Abs(oLat).ToString("00") & If(oLon < 0, "W", "E") & Math.Abs(oLon).ToString("000") & "-" & Groesse
    End Function

    Private Function LokalerCode(ByVal Lat As Double, ByVal Lon As Double, ByVal Groesse As Integer) As String
        Dim oStellen As Integer = If(Groesse = 1, 3, 4)
        ' Rounded before the floor, so a point on a step edge is not put one step low by the product.
        Return Ziffern(CLng(Math.Floor(Math.Round((Lat - Math.Floor(Lat / Groesse) * Groesse) * Schritte, 6))), oStellen) & "." &
               Ziffern(CLng(Math.Floor(Math.Round((Lon - Math.Floor(Lon / Groesse) * Groesse) * Schritte, 6))), oStellen)
    End Function

    ''' <summary>
    ''' The codes of a point. Each territory entry ends with its territory, and the international code
    ''' stands only in "international", as MapCode_Encode reads them.
    ''' </summary>
    Private Function MapcodeCodes(ByVal Lat As Double, ByVal Lon As Double) As String
        Dim oInternational As String = Ziffern(CLng(Math.Floor((Lat + 90) * Schritte)), 5) & "." & Ziffern(CLng(Math.Floor((Lon + 180) * Schritte)), 5)
        Dim oLokal As String = "{""mapcode"":""" & LokalerCode(Lat, Lon, 1) & """,""territory"":""" & Gebiet(Lat, Lon, 1) & """}"
        Dim oWeit As String = "{""mapcode"":""" & LokalerCode(Lat, Lon, 10) & """,""territory"":""" & Gebiet(Lat, Lon, 10) & """}"
        Return "{""local"":" & oLokal & ",""international"":{""mapcode"":""" & oInternational & """},""mapcodes"":[" & oLokal & "," & oWeit & "]}"
    End Function

    ''' <summary>The point of a code: an international one without context, a local one of the territory Kontext.</summary>
    Private Function MapcodeKoordinaten(ByVal Code As String, ByVal Kontext As String) As String

        Dim oTeile = Code.Split("."c)
        If oTeile.Length <> 2 Then Throw New FormatException()
        Dim oLat As Double, oLon As Double

        If Kontext = "" Then
            If oTeile(0).Length <> 5 OrElse oTeile(1).Length <> 5 Then Throw New FormatException()
            oLat = (Wert(oTeile(0)) + 0.5) / Schritte - 90
            oLon = (Wert(oTeile(1)) + 0.5) / Schritte - 180
        Else
            ' "N52E009-1": corner and size of the territory.
            Dim oGebiet = Kontext.ToUpper.Split("-"c)
            Dim oGroesse As Integer = CInt(oGebiet(1))
            Dim oOst As Integer = oGebiet(0).IndexOfAny({"E"c, "W"c})
            oLat = CInt(oGebiet(0).Substring(1, oOst - 1)) * If(oGebiet(0)(0) = "S"c, -1, 1)
            oLon = CInt(oGebiet(0).Substring(oOst + 1)) * If(oGebiet(0)(oOst) = "W"c, -1, 1)
            Dim oStellen As Integer = If(oGroesse = 1, 3, 4)
            If oTeile(0).Length <> oStellen OrElse oTeile(1).Length <> oStellen Then Throw New FormatException()
            oLat += (Wert(oTeile(0)) + 0.5) / Schritte
            oLon += (Wert(oTeile(1)) + 0.5) / Schritte
        End If

        ' latDeg ends at a comma and lonDeg, the last member, at "}", as MapCode_Decode reads them.
        Return "{""latDeg"":" & Zahltext(oLat) & ",""lonDeg"":" & Zahltext(oLon) & "}"

    End Function

#End Region

#Region "what3words"

    ' Rule of this stand-in: positions are counted in steps of 1/30000 degree from 90°S and 180°W and
    ' joined to one number, latitude step * 10800000 + longitude step. Its three base-64000 digits
    ' are the three words, each of three syllables (8 consonants × 5 vowels = 40 syllables, 40³ = 64000).

    Private Const Konsonanten As String = "bdfgklmt"
    Private Const Vokale As String = "aeiou"
    Private Const W3WSchritte As Integer = 30000
    Private Const Laengen As Long = 360L * W3WSchritte

    Private Function Wort(ByVal Wert As Long) As String
        Dim oWort As String = ""
        For lp As Integer = 1 To 3
            Dim oSilbe As Integer = CInt(Wert Mod 40)
            oWort = Konsonanten(oSilbe \ 5) & Vokale(oSilbe Mod 5) & oWort
            Wert \= 40
        Next
        Return oWort
    End Function

    Private Function WortWert(ByVal Wort As String) As Long
        If Wort.Length <> 6 Then Throw New FormatException()
        Dim oWert As Long = 0
        For lp As Integer = 0 To 4 Step 2
            Dim oKonsonant As Integer = Konsonanten.IndexOf(Wort(lp))
            Dim oVokal As Integer = Vokale.IndexOf(Wort(lp + 1))
            If oKonsonant < 0 OrElse oVokal < 0 Then Throw New FormatException()
            oWert = oWert * 40 + oKonsonant * 5 + oVokal
        Next
        Return oWert
    End Function

    ''' <summary>
    ''' The answer of both what3words addresses: "words" first and followed by a comma, and the
    ''' coordinates last with "lat" as their last member, as What3Words_Encode and _Decode read them.
    ''' </summary>
    Private Function DreiWorteAntwort(ByVal Worte As String, ByVal Lat As Double, ByVal Lon As Double) As String
        Return "{""words"":""" & Worte & """,""coordinates"":{""lng"":" & Zahltext(Lon) & ",""lat"":" & Zahltext(Lat) & "}}"
    End Function

    Private Function DreiWorte(ByVal Lat As Double, ByVal Lon As Double) As String
        Dim oZahl As Long = CLng(Math.Floor((Lat + 90) * W3WSchritte)) * Laengen + CLng(Math.Floor((Lon + 180) * W3WSchritte))
        Dim oWorte As String = Wort(oZahl \ 64000L \ 64000L) & "." & Wort((oZahl \ 64000L) Mod 64000L) & "." & Wort(oZahl Mod 64000L)
        Return DreiWorteZurueck(oWorte)
    End Function

    Private Function DreiWorteZurueck(ByVal Worte As String) As String
        Dim oWorte = Worte.ToLower.Split("."c)
        If oWorte.Length <> 3 Then Throw New FormatException()
        Dim oZahl As Long = (WortWert(oWorte(0)) * 64000L + WortWert(oWorte(1))) * 64000L + WortWert(oWorte(2))
        Return DreiWorteAntwort(Worte.ToLower, (oZahl \ Laengen + 0.5) / W3WSchritte - 90, (oZahl Mod Laengen + 0.5) / W3WSchritte - 180)
    End Function

#End Region

End Module
