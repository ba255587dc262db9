Imports System.IO
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO

Partial Public Class clsData

    ''' <summary>
    ''' Liest die gespeicherte Fläche eines Typs aus dem eingebetteten WKT-Text (WGS84, X = Länge);
    ''' Zeilen, die mit "#" beginnen, sind Anmerkungen. Nothing für einen Wert ohne Fläche.
    ''' </summary>
    Private Function Lesen(ByVal Type As eGeometrys) As Geometry
        Using Strom As Stream = GetType(clsData).Assembly.GetManifestResourceStream("NORNERIO.Standard.GIS." & Type.ToString() & ".wkt")
            If Strom Is Nothing Then Return Nothing
            Using Leser As New StreamReader(Strom)
                Dim Zeilen = Leser.ReadToEnd().Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(z) Not z.StartsWith("#"))
                Return New WKTReader().Read(String.Join(" ", Zeilen))
            End Using
        End Using
    End Function

End Class
