' Stand-in for the outside library Google.OpenLocationCode (Plus codes), which NuGet does not
' serve here. Written from the Open Location Code specification with only the members that
' NORNERIO.Standard.GIS calls: the validity tests, decoding of full codes and encoding.
Namespace Google.OpenLocationCode

    ''' <summary>The cell a code stands for, given by its centre in degrees (WGS84).</summary>
    Public Class CodeArea
        Public Property CenterLatitude As Double
        Public Property CenterLongitude As Double
    End Class

    Public NotInheritable Class OpenLocationCode

        Private Const Alphabet As String = "23456789CFGHJMPQRVWX"
        Private Const Separator As String = "+"
        Private Const SeparatorPosition As Integer = 8
        Private Const Padding As String = "0"
        Private Const PairLength As Integer = 10
        Private Const MaxLength As Integer = 15

        ' After the ten pair digits each digit splits the cell into 5 rows (latitude) and 4 columns (longitude).
        Private Const GridRows As Integer = 5
        Private Const GridColumns As Integer = 4

        ' Steps per degree at the full length of 15 digits: 20^5 / 400 = 8000 after the pairs, then 5^5 or 4^5.
        Private Const LatSteps As Long = 25000000
        Private Const LngSteps As Long = 8192000

        Public Shared Function IsValid(ByVal Code As String) As Boolean

            Code = Code.ToUpperInvariant()
            Dim iSep As Integer = Code.IndexOf(Separator)

            ' Exactly one separator, at an even position after two to eight digits; never a single digit after it.
            If iSep < 2 OrElse iSep > SeparatorPosition OrElse iSep Mod 2 = 1 OrElse iSep <> Code.LastIndexOf(Separator) Then Return False
            If Code.Length - iSep - 1 = 1 Then Return False

            ' Padding only in full codes: from an even position in one run up to the separator, with nothing after it.
            Dim iPad As Integer = Code.IndexOf(Padding)
            If iPad >= 0 Then
                If iSep < SeparatorPosition OrElse iPad = 0 OrElse iPad Mod 2 = 1 OrElse Code.Length > iSep + 1 Then Return False
                If Code.Substring(iPad, iSep - iPad).Replace(Padding, "") <> "" Then Return False
            End If

            For Each c As Char In Code.Replace(Separator, "").Replace(Padding, "")
                If Alphabet.IndexOf(c) < 0 Then Return False
            Next

            ' The first pair of a full code must stay below 180 degrees of latitude and 360 of longitude.
            If iSep = SeparatorPosition AndAlso (Alphabet.IndexOf(Code(0)) * 20 >= 180 OrElse Alphabet.IndexOf(Code(1)) * 20 >= 360) Then Return False

            Return True

        End Function

        Public Shared Function IsShort(ByVal Code As String) As Boolean
            Return IsValid(Code) AndAlso Code.IndexOf(Separator) < SeparatorPosition
        End Function

        Public Shared Function Decode(ByVal Code As String) As CodeArea

            If Not IsValid(Code) OrElse IsShort(Code) Then Throw New ArgumentException("Not a full Open Location Code: " & Code)

            Dim sDigits As String = Code.ToUpperInvariant().Replace(Separator, "").Replace(Padding, "")

            ' Lower left corner and cell size, counted in steps of the finest grid from -90 / -180.
            Dim lLat As Long = 0, lLng As Long = 0
            Dim lLatSize As Long = 400 * LatSteps, lLngSize As Long = 400 * LngSteps

            For i As Integer = 0 To Math.Min(sDigits.Length, MaxLength) - 1
                Dim iDigit As Integer = Alphabet.IndexOf(sDigits(i))
                If i >= PairLength Then
                    lLatSize \= GridRows
                    lLngSize \= GridColumns
                    lLat += (iDigit \ GridColumns) * lLatSize
                    lLng += (iDigit Mod GridColumns) * lLngSize
                ElseIf i Mod 2 = 0 Then
                    lLatSize \= 20
                    lLngSize \= 20
                    lLat += iDigit * lLatSize
                Else
                    lLng += iDigit * lLngSize
                End If
            Next

            Return New CodeArea With {
                .CenterLatitude = (lLat + lLatSize / 2) / LatSteps - 90,
                .CenterLongitude = (lLng + lLngSize / 2) / LngSteps - 180}

        End Function

        Public Shared Function Encode(ByVal Latitude As Double, ByVal Longitude As Double, ByVal CodeLength As Integer) As String

            ' Both counted in steps of the finest grid from -90 / -180, lower edges inclusive; rounding to
            ' a millionth of a step only hides floating-point noise on exact cell edges.
            ' Latitude is clipped to -90..90, and 90 itself falls into the topmost cell.
            Dim lLat As Long = CLng(Math.Floor(Math.Round((Math.Max(-90, Math.Min(90, Latitude)) + 90) * LatSteps, 6)))
            lLat = Math.Min(lLat, 180 * LatSteps - 1)

            ' Longitude is brought into -180..180 (180 itself becomes -180).
            Dim lLng As Long = CLng(Math.Floor(Math.Round((Longitude + 180) * LngSteps, 6))) Mod (360 * LngSteps)
            If lLng < 0 Then lLng += 360 * LngSteps

            ' All 15 digits from the last: first the grid digits, then the pairs.
            Dim sCode As String = ""
            For i As Integer = 1 To MaxLength - PairLength
                sCode = Alphabet(CInt((lLat Mod GridRows) * GridColumns + lLng Mod GridColumns)) & sCode
                lLat \= GridRows
                lLng \= GridColumns
            Next
            For i As Integer = 1 To PairLength \ 2
                sCode = Alphabet(CInt(lLat Mod 20)) & Alphabet(CInt(lLng Mod 20)) & sCode
                lLat \= 20
                lLng \= 20
            Next

            sCode = sCode.Substring(0, Math.Min(CodeLength, MaxLength))
            If sCode.Length < SeparatorPosition Then Return sCode.PadRight(SeparatorPosition, Padding(0)) & Separator
            Return sCode.Insert(SeparatorPosition, Separator)

        End Function

    End Class

End Namespace
