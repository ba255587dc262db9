' Stand-in for Bezugssystem of the maker's library NORNERIO.Standard.WebTile (projection engine).
' Reads the proj4 texts of clsCoordinateSystems. The map projections run through ProjNET; the one
' projection ProjNET lacks (cylindrical equal-area, +proj=cea) and the datum shift to WGS84
' (+towgs84 in PROJ's position-vector convention) are computed here.
Imports System.Globalization
Imports ProjNet.CoordinateSystems
Imports ProjNet.CoordinateSystems.Transformations

Namespace NORNERIO.Standard.WebTile.Projektion

    ''' <summary>
    ''' A coordinate reference system read from a proj4 text. Instances never change after they are
    ''' built and may be shared across threads.
    ''' </summary>
    Public NotInheritable Class Bezugssystem

        ' Ellipsoids as a and inverse flattening
        Private Shared ReadOnly Ellipsoide As New Dictionary(Of String, Double()) From {
            {"bessel", {6377397.155, 299.1528128}},
            {"krass", {6378245, 298.3}},
            {"grs80", {6378137, 298.257222101}},
            {"wgs84", {6378137, 298.257223563}}}

        ' +datum: its ellipsoid and its shift to WGS84 (metres, seconds of arc, ppm)
        Private Shared ReadOnly Daten As New Dictionary(Of String, KeyValuePair(Of String, Double())) From {
            {"potsdam", New KeyValuePair(Of String, Double())("bessel", {598.1, 73.7, 418.2, 0.202, 0.045, -2.455, 6.7})},
            {"wgs84", New KeyValuePair(Of String, Double())("wgs84", {0, 0, 0, 0, 0, 0, 0})}}

        Private Shared ReadOnly Erlaubt As String() = {"proj", "zone", "south", "lat_0", "lon_0", "k", "k_0", "x_0", "y_0", "lat_1", "lat_2", "lat_ts",
            "ellps", "a", "b", "rf", "datum", "towgs84", "nadgrids", "units", "no_defs", "type"}

        Private Const WgsA As Double = 6378137
        Private Const WgsB As Double = WgsA - WgsA / 298.257223563
        Private Const Grad As Double = Math.PI / 180
        Private Const Bogensekunde As Double = Grad / 3600

        ' Projection (longlat, tmerc, merc, laea, lcc, cass, cea) and its parameters lat_0, lon_0, k, x_0,
        ' y_0, lat_1, lat_2. A parameter the projection does not use is 0 (k: 1); for merc and cea k is
        ' the scale on the equator.
        Private ReadOnly _Abbildung As String
        Private ReadOnly _Werte As Double()
        Private ReadOnly _A As Double
        Private ReadOnly _B As Double
        ' Shift to WGS84; Nothing when the text names no datum or has +nadgrids=@null: then, as in PROJ,
        ' the system's own longitude and latitude count as WGS84 ones.
        Private ReadOnly _Verschiebung As Double()
        ' ProjNET from the projected system to its own longitude and latitude and back; Nothing for
        ' longlat and cea.
        Private ReadOnly _Hin As MathTransform
        Private ReadOnly _Her As MathTransform

        Private Sub New(Abbildung As String, Werte As Double(), A As Double, B As Double, Verschiebung As Double())
            _Abbildung = Abbildung
            _Werte = Werte
            _A = A
            _B = B
            _Verschiebung = Verschiebung

            Dim Klasse As String
            Select Case Abbildung
                Case "tmerc" : Klasse = "transverse_mercator"
                Case "merc" : Klasse = "mercator_1sp"
                Case "laea" : Klasse = "lambert_azimuthal_equal_area"
                Case "lcc" : Klasse = "lambert_conformal_conic_2sp"
                Case "cass" : Klasse = "cassini_soldner"
                Case Else : Return
            End Select
            Dim Fabrik As New CoordinateSystemFactory()
            Dim Datum = Fabrik.CreateHorizontalDatum("Datum", DatumType.HD_Other, Fabrik.CreateEllipsoid("Ellipsoid", A, B, LinearUnit.Metre), New Wgs84ConversionInfo())
            Dim Geografisch = Fabrik.CreateGeographicCoordinateSystem("Geografisch", AngularUnit.Degrees, Datum, PrimeMeridian.Greenwich,
                New AxisInfo("Lon", AxisOrientationEnum.East), New AxisInfo("Lat", AxisOrientationEnum.North))
            Dim Parameter As New List(Of ProjectionParameter) From {
                New ProjectionParameter("latitude_of_origin", Werte(0)), New ProjectionParameter("central_meridian", Werte(1)),
                New ProjectionParameter("scale_factor", Werte(2)), New ProjectionParameter("false_easting", Werte(3)),
                New ProjectionParameter("false_northing", Werte(4))}
            If Abbildung = "lcc" Then
                Parameter.Add(New ProjectionParameter("standard_parallel_1", Werte(5)))
                Parameter.Add(New ProjectionParameter("standard_parallel_2", Werte(6)))
            End If
            Dim Projiziert = Fabrik.CreateProjectedCoordinateSystem("Projiziert", Geografisch, Fabrik.CreateProjection(Abbildung, Klasse, Parameter),
                LinearUnit.Metre, New AxisInfo("East", AxisOrientationEnum.East), New AxisInfo("North", AxisOrientationEnum.North))
            Dim Umrechnung As New CoordinateTransformationFactory()
            _Hin = Umrechnung.CreateFromCoordinateSystems(Projiziert, Geografisch).MathTransform
            _Her = Umrechnung.CreateFromCoordinateSystems(Geografisch, Projiziert).MathTransform
        End Sub

        ''' <summary>
        ''' Reads a proj4 text in any parameter order and letter case; Nothing for a text that cannot be read
        ''' or names something not supported here.
        ''' </summary>
        Public Shared Function AusProj4OderNichts(ByVal Proj4 As String) As Bezugssystem
            Try
                If Proj4 Is Nothing Then Return Nothing
                Dim P As New Dictionary(Of String, String)
                For Each Teil In Proj4.ToLowerInvariant.Split({" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                    If Not Teil.StartsWith("+") Then Return Nothing
                    Dim i = Teil.IndexOf("="c)
                    Dim Schluessel = If(i < 0, Teil.Substring(1), Teil.Substring(1, i - 1))
                    If Array.IndexOf(Erlaubt, Schluessel) < 0 Then Return Nothing
                    ' As in PROJ the first occurrence counts
                    If Not P.ContainsKey(Schluessel) Then P.Add(Schluessel, If(i < 0, "", Teil.Substring(i + 1)))
                Next
                If P.ContainsKey("units") AndAlso P("units") <> "m" Then Return Nothing
                If P.ContainsKey("type") AndAlso P("type") <> "crs" Then Return Nothing
                If P.ContainsKey("nadgrids") AndAlso P("nadgrids") <> "@null" Then Return Nothing

                Dim Zahl = Function(Name As String, Vorgabe As Double) If(P.ContainsKey(Name), Double.Parse(P(Name), NumberStyles.Float, CultureInfo.InvariantCulture), Vorgabe)

                ' Ellipsoid: +a (with +b or +rf, else a sphere), else +ellps, else the one of +datum
                Dim Datum As KeyValuePair(Of String, Double()) = Nothing
                If P.ContainsKey("datum") AndAlso Not Daten.TryGetValue(P("datum"), Datum) Then Return Nothing
                Dim A, B As Double
                If P.ContainsKey("a") Then
                    A = Zahl("a", 0)
                    B = If(P.ContainsKey("b"), Zahl("b", 0), If(P.ContainsKey("rf"), A - A / Zahl("rf", 0), A))
                Else
                    Dim Name = If(P.ContainsKey("ellps"), P("ellps"), Datum.Key)
                    If Name Is Nothing OrElse Not Ellipsoide.ContainsKey(Name) Then Return Nothing
                    A = Ellipsoide(Name)(0)
                    B = A - A / Ellipsoide(Name)(1)
                End If
                If Not (A > 0 AndAlso B > 0 AndAlso B <= A) Then Return Nothing

                ' Shift: none with +nadgrids=@null, else +towgs84 (3 or 7 values), else the one of +datum
                Dim Verschiebung As Double() = Nothing
                If P.ContainsKey("towgs84") Then
                    Dim Werte = P("towgs84").Split(","c).Select(Function(s) Double.Parse(s, NumberStyles.Float, CultureInfo.InvariantCulture)).ToList()
                    If Werte.Count <> 3 AndAlso Werte.Count <> 7 Then Return Nothing
                    Do While Werte.Count < 7 : Werte.Add(0) : Loop
                    Verschiebung = Werte.ToArray()
                ElseIf Datum.Value IsNot Nothing Then
                    Verschiebung = Datum.Value
                End If
                If P.ContainsKey("nadgrids") Then Verschiebung = Nothing
                ' A zero shift on an ellipsoid within a millimetre of WGS84's moves nothing
                If Verschiebung IsNot Nothing AndAlso Verschiebung.All(Function(v) v = 0) AndAlso
                   Math.Abs(A - WgsA) < 0.001 AndAlso Math.Abs(B - WgsB) < 0.001 Then Verschiebung = Nothing

                Dim Lat0 = Zahl("lat_0", 0), Lon0 = Zahl("lon_0", 0), K = Zahl("k", Zahl("k_0", 1)), X0 = Zahl("x_0", 0), Y0 = Zahl("y_0", 0)
                Dim Lat1 = Zahl("lat_1", 0), Lat2 = Zahl("lat_2", Lat1)
                Dim Abbildung = If(P.ContainsKey("proj"), P("proj"), "")
                Select Case Abbildung
                    Case "longlat", "latlong"
                        Return New Bezugssystem("longlat", {0, 0, 1, 0, 0, 0, 0}, A, B, Verschiebung)
                    Case "utm"
                        Dim Zone = Zahl("zone", 0)
                        If Zone < 1 OrElse Zone > 60 OrElse Zone <> Math.Floor(Zone) Then Return Nothing
                        Return New Bezugssystem("tmerc", {0, Zone * 6 - 183, 0.9996, 500000, If(P.ContainsKey("south"), 10000000, 0), 0, 0}, A, B, Verschiebung)
                    Case "tmerc"
                        Return New Bezugssystem("tmerc", {Lat0, Lon0, K, X0, Y0, 0, 0}, A, B, Verschiebung)
                    Case "merc", "cea"
                        ' A latitude of true scale sets the scale on the equator
                        If P.ContainsKey("lat_ts") Then
                            Dim Phi = Zahl("lat_ts", 0) * Grad
                            K = Math.Cos(Phi) / Math.Sqrt(1 - (1 - B * B / (A * A)) * Math.Sin(Phi) ^ 2)
                        End If
                        Return New Bezugssystem(Abbildung, {0, Lon0, K, X0, Y0, 0, 0}, A, B, Verschiebung)
                    Case "laea", "cass"
                        Return New Bezugssystem(Abbildung, {Lat0, Lon0, 1, X0, Y0, 0, 0}, A, B, Verschiebung)
                    Case "lcc"
                        ' Only the form with two different standard parallels and no extra scale
                        If Lat1 = Lat2 OrElse K <> 1 Then Return Nothing
                        Return New Bezugssystem("lcc", {Lat0, Lon0, 1, X0, Y0, Lat1, Lat2}, A, B, Verschiebung)
                End Select
                Return Nothing
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' True when both systems give the same coordinates: same projection with the same parameters,
        ''' same ellipsoid and same shift to WGS84.
        ''' </summary>
        Public Function IstDeckungsgleich(ByVal Anderes As Bezugssystem) As Boolean
            If Anderes Is Nothing OrElse _Abbildung <> Anderes._Abbildung Then Return False
            If Not Gleich({_A, _B}, {Anderes._A, Anderes._B}) OrElse Not Gleich(_Werte, Anderes._Werte) Then Return False
            If _Verschiebung Is Nothing OrElse Anderes._Verschiebung Is Nothing Then Return _Verschiebung Is Anderes._Verschiebung
            Return Gleich(_Verschiebung, Anderes._Verschiebung)
        End Function

        Private Shared Function Gleich(Eins As Double(), Zwei As Double()) As Boolean
            For i = 0 To Eins.Length - 1
                If Math.Abs(Eins(i) - Zwei(i)) > 0.000000000001 * Math.Max(1, Math.Abs(Eins(i))) Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' X and Y in the system's units (longitude first for geographic systems) to WGS84 latitude and
        ''' longitude in degrees; NaN in both on failure.
        ''' </summary>
        Public Sub NachWgs84(ByVal X As Double, ByVal Y As Double, ByRef Lat As Double, ByRef Lon As Double)
            Lat = Double.NaN
            Lon = Double.NaN
            Try
                If _Abbildung = "cea" Then
                    CeaZurueck(X, Y)
                ElseIf _Abbildung = "laea" AndAlso X = _Werte(3) AndAlso Y = _Werte(4) Then
                    ' ProjNET gives longitude 0 for the centre of the projection itself
                    X = _Werte(1)
                    Y = _Werte(0)
                ElseIf _Hin IsNot Nothing Then
                    Umrechnen(_Hin, X, Y)
                End If
                If _Verschiebung IsNot Nothing Then Verschiebe(X, Y, True)
                If Not Endlich(X, Y) Then Return
                Lon = X
                Lat = Y
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' X and Y in the units of Quelle become units of Ziel; False (with X and Y unchanged) when a
        ''' system is missing or the point cannot be converted.
        ''' </summary>
        Public Shared Function Rechne(ByRef X As Double, ByRef Y As Double, ByVal Quelle As Bezugssystem, ByVal Ziel As Bezugssystem) As Boolean
            If Quelle Is Nothing OrElse Ziel Is Nothing Then Return False
            Dim Lat, Lon As Double
            Quelle.NachWgs84(X, Y, Lat, Lon)
            If Double.IsNaN(Lat) Then Return False
            Try
                If Ziel._Verschiebung IsNot Nothing Then Ziel.Verschiebe(Lon, Lat, False)
                If Ziel._Abbildung = "cea" Then
                    Ziel.CeaHin(Lon, Lat)
                ElseIf Ziel._Her IsNot Nothing Then
                    Umrechnen(Ziel._Her, Lon, Lat)
                End If
            Catch ex As Exception
                Return False
            End Try
            If Not Endlich(Lon, Lat) Then Return False
            X = Lon
            Y = Lat
            Return True
        End Function

        ' ProjNET transformations are shared, so one thread at a time uses each
        Private Shared Sub Umrechnen(Umrechnung As MathTransform, ByRef X As Double, ByRef Y As Double)
            Dim Punkt As Double()
            SyncLock Umrechnung
                Punkt = Umrechnung.Transform({X, Y})
            End SyncLock
            X = Punkt(0)
            Y = Punkt(1)
        End Sub

        Private Shared Function Endlich(X As Double, Y As Double) As Boolean
            Return Not (Double.IsNaN(X) OrElse Double.IsInfinity(X) OrElse Double.IsNaN(Y) OrElse Double.IsInfinity(Y))
        End Function

        ' Longitude and latitude in degrees from the own datum to WGS84 (NachWgs84 True) or back: through
        ' geocentric coordinates and the seven-parameter Helmert transformation in the position-vector
        ' convention, with the small-angle rotation matrix and its transpose for the way back, as in PROJ.
        Private Sub Verschiebe(ByRef Lon As Double, ByRef Lat As Double, NachWgs84 As Boolean)
            Dim T = _Verschiebung
            Dim S = 1 + T(6) / 1000000.0
            Dim Rx = T(3) * Bogensekunde, Ry = T(4) * Bogensekunde, Rz = T(5) * Bogensekunde
            Dim X, Y, Z As Double
            If NachWgs84 Then
                Geozentrisch(Lon, Lat, _A, _B, X, Y, Z)
                Dim X2 = T(0) + S * (X - Rz * Y + Ry * Z)
                Dim Y2 = T(1) + S * (Rz * X + Y - Rx * Z)
                Dim Z2 = T(2) + S * (-Ry * X + Rx * Y + Z)
                Geodaetisch(X2, Y2, Z2, WgsA, WgsB, Lon, Lat)
            Else
                Geozentrisch(Lon, Lat, WgsA, WgsB, X, Y, Z)
                X = (X - T(0)) / S : Y = (Y - T(1)) / S : Z = (Z - T(2)) / S
                Geodaetisch(X + Rz * Y - Ry * Z, -Rz * X + Y + Rx * Z, Ry * X - Rx * Y + Z, _A, _B, Lon, Lat)
            End If
        End Sub

        ' Point on the ellipsoid (height 0) to geocentric X, Y, Z
        Private Shared Sub Geozentrisch(Lon As Double, Lat As Double, A As Double, B As Double, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)
            Dim E2 = 1 - B * B / (A * A)
            Dim Phi = Lat * Grad, Lambda = Lon * Grad
            Dim N = A / Math.Sqrt(1 - E2 * Math.Sin(Phi) ^ 2)
            X = N * Math.Cos(Phi) * Math.Cos(Lambda)
            Y = N * Math.Cos(Phi) * Math.Sin(Lambda)
            Z = N * (1 - E2) * Math.Sin(Phi)
        End Sub

        ' Geocentric X, Y, Z to longitude and latitude; tan(phi) = (Z + e² N sin(phi)) / p holds at any
        ' height, and the iteration gains a factor e² per step.
        Private Shared Sub Geodaetisch(X As Double, Y As Double, Z As Double, A As Double, B As Double, ByRef Lon As Double, ByRef Lat As Double)
            Dim E2 = 1 - B * B / (A * A)
            Dim P = Math.Sqrt(X * X + Y * Y)
            Dim Phi = Math.Atan2(Z, P * (1 - E2))
            For i = 1 To 10
                Phi = Math.Atan2(Z + E2 * A / Math.Sqrt(1 - E2 * Math.Sin(Phi) ^ 2) * Math.Sin(Phi), P)
            Next
            Lon = Math.Atan2(Y, X) / Grad
            Lat = Phi / Grad
        End Sub

        ' Cylindrical equal-area on the ellipsoid (Snyder, Map Projections: A Working Manual, 1987,
        ' pp. 81 and 88-89); Q is the authalic term, k (in _Werte) the scale on the equator.
        Private Function Q(SinPhi As Double) As Double
            Dim E = Math.Sqrt(1 - _B * _B / (_A * _A))
            If E = 0 Then Return 2 * SinPhi
            Return (1 - E * E) * (SinPhi / (1 - E * E * SinPhi * SinPhi) - Math.Log((1 - E * SinPhi) / (1 + E * SinPhi)) / (2 * E))
        End Function

        ' Longitude and latitude in degrees to x and y
        Private Sub CeaHin(ByRef X As Double, ByRef Y As Double)
            If Math.Abs(Y) > 90 Then Throw New ArgumentOutOfRangeException(NameOf(Y))
            X = _A * _Werte(2) * (X - _Werte(1)) * Grad + _Werte(3)
            Y = _A * Q(Math.Sin(Y * Grad)) / (2 * _Werte(2)) + _Werte(4)
        End Sub

        ' x and y to longitude and latitude in degrees, the latitude from the authalic one by Snyder's series
        Private Sub CeaZurueck(ByRef X As Double, ByRef Y As Double)
            Dim E2 = 1 - _B * _B / (_A * _A)
            Dim SinBeta = 2 * (Y - _Werte(4)) * _Werte(2) / (_A * Q(1))
            If Math.Abs(SinBeta) > 1 Then Throw New ArgumentOutOfRangeException(NameOf(Y))
            Dim Beta = Math.Asin(SinBeta)
            Dim Phi = Beta + (E2 / 3 + 31 * E2 ^ 2 / 180 + 517 * E2 ^ 3 / 5040) * Math.Sin(2 * Beta) +
                (23 * E2 ^ 2 / 360 + 251 * E2 ^ 3 / 3780) * Math.Sin(4 * Beta) + 761 * E2 ^ 3 / 45360 * Math.Sin(6 * Beta)
            X = _Werte(1) + (X - _Werte(3)) / (_A * _Werte(2)) / Grad
            Y = Phi / Grad
        End Sub

    End Class

End Namespace
