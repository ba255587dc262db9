Imports NetTopologySuite.Geometries

''' <summary>
''' Hält die GeometryFactory, mit der die Klassen dieser Bibliothek ihre Geometrien erzeugen.
''' </summary>
Public Class clsGeometryFactory

    Public ReadOnly Property Factory As GeometryFactory = New GeometryFactory()

End Class
