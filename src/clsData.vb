' Keeps one geometry per eGeometrys value, read once through Lesen, and tests other geometries
' against it for containment, intersection and distance. Three shared dictionaries hold the raw
' geometry, its prepared form and its facet distance index. Each is built lazily on first use, and
' the two derived forms are built from Gehalten's cached geometry.
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.Geometries.Prepared
Imports NetTopologySuite.Operation.Distance

Partial Public Class clsData

    ''' <summary>
    ''' One lock guards all three dictionaries, which are shared by every instance of the class.
    ''' </summary>
    Private Shared ReadOnly _Sperre As New Object()
    Private Shared ReadOnly _Geometrien As New Dictionary(Of eGeometrys, Geometry)()
    Private Shared ReadOnly _Vorbereitet As New Dictionary(Of eGeometrys, IPreparedGeometry)()
    Private Shared ReadOnly _Abstaende As New Dictionary(Of eGeometrys, IndexedFacetDistance)()

    Public Function GetGeometry(ByVal Type As eGeometrys) As Geometry
        Dim gespeichert As Geometry = Gehalten(Type)
        If gespeichert Is Nothing Then Return Nothing
        ' A copy is returned so callers cannot change the cached shape that the prepared and
        ' indexed forms were built from.
        Return gespeichert.Copy()
    End Function

    ''' <summary>
    ''' A null object and a type with no geometry both give False.
    ''' </summary>
    Public Function Enthaelt(ByVal Type As eGeometrys, ByVal Objekt As Geometry) As Boolean
        If Objekt Is Nothing Then Return False
        Dim vorbereiteteGeometrie As IPreparedGeometry = Vorbereitet(Type)
        If vorbereiteteGeometrie Is Nothing Then Return False
        Return vorbereiteteGeometrie.Contains(Objekt)
    End Function

    Public Function Schneidet(ByVal Type As eGeometrys, ByVal Objekt As Geometry) As Boolean
        If Objekt Is Nothing Then Return False
        Dim vorbereiteteGeometrie As IPreparedGeometry = Vorbereitet(Type)
        If vorbereiteteGeometrie Is Nothing Then Return False
        Return vorbereiteteGeometrie.Intersects(Objekt)
    End Function

    Public Function Abstand(ByVal Type As eGeometrys, ByVal Objekt As Geometry) As Double
        If Objekt Is Nothing Then Return 0
        Dim abstandsIndex As IndexedFacetDistance = Nothing
        SyncLock _Sperre
            ' The index is built and stored under the lock, so concurrent callers share one index
            ' per type.
            If Not _Abstaende.TryGetValue(Type, abstandsIndex) Then
                Dim geometrie As Geometry = Gehalten(Type)
                If geometrie Is Nothing Then Return 0
                abstandsIndex = New IndexedFacetDistance(geometrie)
                _Abstaende(Type) = abstandsIndex
            End If
        End SyncLock
        ' The facet index measures to the boundary only, so an object that meets the area gets 0 first.
        If Schneidet(Type, Objekt) Then Return 0
        ' The lookup runs outside the lock. For a null object or a type with no geometry the
        ' method also returns 0, the same as for an intersecting object.
        Return abstandsIndex.Distance(Objekt)
    End Function

    Private Function Vorbereitet(ByVal Type As eGeometrys) As IPreparedGeometry
        Dim vorbereiteteGeometrie As IPreparedGeometry = Nothing
        SyncLock _Sperre
            If Not _Vorbereitet.TryGetValue(Type, vorbereiteteGeometrie) Then
                Dim geometrie As Geometry = Gehalten(Type)
                ' No prepared form is stored for a missing geometry.
                If geometrie Is Nothing Then Return Nothing
                vorbereiteteGeometrie = PreparedGeometryFactory.Prepare(geometrie)
                _Vorbereitet(Type) = vorbereiteteGeometrie
            End If
        End SyncLock
        Return vorbereiteteGeometrie
    End Function

    Private Function Gehalten(ByVal Type As eGeometrys) As Geometry
        Dim result As Geometry = Nothing
        SyncLock _Sperre
            If Not _Geometrien.TryGetValue(Type, result) Then
                result = Lesen(Type)
                ' A Nothing from Lesen is cached as well, so Lesen is not called again for that
                ' type.
                _Geometrien(Type) = result
            End If
        End SyncLock
        Return result
    End Function

End Class
