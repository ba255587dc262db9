Imports NORNERIO.Standard.WebTile
Imports NORNERIO.Standard.WebTile.Projektion
Imports NetTopologySuite.Geometries
Imports NORNERIO.Standard.BaseClasses

''' <summary>
''' Methods report a failed conversion as False. Identical source and target codes return True
''' without touching the values.
''' </summary>
Public Class clsProjection

	Dim _Factory As clsGeometryFactory = Nothing

	''' <summary>
	''' Created on first access, so an instance that never converts geometries never builds a
	''' factory.
	''' </summary>
	Private ReadOnly Property Factory As GeometryFactory
		Get
			If _Factory Is Nothing Then _Factory = New clsGeometryFactory
			Return _Factory.Factory
		End Get
	End Property

	Dim _CoordSystems As clsCoordinateSystems = Nothing

	Private ReadOnly Property CoordSystems As clsCoordinateSystems
		Get
			If _CoordSystems Is Nothing Then _CoordSystems = New clsCoordinateSystems
			Return _CoordSystems
		End Get
	End Property

	''' <summary>
	''' Rechnet einen Punkt aus dem WebMercator-System in das geografische System WGS84 um - in Grad.
	''' </summary>
	''' <param name="Coordinate"></param>
	''' <returns></returns>
	Public Function WebMercatorToGeographic(ByRef Coordinate As Coordinate) As Boolean

		' die Koordinaten sind in metern
		Dim x = Coordinate.X
		Dim y = Coordinate.Y

		' Prüfen auf unzulässige Werte.
		If x < -20037508.34278924 OrElse x > 20037508.34278924 Then Return False

		' Rechenregeln von EPSG:4326 in 3857 und zurück
		Dim lonGrad = x / 6378137 * (180 / Math.PI)
		' With x inside the range, lonGrad lies in -180..180 and Faktor is 0. The exception is
		' exactly x = 20037508.34278924, where lonGrad = 180, Faktor = 1 and the result is
		' -180.
		Dim Faktor = Math.Floor((lonGrad + 180) / 360)
		Dim lon = lonGrad - (Faktor * 360)
		' Inverse of the Mercator y formula, where (1 * y * -1) is simply -y. For example, y =
		' 0 gives π/2 - 2·atan(1) = 0.
		Dim lat = (Math.PI / 2) - 2 * Math.Atan(Math.Exp((1 * y * -1) / 6378137))
		Dim latGrad = lat * (180 / Math.PI)

		' Coordinate is a reference type, so the caller's object, and anyone sharing it, sees
		' the new values.
		Coordinate.X = lon
		Coordinate.Y = latGrad

		Return True

	End Function

	''' <summary>
	''' Rechnet einen Punkt aus dem Geografischen Bezugssystem WGS84 in das von Google verwendete Mercator-System.
	''' 
	''' WGS84 ist in Grad, die Mercator-relevanten Punkte in Meter.
	''' </summary>
	''' <param name="Coordinate"></param>
	''' <returns></returns>
	Public Function GeographicToWebMercator(ByRef Coordinate As Coordinate) As Boolean

		Dim x = Coordinate.X
		Dim y = Coordinate.Y

		If y < -90 Or y > 90 Or x < -180 Or x > 180 Then Return False

		' ln((1 + sin φ) / (1 - sin φ)) is infinite at the poles, so they are pulled in
		' slightly. 89.9999° still yields a y of about 8.9e7 m, far beyond the ±20037508 m
		' range of x.
		If y = -90 Then y = -89.9999
		If y = 90 Then y = 89.9999

		' 0.017453292519943295 is π/180, and 3189068.5 is half of 6378137, which makes the log
		' term equal to R·ln(tan(45° + φ/2)). For example, x = 180 gives 20037508.34.
		Dim lon = x * 0.017453292519943295
		Dim xMerc = 6378137 * lon
		Dim lat = y * 0.017453292519943295
		Dim yMerc = 3189068.5 * Math.Log(((1.0 + Math.Sin(lat)) / (1.0 - Math.Sin(lat))))

		Coordinate.X = xMerc
		Coordinate.Y = yMerc

		Return True

	End Function

	''' <summary>
	''' Rechnet einen Punkt aus dem GK-Bezugssystem ins einem gewünschten Bezugssystem. 
	''' 
	''' Wertet das Bezugssystem aus dem Minimal- und Maximalabstand des x-Wertes.
	''' </summary>
	Public Function ProjectPointGKToEPSG(ByRef Coordinate As Coordinate, TargetSystem As clsCoordinateSystems.eKnownEPSGSystems) As Boolean
		' VB copies Coordinate.X and Coordinate.Y into temporaries and writes them back after
		' the call, so the coordinate receives the result.
		Return ProjectPointGKToEPSG(Coordinate.X, Coordinate.Y, TargetSystem)
	End Function

	''' <summary>
	''' Rechnet einen Punkt aus dem GK-Bezugssystem ins einem gewünschten Bezugssystem. 
	''' 
	''' Wertet das Bezugssystem aus dem Minimal- und Maximalabstand des x-Wertes.
	''' </summary>
	Public Function ProjectPointGKToEPSG(ByRef Rechtswert As Double, ByRef Hochwert As Double, TargetSystem As clsCoordinateSystems.eKnownEPSGSystems) As Boolean

		If Not CoordSystems.IsKnownSystem(TargetSystem) Then
			Return False
		End If

		Dim QuellsystemGK As Integer

		' The Gauss-Krüger zone is the millions digit of the easting, so 3500000 lies in zone
		' 3 and maps to 31467. The bounds are exclusive, so an easting of exactly 3000000
		' matches no zone and returns False.
		If Rechtswert > 2000000 AndAlso Rechtswert < 3000000 Then
			QuellsystemGK = 31466
		ElseIf Rechtswert > 3000000 AndAlso Rechtswert < 4000000 Then
			QuellsystemGK = 31467
		ElseIf Rechtswert > 4000000 AndAlso Rechtswert < 5000000 Then
			QuellsystemGK = 31468
		ElseIf Rechtswert > 5000000 AndAlso Rechtswert < 6000000 Then
			QuellsystemGK = 31469
		Else
			Return False
		End If

		Dim Zielkode As Integer = TargetSystem
		' Working copies keep the caller's values unchanged when the conversion fails.
		Dim worldX = Rechtswert
		Dim worldY = Hochwert

		If Not ProjectPoint(worldX, worldY, QuellsystemGK, Zielkode) Then
			Return False
		Else
			If Not CoordSystems.HasDecimals(TargetSystem) Then
				worldX = Math.Round(worldX, 0)
				worldY = Math.Round(worldY, 0)
			End If
			Rechtswert = worldX
			Hochwert = worldY
			Return True
		End If

	End Function

	''' <summary>
	''' Rechnet einen Punkt aus dem GK-Bezugssystem direkt ins WGS84-System um.
	''' 
	''' Wertet das Bezugssystem aus dem Minimal- und Maximalabstand des x-Wertes.
	''' </summary>
	Public Function ProjectPointGKToWGS84(ByRef Coordinate As Coordinate) As Boolean
		Return ProjectPointGKToWGS84(Coordinate.X, Coordinate.Y)
	End Function

	''' <summary>
	''' Rechnet einen Punkt aus dem GK-Bezugssystem direkt ins WGS84-System um.
	''' 
	''' Wertet das Bezugssystem aus dem Minimal- und Maximalabstand des x-Wertes.
	''' </summary>
	Public Function ProjectPointGKToWGS84(ByRef Rechtswert As Double, ByRef Hochwert As Double) As Boolean

		Dim QuellsystemEPSG As Integer

		If Rechtswert > 2000000 AndAlso Rechtswert < 3000000 Then
			QuellsystemEPSG = 31466
		ElseIf Rechtswert > 3000000 AndAlso Rechtswert < 4000000 Then
			QuellsystemEPSG = 31467
		ElseIf Rechtswert > 4000000 AndAlso Rechtswert < 5000000 Then
			QuellsystemEPSG = 31468
		ElseIf Rechtswert > 5000000 AndAlso Rechtswert < 6000000 Then
			QuellsystemEPSG = 31469
		Else
			Return False
		End If

		' The target is fixed at 4326, and the zone is chosen exactly as in
		' ProjectPointGKToEPSG.
		Dim Zielkode As Integer = 4326
		Dim worldX = Rechtswert
		Dim worldY = Hochwert

		If Not ProjectPoint(worldX, worldY, QuellsystemEPSG, Zielkode) Then
			Return False
		Else
			Rechtswert = worldX
			Hochwert = worldY
			Return True
		End If

	End Function

	''' <summary>
	''' Rechnet einen Punkt in WGS84 - also EPSG:4326 - in einen Punkt im GK-Bezugssystem um. Wertet den Mittelmeridianen aus und ordnet einem Ziel-EPSG zu.
	''' D.h.: in Median bei 15 Grad Pi/180 geht nach 3068274 - obwohl laut mir vorliegenden Grafiken das bis 3070936 reicht, werden diese Punkte nicht nach 122 umgewandelt.
	''' </summary>
	''' <param name="Coordinate"></param>
	''' <returns></returns>
	Public Function ProjectPointWGS84ToGK(ByRef Coordinate As Coordinate) As Boolean
		Return ProjectPointWGS84ToGK(Coordinate.X, Coordinate.Y)
	End Function

	''' <summary>
	''' Rechnet einen Punkt in WGS84 nach LAEA um.
	''' </summary>
	''' <param name="X"></param>
	''' <param name="Y"></param>
	Public Function ProjectPointWGS84ToLAEA(ByRef X As Double, ByRef Y As Double) As Boolean
		Dim BasisEPSG As Integer = 4326
		Dim ZielEPSG As Integer = 3035

		Dim pufferX = X
		Dim pufferY = Y

		' Calls the unrounded path, so the LAEA result keeps its decimals whatever HasDecimals
		' says for 3035.
		If Not ProjectPointUngerundet(pufferX, pufferY, BasisEPSG, ZielEPSG) Then
			Return False
		Else
			X = pufferX
			Y = pufferY

			Return True
		End If
	End Function


	''' <summary>
	''' Rechnet einen Punkt in WGS84 nach GK um.
	''' </summary>
	''' <param name="X"></param>
	''' <param name="Y"></param>
	''' <returns></returns>
	Public Function ProjectPointWGS84ToGK(ByRef X As Double, ByRef Y As Double) As Boolean

		'Median von 2° bis 5° rechtsstehend ein sinnvolles Auswahlkriterium.
		Dim Mittelmeridian = Math.Round(X / 3, 0)

		Dim BasisEPSG As Integer
		Dim ZielEPSG As Integer

		' Zones are 3° wide with central meridians at 6°, 9°, 12° and 15°, so X / 3 rounded is
		' the zone number. For example, 7.4° gives 2.47, then 2 and 31466, while 13.6° gives
		' 4.53, then 5 and 31469. Math.Round rounds halves to even: 4.5° gives 1.5, then 2,
		' and is accepted. 16.5° gives 5.5, then 6, and is rejected. 7.5° gives 2.5, then 2.
		If Mittelmeridian = 2 Then
			BasisEPSG = 4326
			ZielEPSG = 31466
		ElseIf Mittelmeridian = 3 Then
			BasisEPSG = 4326
			ZielEPSG = 31467
		ElseIf Mittelmeridian = 4 Then
			BasisEPSG = 4326
			ZielEPSG = 31468
		ElseIf Mittelmeridian = 5 Then
			BasisEPSG = 4326
			ZielEPSG = 31469
		Else
			Return False
		End If

		Dim pufferX = X
		Dim pufferY = Y

		If Not ProjectPoint(pufferX, pufferY, BasisEPSG, ZielEPSG) Then
			Return False
		Else
			' The result is rounded to whole metres regardless of HasDecimals for the target
			' zone.
			X = Math.Round(pufferX, 0)
			Y = Math.Round(pufferY, 0)

			Return True
		End If

	End Function

	''' <summary>
	''' Koordinatentransformation für einen einzelnen Punkt, gesteuert über die in der EPSG-Datenbank eingetragenen Koordinatensysteme.
	''' </summary>
	''' <param name="Coordinate"></param>
	''' <param name="EPSGSource">Das Ausgangsbezugssystem</param>
	''' <param name="EPSGTarget">Eine Zielkodierung des Bezugssystems als Integer-Wert.</param>
	''' <returns></returns>
	Public Function ProjectPoint(ByRef Coordinate As Coordinate, EPSGSource As clsCoordinateSystems.eKnownEPSGSystems, EPSGTarget As clsCoordinateSystems.eKnownEPSGSystems) As Boolean

		' Unbekannt is rejected on either side before the codes are cast to Integer.
		If EPSGSource = clsCoordinateSystems.eKnownEPSGSystems.Unbekannt Then Return False
		If EPSGTarget = clsCoordinateSystems.eKnownEPSGSystems.Unbekannt Then Return False
		If EPSGSource = EPSGTarget Then Return True

		Return ProjectPoint(Coordinate.X, Coordinate.Y, CInt(EPSGSource), CInt(EPSGTarget))

	End Function

	''' <summary>
	''' Koordinatentransformation für einen einzelnen Punkt, gesteuert über die in der EPSG-Datenbank eingetragenen Koordinatensysteme.
	''' </summary>
	''' <param name="Coordinate"></param>
	''' <param name="Proj4Source">Das Ausgangsbezugssystem als Proj4-String</param>
	''' <param name="Proj4Target">Eine Zielkodierung des Bezugssystems als Proj4-String. Der String muss dem Rechenprogramm nicht bekannt sein.</param>
	''' <returns></returns>
	Public Function ProjectPoint(ByRef Coordinate As Coordinate, Proj4Source As String, Proj4Target As String) As Boolean

		' A Nothing string is not handled here or in the other string overloads; Trim then
		' throws a NullReferenceException.
		If Proj4Source.Trim = "" OrElse Proj4Target.Trim = "" Then Return False

		' A bare EPSG number is not special-cased here; it goes straight to
		' GetEPSGFromProj4String. This differs from the string overloads of ProjectPoint(x, y,
		' ...), ProjectFeatureSet and ProjectGeometry.
		Dim EpsgSrc = CoordSystems.GetEPSGFromProj4String(Proj4Source)
		Dim EpsgTarget = CoordSystems.GetEPSGFromProj4String(Proj4Target)

		If EpsgSrc = 0 OrElse EpsgTarget = 0 Then Return False
		If EpsgSrc = EpsgTarget Then Return True

		If Not CoordSystems.IsKnownSystem(EpsgSrc) Then Return False
		If Not CoordSystems.IsKnownSystem(EpsgTarget) Then Return False

		Return ProjectPoint(Coordinate.X, Coordinate.Y, EpsgSrc, EpsgTarget)

	End Function

	''' <summary>
	''' Koordinatentransformation für einen einzelnen Punkt, gesteuert über die in der EPSG-Datenbank eingetragenen Koordinatensysteme.
	''' </summary>
	''' <param name="Coordinate"></param>
	''' <param name="EPSGSource">Das Ausgangsbezugssystem</param>
	''' <param name="EPSGTarget">Eine Zielkodierung des Bezugssystems als Integer-Wert.</param>
	''' <returns></returns>
	Public Function ProjectPoint(ByRef Coordinate As Coordinate, EPSGSource As Integer, EPSGTarget As Integer) As Boolean

		' 0 stands for an unresolved or missing code in the integer overloads.
		If EPSGSource = 0 OrElse EPSGTarget = 0 Then Return False
		If EPSGSource = EPSGTarget Then Return True

		If Not CoordSystems.IsKnownSystem(EPSGSource) Then Return False
		If Not CoordSystems.IsKnownSystem(EPSGTarget) Then Return False

		Return ProjectPoint(Coordinate.X, Coordinate.Y, EPSGSource, EPSGTarget)

	End Function

	''' <summary>
	''' Rechnet einen Punkt gesteuert über die bekannten EPSG-Bezugssysteme.
	''' </summary>
	''' <returns></returns>
	Public Function ProjectPoint(ByRef x As Double, ByRef y As Double, EPSGSource As clsCoordinateSystems.eKnownEPSGSystems, EPSGTarget As clsCoordinateSystems.eKnownEPSGSystems) As Boolean

		If EPSGSource = clsCoordinateSystems.eKnownEPSGSystems.Unbekannt Then Return False
		If EPSGTarget = clsCoordinateSystems.eKnownEPSGSystems.Unbekannt Then Return False
		If EPSGSource = EPSGTarget Then Return True

		Return ProjectPoint(x, y, CInt(EPSGSource), CInt(EPSGTarget))

	End Function

	''' <summary>
	''' Rechnet einen Punkt gesteuert über die bekannten EPSG-Bezugssysteme.
	''' </summary>
	''' <returns></returns>
	Public Function ProjectPoint(ByRef x As Double, ByRef y As Double, EPSGSource As Integer, EPSGTarget As Integer) As Boolean

		' Puffer wegen ByRef oben.
		Dim dScrX = x
		Dim dScrY = y

		If Not ProjectPointUngerundet(dScrX, dScrY, EPSGSource, EPSGTarget) Then
			Return False
		Else
			' Der Koordinatenimplementierung die Objekte übergeben, das Zielsystem bestimmt Kommata anzeigen oder nicht.
			If CoordSystems.HasDecimals(EPSGTarget) Then
				x = dScrX
				y = dScrY
			Else
				x = Math.Round(dScrX, 0)
				y = Math.Round(dScrY, 0)
			End If

			Return True
		End If

	End Function

	''' <summary>
	''' Rechnet von einem System der ausgewählten Bezugssysteme ins andere um.
	''' </summary>
	''' <param name="x">X-Wert</param>
	''' <param name="y">Y-Wert</param>
	''' <param name="EPSGSource">EPSG-Code des Ursprungs, Integer-Wert</param>
	''' <param name="EPSGTarget">EPSG-Code des Ziels, Integer-Wert</param>
	''' <returns></returns>
	Public Function ProjectPointUngerundet(ByRef x As Double, ByRef y As Double, EPSGSource As Integer, EPSGTarget As Integer) As Boolean

		' There is no IsKnownSystem check here; an unknown code fails when GetBezugssystem
		' returns Nothing. x and y go to Rechne by reference without a copy.
		If EPSGSource = 0 OrElse EPSGTarget = 0 Then Return False
		If EPSGSource = EPSGTarget Then Return True

		Dim src = CoordSystems.GetBezugssystem(EPSGSource)
		Dim target = CoordSystems.GetBezugssystem(EPSGTarget)

		If src Is Nothing OrElse target Is Nothing Then Return False

		Return WebTile.Projektion.Bezugssystem.Rechne(x, y, src, target)

	End Function

	''' <summary>
	''' Koordinatentransformation für einen einzelnen Punkt, gesteuert über die in der EPSG-Datenbank eingetragenen Koordinatensysteme.
	''' </summary>
	''' <param name="Proj4Source">Das Ausgangsbezugssystem</param>
	''' <param name="Proj4Target">Eine Zielkodierung des Bezugssystems als Integer-Wert.</param>
	''' <returns></returns>
	Public Function ProjectPointUngerundet(ByRef x As Double, ByRef y As Double, Proj4Source As String, Proj4Target As String) As Boolean

		If Proj4Source.Trim = "" OrElse Proj4Target.Trim = "" Then Return False

		' A numeric string is taken as the EPSG code itself. CInt rounds a fraction and throws
		' an OverflowException outside the Integer range.
		Dim EpsgSrc = If(IsNumber(Proj4Source), CInt(Proj4Source), CoordSystems.GetEPSGFromProj4String(Proj4Source))
		Dim EpsgTarget = If(IsNumber(Proj4Target), CInt(Proj4Target), CoordSystems.GetEPSGFromProj4String(Proj4Target))

		If EpsgSrc = 0 OrElse EpsgTarget = 0 Then Return False
		If EpsgSrc = EpsgTarget Then Return True

		Return ProjectPointUngerundet(x, y, EpsgSrc, EpsgTarget)
	End Function

	''' <summary>
	''' Wandelt wenige bekannte Projektionsdefinitionen nach WGS84 um. Nur Gauß-Krüger/EPSG:7419.
	''' </summary>
	''' <param name="x"></param>
	''' <param name="y"></param>
	''' <param name="Proj4Quelle">Proj4-String des Ursprungssystems - hardcoded für GK</param>
	''' <returns></returns>
	Public Function ProjectPointProj4NachWGS84(ByRef x As Double, ByRef y As Double, Proj4Quelle As String) As Boolean
		'Alle Projektionen verwalten sich selbst, nur wenige Bezugssysteme könnten eingefügt werden. 
		Dim oQuelle = Bezugssystem.AusProj4OderNichts(Proj4Quelle)
		If oQuelle Is Nothing Then Return False

		Dim Latitude, Longitude As Double
		oQuelle.NachWgs84(x, y, Latitude, Longitude)

		' NaN in either output marks a failed conversion. x and y are written only after this
		' check, in the order longitude, latitude.
		If Double.IsNaN(Latitude) OrElse Double.IsNaN(Longitude) Then Return False

		x = Longitude
		y = Latitude

		Return True
	End Function

	''' <summary>
	''' Rechnet von einem System der ausgewählten Bezugssysteme ins andere um.
	''' </summary>
	''' <param name="x">X-Wert</param>
	''' <param name="y">Y-Wert</param>
	''' <param name="Proj4Source">Proj4-String des Quellsystems - kann auch nur ein EPSG-Code sein.</param>
	''' <param name="Proj4Target">Proj4-String des Zielsystems - kann auch nur ein EPSG-Code sein.</param>
	''' <returns></returns>
	Public Function ProjectPoint(ByRef x As Double, ByRef y As Double, Proj4Source As String, Proj4Target As String) As Boolean

		If Proj4Source.Trim = "" OrElse Proj4Target.Trim = "" Then Return False

		Dim EpsgSrc As Integer
		Dim EpsgTarget As Integer

		If IsNumber(Proj4Source) Then
			EpsgSrc = CInt(Proj4Source)
		Else
			EpsgSrc = CoordSystems.GetEPSGFromProj4String(Proj4Source)
		End If

		If IsNumber(Proj4Target) Then
			EpsgTarget = CInt(Proj4Target)
		Else
			EpsgTarget = CoordSystems.GetEPSGFromProj4String(Proj4Target)
		End If

		If EpsgSrc = 0 OrElse EpsgTarget = 0 Then Return False
		If EpsgSrc = EpsgTarget Then Return True

		If Not CoordSystems.IsKnownSystem(EpsgSrc) Then Return False
		If Not CoordSystems.IsKnownSystem(EpsgTarget) Then Return False

		Return ProjectPoint(x, y, EpsgSrc, EpsgTarget)

	End Function

	''' <summary>
	''' Rechnet eine Menge von Punkten von einem der bekannten EPSG-Bezugssysteme ins andere. Die Punkte werden dabei gleich verändert.
	''' </summary>
	''' <param name="PointsX">Array mit X-Werten</param>
	''' <param name="PointsY">Array mit Y-Werten</param>
	''' <param name="PointsZ">Array mit Z-Werten. Bleibt unangetastet.</param>
	''' <param name="EPSGSource">EPSG-Schlüssel des ursprünglichen Systems</param>
	''' <param name="EPSGTarget">EPSG-Schlüssel des angestrebten Systems</param>
	''' <returns></returns>
	Public Function ProjectPoints(ByRef PointsX() As Double, ByRef PointsY() As Double, ByRef PointsZ() As Double, EPSGSource As Integer, EPSGTarget As Integer) As Boolean

		If EPSGSource = 0 OrElse EPSGTarget = 0 Then Return False
		If EPSGSource = EPSGTarget Then Return True

		If Not CoordSystems.IsKnownSystem(EPSGSource) Then Return False
		If Not CoordSystems.IsKnownSystem(EPSGTarget) Then Return False

		' Empty arrays count as success. PointsY must be at least as long as PointsX, since
		' the loop runs over PointsX only. PointsZ is never read.
		If PointsX.Length = 0 OrElse PointsY.Length = 0 Then Return True

		' The result is True only when every point converts. Points that fail keep their
		' source values.
		Dim ReturnBoolean As Boolean = True

		For c As Integer = 0 To PointsX.Length - 1

			Dim pufferX = PointsX(c)
			Dim pufferY = PointsY(c)

			' Unrounded, so the result keeps decimals even for targets without them.
			If ProjectPointUngerundet(pufferX, pufferY, EPSGSource, EPSGTarget) Then

				PointsX(c) = pufferX
				PointsY(c) = pufferY

			Else

				ReturnBoolean = False

			End If

		Next

		Return ReturnBoolean

	End Function

	''' <summary>
	''' Rechnet eine Menge von Punkten von einem der bekannten EPSG-Bezugssysteme ins andere. Die Punkte werden dabei gleich verändert.
	''' </summary>
	''' <param name="PointsX">Array mit X-Werten</param>
	''' <param name="PointsY">Array mit Y-Werten</param>
	''' <param name="PointsZ">Array mit Z-Werten. Bleibt unangetastet.</param>
	''' <param name="Proj4Source">Proj4-String des Quellsystems - kann auch nur ein EPSG-Code sein.</param>
	''' <param name="Proj4Target">Proj4-String des Zielsystems - kann auch nur ein EPSG-Code sein.</param>
	''' <returns></returns>
	Public Function ProjectPoints(ByRef PointsX() As Double, ByRef PointsY() As Double, ByRef PointsZ() As Double, Proj4Source As String, Proj4Target As String) As Boolean

		If Proj4Source.Trim = "" OrElse Proj4Target.Trim = "" Then Return False

		Dim EpsgSrc = If(IsNumber(Proj4Source), CInt(Proj4Source), CoordSystems.GetEPSGFromProj4String(Proj4Source))
		Dim EpsgTarget = If(IsNumber(Proj4Target), CInt(Proj4Target), CoordSystems.GetEPSGFromProj4String(Proj4Target))

		If EpsgSrc = 0 OrElse EpsgTarget = 0 Then Return False
		If EpsgSrc = EpsgTarget Then Return True

		If Not CoordSystems.IsKnownSystem(EpsgSrc) Then Return False
		If Not CoordSystems.IsKnownSystem(EpsgTarget) Then Return False

		Return ProjectPoints(PointsX, PointsY, PointsZ, EpsgSrc, EpsgTarget)

	End Function

	''' <summary>
	''' Rechnet eine Menge von Punkten von einem der bekannten EPSG-Bezugssysteme ins andere. Die Punkte werden dabei gleich verändert.
	''' </summary>
	''' <param name="oFeatures"></param>
	''' <param name="EPSGSource">EPSG-Schlüssel des ursprünglichen Systems</param>
	''' <param name="EPSGTarget">EPSG-Schlüssel des angestrebten Systems</param>
	''' <returns></returns>
	Public Function ProjectFeatureSet(ByRef oFeatures As Vektorsatz, EPSGSource As Integer, EPSGTarget As Integer) As Boolean

		If oFeatures Is Nothing Then Return False

		If EPSGSource = 0 OrElse EPSGTarget = 0 Then Return False
		If EPSGSource = EPSGTarget Then Return True

		If Not CoordSystems.IsKnownSystem(EPSGSource) Then Return False
		If Not CoordSystems.IsKnownSystem(EPSGTarget) Then Return False

		' Stops at the first geometry that fails, and features before it stay converted.
		' Features without geometry are skipped.
		For Each oFeature In oFeatures.Objekte
			Dim Geometry = oFeature.Geometrie

			If Geometry IsNot Nothing Then
				If Not ProjectGeometry(Geometry, EPSGSource, EPSGTarget) Then
					Return False
				Else
					' Written back because ProjectGeometry replaces the reference with a new
					' geometry.
					oFeature.Geometrie = Geometry
				End If
			End If
		Next

		oFeatures.AusdehnungNeuRechnen()
		Return True

	End Function

	''' <summary>
	''' Rechnet eine Menge von Punkten von einem der bekannten EPSG-Bezugssysteme ins andere. Die Punkte werden dabei gleich verändert.
	''' </summary>
	''' <param name="oFeatures"></param>
	''' <param name="Proj4Source">Proj4-String des Quellsystems - kann auch nur ein EPSG-Code sein.</param>
	''' <param name="Proj4Target">Proj4-String des Zielsystems - kann auch nur ein EPSG-Code sein.</param>
	''' <returns></returns>
	Public Function ProjectFeatureSet(ByRef oFeatures As Vektorsatz, Proj4Source As String, Proj4Target As String) As Boolean

		If Proj4Source.Trim = "" OrElse Proj4Target.Trim = "" Then Return False

		Dim EpsgSrc As Integer
		Dim EpsgTarget As Integer

		If IsNumber(Proj4Source) Then
			EpsgSrc = CInt(Proj4Source)
		Else
			EpsgSrc = CoordSystems.GetEPSGFromProj4String(Proj4Source)
		End If

		If IsNumber(Proj4Target) Then
			EpsgTarget = CInt(Proj4Target)
		Else
			EpsgTarget = CoordSystems.GetEPSGFromProj4String(Proj4Target)
		End If

		If EpsgSrc = 0 OrElse EpsgTarget = 0 Then Return False
		If EpsgSrc = EpsgTarget Then Return True

		If Not CoordSystems.IsKnownSystem(EpsgSrc) Then Return False
		If Not CoordSystems.IsKnownSystem(EpsgTarget) Then Return False

		Return ProjectFeatureSet(oFeatures, EpsgSrc, EpsgTarget)

	End Function

	''' <summary>
	''' Rechnet eine Geometrie mit einer anderen Projektion - ohne Anpassen der Stützkoordinaten. Abgeleitete Geometrien bleiben alt.
	''' </summary>
	''' <param name="Geometry"></param>
	''' <param name="EPSGSource"></param>
	''' <param name="EPSGTarget"></param>
	''' <returns></returns>
	Public Function ProjectGeometry(ByRef Geometry As Geometry, EPSGSource As Integer, EPSGTarget As Integer) As Boolean

		If Geometry Is Nothing Then Return False

		If EPSGSource = 0 OrElse EPSGTarget = 0 Then Return False
		If EPSGSource = EPSGTarget Then Return True

		If Not CoordSystems.IsKnownSystem(EPSGSource) Then Return False
		If Not CoordSystems.IsKnownSystem(EPSGTarget) Then Return False

		'Ablage und Projektion selber.
		Dim coords = Geometry.Coordinates
		' An empty geometry counts as converted.
		If coords.Length = 0 Then Return True

		Dim pointsX(coords.Length - 1) As Double
		Dim pointsY(coords.Length - 1) As Double
		Dim pointsZ(coords.Length - 1) As Double

		For i As Integer = 0 To coords.Length - 1
			pointsX(i) = coords(i).X
			pointsY(i) = coords(i).Y
			' Z is zeroed only in this buffer. ProjectPoints ignores it and only X and Y are
			' copied back, so the coordinates keep their own Z.
			pointsZ(i) = 0
		Next

		If Not ProjectPoints(pointsX, pointsY, pointsZ, EPSGSource, EPSGTarget) Then Return False

		For i As Integer = 0 To coords.Length - 1
			coords(i).X = pointsX(i)
			coords(i).Y = pointsY(i)
		Next

		' GeometryChanged drops cached values such as the envelope after the in-place edits.
		' The factory then builds a new geometry object, so caches keyed by the old instance,
		' such as those in clsVorbereitet, do not carry over.
		Geometry.GeometryChanged()
		Geometry = Factory.CreateGeometry(Geometry)
		Return True
	End Function

	''' <summary>
	''' Rechnet eine Geometrie mit einer anderen Projektion - ohne Anpassen der Stützkoordinaten. Abgeleitete Geometrien bleiben alt.
	''' </summary>
	''' <param name="Geometry"></param>
	''' <param name="Proj4Source">Proj4-String des Quellsystems - kann auch nur ein EPSG-Code sein.</param>
	''' <param name="Proj4Target">Proj4-String des Zielsystems - kann auch nur ein EPSG-Code sein.</param>
	''' <returns></returns>
	Public Function ProjectGeometry(ByRef Geometry As Geometry, Proj4Source As String, Proj4Target As String) As Boolean

		If Proj4Source.Trim = "" OrElse Proj4Target.Trim = "" Then Return False

		Dim EpsgSrc As Integer
		Dim EpsgTarget As Integer

		If IsNumber(Proj4Source) Then
			EpsgSrc = CInt(Proj4Source)
		Else
			EpsgSrc = CoordSystems.GetEPSGFromProj4String(Proj4Source)
		End If

		If IsNumber(Proj4Target) Then
			EpsgTarget = CInt(Proj4Target)
		Else
			EpsgTarget = CoordSystems.GetEPSGFromProj4String(Proj4Target)
		End If

		If EpsgSrc = 0 OrElse EpsgTarget = 0 Then Return False
		If EpsgSrc = EpsgTarget Then Return True

		If Not CoordSystems.IsKnownSystem(EpsgSrc) Then Return False
		If Not CoordSystems.IsKnownSystem(EpsgTarget) Then Return False

		Return ProjectGeometry(Geometry, EpsgSrc, EpsgTarget)

	End Function

End Class
