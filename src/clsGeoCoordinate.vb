Imports NetTopologySuite.Geometries

''' <summary>
''' Richtungsrechnung zwischen zwei Punkten.
''' </summary>
Public Class clsGeoCoordinate

    ''' <summary>
    ''' Spitzer Winkel in Grad zwischen der Nord-Süd-Achse und der Strecke von Start nach Ende, um 180 erhöht,
    ''' wenn Ende südlich von Start liegt: nordöstlich und nordwestlich 0..90, südöstlich und südwestlich 180..270.
    ''' Das ist keine übliche Peilung; es ist der Wert, den die Quadrantenkorrekturen von
    ''' clsFunctions.GetAngle erwarten (Nordost bleibt, Nordwest wird negiert, Südwest minus 360,
    ''' Südost 360 minus Wert), damit GetAngle Nord 0, Ost 90, Süd 180 und West -90 ergibt.
    ''' </summary>
    Public Shared Function CourseAngle(Start As Point, Ende As Point) As Double
        Dim dx As Double = Math.Abs(Ende.X - Start.X)
        Dim dy As Double = Ende.Y - Start.Y
        Dim Winkel As Double = Math.Atan2(dx, Math.Abs(dy)) * 180.0 / Math.PI
        If dy < 0 Then Winkel += 180.0
        Return Winkel
    End Function

End Class
