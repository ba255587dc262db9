' Works with shapefiles and geographic coordinates. Some shared functions move or delete a
' shapefile's sidecar files, turn an envelope into a rectangle polygon, widen an extent to a map's
' aspect ratio, and test the orientation of a ring. The degree functions all rely on
' Dezimalgrad2Grad, which splits a decimal angle into degrees, minutes, seconds and a remainder
' counted in sixtieths of a second. The string formatters format those parts, the _Ex instance
' methods forward to them, and Grad2Dezimalgrad joins the same parts back into decimal degrees.
Option Strict On
Option Explicit On

Imports System.IO
Imports NORNERIO.Standard.BaseClasses
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports NORNERIO.Standard.Components
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.Operation.Distance
Imports NetTopologySuite.Operation.Buffer

Partial Public Class clsFunctions
    ''' <summary>
    ''' Each sidecar takes the directory and base name of TargetFilePath with its own extension, so
    ''' the target's extension is ignored. Example: C:\a\x.shp to D:\b\y.shp moves x.dbf to
    ''' D:\b\y.dbf. Returns True even when no source file exists.
    ''' </summary>
    Public Shared Function MoveShapeFile(SourceFilePath As String, TargetFilePath As String) As Boolean
        ' A blank or whitespace path counts as success and moves nothing.
        If SourceFilePath.Trim = "" Then Return True
        If TargetFilePath.Trim = "" Then Return True

        'DBF Verschieben
        If File.Exists(Path.GetDirectoryName(SourceFilePath) & "\" & Path.GetFileNameWithoutExtension(SourceFilePath) & ".dbf") Then
            ' File.Move throws IOException if the target file already exists, so an existing
            ' target ends the method with an exception rather than False.
            File.Move(Path.GetDirectoryName(SourceFilePath) & "\" & Path.GetFileNameWithoutExtension(SourceFilePath) & ".dbf", Path.GetDirectoryName(TargetFilePath) & "\" & Path.GetFileNameWithoutExtension(TargetFilePath) & ".dbf")
            ' A False return leaves the files moved in earlier steps at the target.
            If File.Exists(Path.GetDirectoryName(TargetFilePath) & "\" & Path.GetFileNameWithoutExtension(TargetFilePath) & ".dbf") = False Then Return False
        End If

        'SHX Verschieben
        If File.Exists(Path.GetDirectoryName(SourceFilePath) & "\" & Path.GetFileNameWithoutExtension(SourceFilePath) & ".shx") Then
            File.Move(Path.GetDirectoryName(SourceFilePath) & "\" & Path.GetFileNameWithoutExtension(SourceFilePath) & ".shx", Path.GetDirectoryName(TargetFilePath) & "\" & Path.GetFileNameWithoutExtension(TargetFilePath) & ".shx")
            If File.Exists(Path.GetDirectoryName(TargetFilePath) & "\" & Path.GetFileNameWithoutExtension(TargetFilePath) & ".shx") = False Then Return False
        End If

        'PRJ Verschieben
        If File.Exists(Path.GetDirectoryName(SourceFilePath) & "\" & Path.GetFileNameWithoutExtension(SourceFilePath) & ".prj") Then
            File.Move(Path.GetDirectoryName(SourceFilePath) & "\" & Path.GetFileNameWithoutExtension(SourceFilePath) & ".prj", Path.GetDirectoryName(TargetFilePath) & "\" & Path.GetFileNameWithoutExtension(TargetFilePath) & ".prj")
            If File.Exists(Path.GetDirectoryName(TargetFilePath) & "\" & Path.GetFileNameWithoutExtension(TargetFilePath) & ".prj") = False Then Return False
        End If

        'sbn Verschieben
        If File.Exists(Path.GetDirectoryName(SourceFilePath) & "\" & Path.GetFileNameWithoutExtension(SourceFilePath) & ".sbn") Then
            File.Move(Path.GetDirectoryName(SourceFilePath) & "\" & Path.GetFileNameWithoutExtension(SourceFilePath) & ".sbn", Path.GetDirectoryName(TargetFilePath) & "\" & Path.GetFileNameWithoutExtension(TargetFilePath) & ".sbn")
            If File.Exists(Path.GetDirectoryName(TargetFilePath) & "\" & Path.GetFileNameWithoutExtension(TargetFilePath) & ".sbn") = False Then Return False
        End If

        'sbx Verschieben
        If File.Exists(Path.GetDirectoryName(SourceFilePath) & "\" & Path.GetFileNameWithoutExtension(SourceFilePath) & ".sbx") Then
            File.Move(Path.GetDirectoryName(SourceFilePath) & "\" & Path.GetFileNameWithoutExtension(SourceFilePath) & ".sbx", Path.GetDirectoryName(TargetFilePath) & "\" & Path.GetFileNameWithoutExtension(TargetFilePath) & ".sbx")
            If File.Exists(Path.GetDirectoryName(TargetFilePath) & "\" & Path.GetFileNameWithoutExtension(TargetFilePath) & ".sbx") = False Then Return False
        End If

        'cpg Verschieben
        If File.Exists(Path.GetDirectoryName(SourceFilePath) & "\" & Path.GetFileNameWithoutExtension(SourceFilePath) & ".cpg") Then
            File.Move(Path.GetDirectoryName(SourceFilePath) & "\" & Path.GetFileNameWithoutExtension(SourceFilePath) & ".cpg", Path.GetDirectoryName(TargetFilePath) & "\" & Path.GetFileNameWithoutExtension(TargetFilePath) & ".cpg")
            If File.Exists(Path.GetDirectoryName(TargetFilePath) & "\" & Path.GetFileNameWithoutExtension(TargetFilePath) & ".cpg") = False Then Return False
        End If

        'shp Verschieben
        If File.Exists(Path.GetDirectoryName(SourceFilePath) & "\" & Path.GetFileNameWithoutExtension(SourceFilePath) & ".shp") Then
            ' The .shp itself is moved after all the other sidecars, and only the .shp.xml follows
            ' it.
            File.Move(Path.GetDirectoryName(SourceFilePath) & "\" & Path.GetFileNameWithoutExtension(SourceFilePath) & ".shp", Path.GetDirectoryName(TargetFilePath) & "\" & Path.GetFileNameWithoutExtension(TargetFilePath) & ".shp")
            If File.Exists(Path.GetDirectoryName(TargetFilePath) & "\" & Path.GetFileNameWithoutExtension(TargetFilePath) & ".shp") = False Then Return False
        End If

        ' The source base name is taken from SourceFilePath, so its .shp.xml is found as base name
        ' plus ".shp.xml", not by the extension of the given path.
        If File.Exists(Path.GetDirectoryName(SourceFilePath) & "\" & Path.GetFileNameWithoutExtension(SourceFilePath) & ".shp.xml") Then
            File.Move(Path.GetDirectoryName(SourceFilePath) & "\" & Path.GetFileNameWithoutExtension(SourceFilePath) & ".shp.xml", Path.GetDirectoryName(TargetFilePath) & "\" & Path.GetFileNameWithoutExtension(TargetFilePath) & ".shp.xml")
            If File.Exists(Path.GetDirectoryName(TargetFilePath) & "\" & Path.GetFileNameWithoutExtension(TargetFilePath) & ".shp.xml") = False Then Return False
        End If


        ' Reached only when every existing source file was found at its target after the move.
        Return True
    End Function

    ''' <summary>
    ''' Deletes the same sidecar set as MoveShapeFile, skipping any that are missing. Returns False
    ''' as soon as a file still exists after File.Delete, and files deleted before that point stay
    ''' deleted.
    ''' </summary>
    Public Shared Function DeleteShapeFile(ShapeFilePath As String) As Boolean
        ' A blank path deletes nothing and counts as success.
        If ShapeFilePath.Trim = "" Then Return True

        'DBF Löschen
        If File.Exists(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".dbf") Then
            File.Delete(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".dbf")
            If File.Exists(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".dbf") Then Return False
        End If

        'SHX Löschen
        If File.Exists(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".shx") Then
            File.Delete(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".shx")
            If File.Exists(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".shx") Then Return False
        End If

        'PRJ Löschen
        If File.Exists(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".prj") Then
            File.Delete(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".prj")
            If File.Exists(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".prj") Then Return False
        End If

        'sbn löschen
        If File.Exists(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".sbn") Then
            File.Delete(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".sbn")
            If File.Exists(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".sbn") Then Return False
        End If

        If File.Exists(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".shp.xml") Then
            File.Delete(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".shp.xml")
            If File.Exists(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".shp.xml") Then Return False
        End If

        'sbx löschen
        If File.Exists(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".sbx") Then
            File.Delete(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".sbx")
            If File.Exists(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".sbx") Then Return False
        End If

        'cpg löschen
        If File.Exists(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".cpg") Then
            File.Delete(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".cpg")
            If File.Exists(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".cpg") Then Return False
        End If

        'shp Löschen
        If File.Exists(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".shp") Then
            ' The .shp is deleted last, so a False from any earlier sidecar leaves the main
            ' geometry file in place.
            File.Delete(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".shp")
            If File.Exists(Path.GetDirectoryName(ShapeFilePath) & "\" & Path.GetFileNameWithoutExtension(ShapeFilePath) & ".shp") Then Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Builds the envelope's rectangle as a polygon through the NetTopologySuite factory held by
    ''' clsGeometryFactory.
    ''' </summary>
    Public Shared Function GetGeometryFromEnvelope(oEnvelope As Envelope) As Geometry
        ' The array has five elements (indices 0 to 4) because a polygon ring must be closed.
        Dim oCor(4) As Coordinate
        Dim oGeoFac As New clsGeometryFactory

        oCor(0) = New Coordinate(oEnvelope.MinX, oEnvelope.MinY)
        oCor(1) = New Coordinate(oEnvelope.MinX, oEnvelope.MaxY)
        oCor(2) = New Coordinate(oEnvelope.MaxX, oEnvelope.MaxY)
        oCor(3) = New Coordinate(oEnvelope.MaxX, oEnvelope.MinY)
        ' Repeats the first corner so the ring closes. The corners run from the lower left, up,
        ' across and down, which is clockwise with Y pointing up.
        oCor(4) = New Coordinate(oEnvelope.MinX, oEnvelope.MinY)

        Return oGeoFac.Factory.CreatePolygon(oCor)

    End Function

    ''' <summary>
    ''' Changes Extent by reference so that its width-to-height ratio can match MapWidth/MapHeight.
    ''' It builds two candidate rectangles around the extent's centre and hands both to
    ''' Extent.Erweitere.
    ''' </summary>
    Public Shared Sub UpdateRectToMap(ByRef Extent As Ausdehnung, MapWidth As Integer, MapHeight As Integer)
        Dim oAus1 As Ausdehnung
        Dim oAus2 As Ausdehnung
        Dim b As Double
        Dim X As Double
        Dim Y As Double

        Dim mrNew As Double

        Dim IsInverted As Boolean = False

        ' A zero height would make the ratio undefined, so Extent is returned unchanged.
        If MapHeight = 0 Then Exit Sub
        ' Aspect ratio of the map, for example 400x100 gives 4. A MapWidth of 0 gives 0, and the
        ' later division by it yields infinity or NaN.
        mrNew = CDbl(MapWidth) / CDbl(MapHeight)

        X = Extent.MinX
        Y = Extent.MinY
        Dim dMaxX As Double = Extent.MaxX
        Dim dMaxY As Double = Extent.MaxY

        ' Min and max are swapped per axis when given the wrong way round. After that, MinX <=
        ' MaxX and MinY <= MaxY hold.
        If dMaxX < X Then
            Dim t As Double = X
            X = dMaxX
            dMaxX = t
            IsInverted = True
        End If
        If dMaxY < Y Then
            Dim t As Double = Y
            Y = dMaxY
            dMaxY = t
            IsInverted = True
        End If
        ' The extent is rebuilt only when a swap happened, so the later code sees ordered bounds.
        If IsInverted = True Then Extent = New Ausdehnung(X, Y, dMaxX, dMaxY)

        ' X and Y are reused here as the centre of the ordered extent.
        X = (Extent.MaxX + Extent.MinX) / 2
        Y = (Extent.MaxY + Extent.MinY) / 2

        ' Because MinX <= MaxX, each of the three branches yields MaxX - MinX. A fourth sign
        ' combination cannot occur.
        If Extent.MaxX >= 0 AndAlso Extent.MinX >= 0 Then
            b = (Extent.MaxX - Extent.MinX) / mrNew
        ElseIf Extent.MaxX >= 0 AndAlso Extent.MinX < 0 Then
            b = (Extent.MaxX + Math.Abs(Extent.MinX)) / mrNew
        ElseIf Extent.MaxX < 0 AndAlso Extent.MinX < 0 Then
            b = (Math.Abs(Extent.MinX) - Math.Abs(Extent.MaxX)) / mrNew
        End If

        ' Full width with the height that fits the map ratio. Example: an extent of 0..100 by
        ' 0..50 with ratio 4 gives a height of 25, so Y runs 12.5..37.5.
        oAus1 = New Ausdehnung(Extent.MinX, Y - (b / 2), Extent.MaxX, Y + (b / 2))

        If Extent.MaxY >= 0 AndAlso Extent.MinY >= 0 Then
            b = (Extent.MaxY - Extent.MinY) * mrNew
        ElseIf Extent.MaxY >= 0 AndAlso Extent.MinY < 0 Then
            b = (Extent.MaxY + Math.Abs(Extent.MinY)) * mrNew
        ElseIf Extent.MaxY < 0 AndAlso Extent.MinY < 0 Then
            b = (Math.Abs(Extent.MinY) - Math.Abs(Extent.MaxY)) * mrNew
        End If

        ' Full height with the width that fits the map ratio. In the same example the width is
        ' 200, so X runs -50..150. The candidate larger than the extent is the one with the map's
        ' ratio.
        oAus2 = New Ausdehnung(X - (b / 2), Extent.MinY, X + (b / 2), Extent.MaxY)

        ' Both candidates are passed in this order, the full-width one first.
        Extent.Erweitere(oAus1)
        Extent.Erweitere(oAus2)

    End Sub

    ''' <summary>
    ''' Takes the vertex with the smallest X and compares the slopes of its outgoing and incoming
    ''' edges. Assumes the coordinates form one closed ring whose last point repeats the first.
    ''' </summary>
    Public Shared Function IsClockwise(oPoly As Polygon) As Boolean
        Dim XMinWert As Double
        Dim iXMin As Integer
        Dim iVor As Integer
        Dim iNach As Integer
        Dim SteigungNach As Double
        Dim SteigungVor As Double
        Dim dR As Double

        ' The strict < keeps the earliest vertex among equal minimum X values. The i = 0 test
        ' seeds XMinWert.
        For i As Integer = 0 To oPoly.NumPoints - 1
            If oPoly.Coordinates(i).X < XMinWert Or i = 0 Then
                XMinWert = oPoly.Coordinates(i).X
                iXMin = i
            End If
        Next

        ' Wraps from the closing duplicate to index 1, skipping index 0 because it is the same
        ' point.
        If iXMin = oPoly.NumPoints - 1 Then
            iNach = 1
        Else
            iNach = iXMin + 1
        End If

        ' For the first vertex, the predecessor is NumPoints - 2, because the last coordinate
        ' duplicates index 0.
        If iXMin = 0 Then
            iVor = oPoly.NumPoints - 2
        Else
            iVor = iXMin - 1
        End If

        ' The neighbour's X can never be smaller than the minimum, so dx is zero or positive. A
        ' vertical edge gets dx 0.0001 to avoid dividing by zero.
        If oPoly.Coordinates(iNach).X = oPoly.Coordinates(iXMin).X Then
            dR = (oPoly.Coordinates(iNach).X - oPoly.Coordinates(iXMin).X + 0.0001)
        Else
            dR = (oPoly.Coordinates(iNach).X - oPoly.Coordinates(iXMin).X)
        End If
        SteigungNach = ((oPoly.Coordinates(iNach).Y - oPoly.Coordinates(iXMin).Y) / dR)

        If oPoly.Coordinates(iVor).X = oPoly.Coordinates(iXMin).X Then
            dR = (oPoly.Coordinates(iVor).X - oPoly.Coordinates(iXMin).X + 0.0001)
        Else
            dR = (oPoly.Coordinates(iVor).X - oPoly.Coordinates(iXMin).X)
        End If
        SteigungVor = ((oPoly.Coordinates(iVor).Y - oPoly.Coordinates(iXMin).Y) / dR)

        ' A steeper outgoing edge at the leftmost point means the ring runs clockwise with Y up.
        ' Example: (0,0),(0,1),(1,1),(1,0),(0,0) gives 1/0.0001 = 10000 against 0, so the result
        ' is True. Equal slopes return False.
        If SteigungNach > SteigungVor Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Instance forwarders to the shared formatters, for callers holding a clsFunctions object.
    ''' </summary>
    Public Function Dezimalgrad2GradString_Ex(Dezimalgrad As Double, Notation As eNotationGeographischeKoordinaten, IsBreite As Boolean, IsRoundSekunde As Boolean) As String
        Return Dezimalgrad2GradString(Dezimalgrad, Notation, IsBreite, IsRoundSekunde)
    End Function
    Public Function Dezimalgrad2GradString_Ex(Dezimalgrad As Double, IsBreite As Boolean) As String
        Return Dezimalgrad2GradString(Dezimalgrad, IsBreite)
    End Function

    ''' <summary>
    ''' Returns "" when the angle is outside -180..180. The hemisphere letter comes from the sign of
    ''' Dezimalgrad, and the degree number is printed without a sign. IsBreite picks N/S over E/W.
    ''' </summary>
    Public Shared Function Dezimalgrad2GradString(Dezimalgrad As Double, Notation As eNotationGeographischeKoordinaten,
                                                  IsBreite As Boolean, IsRoundSekunde As Boolean) As String
        Dim Grad As Integer
        Dim Minute As Integer
        Dim Sekunde As Integer
        Dim MilliSekunde As Decimal
        Dim sDezimalWert As String

        ' Grad comes back negative for negative input and is negated again for display. Minute,
        ' Sekunde and MilliSekunde are never negative.
        If Dezimalgrad2Grad(Dezimalgrad, Grad, Minute, Sekunde, MilliSekunde) = False Then Return ""

        Select Case Notation
            Case eNotationGeographischeKoordinaten.Grad_Dezimalminute
                ' MilliSekunde counts sixtieths of a second, so dividing by 3600 turns it into
                ' minutes. Example: 48.5 gives 30 + 0 + 0 = 30, so the output is "48° 30.00000'
                ' N".
                Dim lw As Double = clsGlobalFunctions.CDbl_DE(Minute + Sekunde / 60 + CDbl(MilliSekunde / 3600))
                ' At least two integer digits and five decimals, using the current culture's
                ' decimal separator.
                sDezimalWert = lw.ToString("00.00000")
                If IsBreite Then         'Breite -90° bis 90°
                    If Dezimalgrad < 0 Then Return (Grad * -1).ToString & "° " & sDezimalWert & "' S"
                    Return (Grad).ToString & "° " & sDezimalWert & "' N"
                Else                            'Länge -180° bis +180°
                    If Dezimalgrad < 0 Then Return (Grad * -1).ToString & "° " & sDezimalWert & "' W"
                    Return (Grad).ToString & "° " & sDezimalWert & "' E"
                End If

            Case eNotationGeographischeKoordinaten.Grad_Minute_DezimalSekunde
                ' With rounding, more than 30 sixtieths (over half a second) adds a second. The
                ' carries then run on into minutes and then degrees.
                If IsRoundSekunde = True Then
                    If MilliSekunde > 30 Then
                        Sekunde += 1
                        MilliSekunde = 0
                    End If
                    If Sekunde > 59 Then
                        Minute += 1
                        Sekunde = 0
                    End If
                    If Minute > 59 Then
                        ' Grad is signed, so the carry moves it away from zero in both
                        ' hemispheres.
                        Grad += If(Dezimalgrad < 0, -1, 1)
                        Minute = 0
                    End If
                End If
                ' Seconds plus the fraction of a second. Example: 10.25 gives "10° 15' 00.00000''
                ' E".
                Dim lw As Double = clsGlobalFunctions.CDbl_DE(Sekunde + (MilliSekunde / 60))
                sDezimalWert = lw.ToString("00.00000")

                If IsBreite Then
                    If Dezimalgrad < 0 Then Return (Grad * -1).ToString & "° " & Minute.ToString("D2") & "' " & sDezimalWert & "'' S"
                    Return (Grad).ToString & "° " & Minute.ToString("D2") & "' " & sDezimalWert & "'' N"
                Else
                    If Dezimalgrad < 0 Then Return (Grad * -1).ToString & "° " & Minute.ToString("D2") & "' " & sDezimalWert & "'' W"
                    Return (Grad).ToString & "° " & Minute.ToString("D2") & "' " & sDezimalWert & "'' E"
                End If

            Case eNotationGeographischeKoordinaten.Grad_Minute_Sekunde
                ' This notation always rounds to whole seconds. IsRoundSekunde additionally rounds
                ' to whole minutes: more than 30 seconds adds a minute, and the seconds are always
                ' cleared. Example: 12° 34' 45'' becomes 12° 35' 00''.
                If MilliSekunde > 30 Then Sekunde += 1
                MilliSekunde = 0
                If IsRoundSekunde Then
                    If Sekunde > 30 Then Minute += 1
                    Sekunde = 0

                End If
                If Sekunde > 59 Then
                    Minute += 1
                    Sekunde = 0
                End If
                If Minute > 59 Then
                    Grad += If(Dezimalgrad < 0, -1, 1)
                    Minute = 0
                End If

                If IsBreite Then
                    If Dezimalgrad < 0 Then Return (Grad * -1).ToString & "° " & Minute.ToString("D2") & "' " & Sekunde.ToString("D2") & "'' S"
                    Return (Grad).ToString & "° " & Minute.ToString("D2") & "' " & Sekunde.ToString("D2") & "'' N"
                Else
                    If Dezimalgrad < 0 Then Return (Grad * -1).ToString & "° " & Minute.ToString("D2") & "' " & Sekunde.ToString("D2") & "'' W"
                    Return (Grad).ToString & "° " & Minute.ToString("D2") & "' " & Sekunde.ToString("D2") & "'' E"
                End If

            ' Four decimals with the point forced to a comma. For -7.123456 with IsBreite False,
            ' the output is "7,1235° W".
            Case eNotationGeographischeKoordinaten.Dezimalgrad
                If IsBreite Then         'Breite -90° bis 90°
                    If Dezimalgrad < 0 Then Return (Math.Round(Dezimalgrad * -1, 4)).ToString("F4").Replace(".", ",") & "° S"
                    Return Math.Round(Dezimalgrad, 4).ToString("F4").Replace(".", ",") & "° N"
                Else                            'Länge -180° bis +180°
                    If Dezimalgrad < 0 Then Return (Math.Round(Dezimalgrad * -1, 4)).ToString("F4").Replace(".", ",") & "° W"
                    Return Math.Round(Dezimalgrad, 4).ToString("F4").Replace(".", ",") & "° E"

                End If

        End Select

        ' Any other Notation value falls through to a signed decimal number without a hemisphere
        ' letter.
        Return Math.Round(Dezimalgrad, 4).ToString("F4").Replace(".", ",")
    End Function

    ''' <summary>
    ''' Gives the same output as the Grad_Minute_Sekunde notation without minute rounding. The
    ''' fraction of a second is rounded and carried into minutes and degrees.
    ''' </summary>
    Public Shared Function Dezimalgrad2GradString(Dezimalgrad As Double, IsBreite As Boolean) As String
        Dim Grad As Integer
        Dim Minute As Integer
        Dim Sekunde As Integer
        Dim MilliSekunde As Decimal

        If Dezimalgrad2Grad(Dezimalgrad, Grad, Minute, Sekunde, MilliSekunde) = False Then Return ""

        ' More than 30 sixtieths means at least half a second, so the second is rounded up.
        If MilliSekunde > 30 Then
            Sekunde += 1
            MilliSekunde = 0
        End If

        If Sekunde > 59 Then
            Minute += 1
            Sekunde = 0
        End If
        If Minute > 59 Then
            Grad += If(Dezimalgrad < 0, -1, 1)
            Minute = 0
        End If
        If IsBreite Then
            If Dezimalgrad < 0 Then
                Return (Grad * -1).ToString & "° " & Minute.ToString("D2") & "' " & Sekunde.ToString("D2") & "'' S"
            Else
                Return (Grad).ToString & "° " & Minute.ToString("D2") & "' " & Sekunde.ToString("D2") & "'' N"
            End If
        Else
            If Dezimalgrad < 0 Then
                Return (Grad * -1).ToString & "° " & Minute.ToString("D2") & "' " & Sekunde.ToString("D2") & "'' W"
            Else
                Return (Grad).ToString & "° " & Minute.ToString("D2") & "' " & Sekunde.ToString("D2") & "'' E"
            End If
        End If

    End Function

    ''' <summary>
    ''' Splits an angle into signed degrees and unsigned minutes, seconds and sixtieths of a second.
    ''' Returns False outside -180..180 without assigning the ByRef outputs. For values between -1
    ''' and 0, Grad is 0 and the sign is lost from the parts.
    ''' </summary>
    Public Shared Function Dezimalgrad2Grad(Dezimalgrad As Double, ByRef Grad As Integer,
                                            ByRef Minute As Integer, ByRef Sekunde As Integer,
                                            ByRef Millisekunde As Decimal) As Boolean


        Dim IsNegative As Boolean = False
        ' Decimal arithmetic keeps the repeated multiply-by-60 steps in base 10. CDec throws
        ' OverflowException for NaN or infinity before the range check runs.
        Dim dWert As Decimal = CDec(Dezimalgrad)

        ' Or evaluates both sides, which is harmless here because both are plain comparisons.
        If dWert < -180 Or dWert > 180 Then Return False
        If dWert < 0 Then IsNegative = True

        dWert = Math.Abs(dWert)

        ' Example: 48.504305 gives Grad 48, then 0.504305 × 60 = 30.2583, so Minute is 30.
        Grad = CInt(Math.Floor(dWert))
        dWert -= Grad
        dWert *= 60
        Minute = CInt(Math.Floor(dWert))
        ' A value that is a hair below a whole number, such as 29.9999999996, is bumped to the
        ' next minute. Setting dWert to Minute makes the remainder 0. Minute can become 60 here,
        ' and the callers carry that.
        If dWert.ToString.Replace(",", ".").Contains(".999999999") Then
            Minute += 1 : dWert = Minute
        End If
        dWert -= Minute
        dWert *= 60
        Sekunde = CInt(Math.Floor(dWert))
        If dWert.ToString.Replace(",", ".").Contains(".999999999") Then
            Sekunde += 1 : dWert = Sekunde
        End If
        dWert -= Sekunde
        ' The leftover fraction of a second times 60, so this value ranges over 0 up to under 60
        ' and is not thousandths.
        Millisekunde = dWert * 60

        ' Only the degrees carry the sign, and the formatters read the hemisphere from the
        ' original input.
        If IsNegative Then Grad = Grad * -1
        Return True
    End Function

    ''' <summary>
    ''' Inverse of Dezimalgrad2Grad with the same units, where Millisekunde is in sixtieths of a
    ''' second. The sign of Minute, Sekunde and Millisekunde is dropped, and only a negative Grad
    ''' makes the result negative.
    ''' </summary>
    Public Shared Function Grad2Dezimalgrad(Grad As Double, Optional Minute As Double = 0.0, Optional Sekunde As Double = 0.0, Optional Millisekunde As Double = 0.0) As Double
        Dim IsNegative As Boolean = False

        If Grad < 0 Then IsNegative = True

        ' Example: 48, 30, 15, 30 gives 48 + 0.5 + 0.0041667 + 0.0001389 ≈ 48.5043056. The result
        ' is rounded to 13 decimals.
        Dim lw As Double = Math.Round(Math.Abs(Grad) + Math.Abs(Minute) / 60 + Math.Abs(Sekunde) / 3600 + Math.Abs(Millisekunde) / (60 * 3600), 13)

        If IsNegative = True Then
            Return lw * -1.0
        Else
            Return lw
        End If
    End Function

End Class
