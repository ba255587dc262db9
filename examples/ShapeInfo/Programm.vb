' Example: prints what NORNERIO.Standard.GIS reads from a shapefile.
' Usage: mono ShapeInfo.exe <file.shp>
Imports NORNERIO.Standard.GIS

''' <summary>
''' Reads the shapefile named by the single argument and prints its object count, extent and EPSG
''' code, then the TK25 sheet for the centre of the first object's envelope. It returns 2 for a
''' wrong argument count, 1 when the file cannot be read, and 0 otherwise.
''' </summary>
Module Programm

    Function Main(Argumente As String()) As Integer
        If Argumente.Length <> 1 Then
            Console.Error.WriteLine("Aufruf: ShapeInfo <Datei.shp>")
            Return 2
        End If

        Dim Satz = clsFunctions.OpenShapeFile(Argumente(0))
        If Satz Is Nothing Then
            Console.Error.WriteLine("Die Datei kann nicht gelesen werden: " & Argumente(0))
            Return 1
        End If

        Console.WriteLine("Objekte:   " & Satz.Anzahl)
        Dim Rahmen = Satz.Ausdehnung
        Console.WriteLine("Ausdehnung: {0} {1} - {2} {3}", Rahmen.MinX, Rahmen.MinY, Rahmen.MaxX, Rahmen.MaxY)
        Console.WriteLine("EPSG:      " & Satz.EPSG)

        ' The sheet lookup is skipped for an empty file or a first object without geometry.
        If Satz.Anzahl > 0 AndAlso Satz(0).Geometrie IsNot Nothing Then
            Dim Mitte = Satz(0).Geometrie.EnvelopeInternal.Centre
            ' The centre is in the file's own coordinates, so the file's PROJ4 text is passed with
            ' it.
            Dim Blatt = New clsFunctions().GetTK25Item(Mitte.X, Mitte.Y, Satz.PROJ4)
            If Blatt Is Nothing Then
                Console.WriteLine("TK25:      (keines)")
            Else
                Console.WriteLine("TK25:      " & Blatt.Value & " " & Blatt.Name)
            End If
        End If
        Return 0
    End Function

End Module
