' Pairs one geometry with its attribute row; the writer reads Geometrie, OhneGeometrie and
' Ausdehnung from it to build records and the overall extent.
Imports NetTopologySuite.Geometries

Public Class Vektorobjekt
    Private _Geometrie As Geometry = Nothing
    Private _Datenzeile As DataRow = Nothing


    Public Sub New()

    End Sub


    Public Sub New(Geometrie As Geometry)
        _Geometrie = Geometrie
    End Sub


    Public Sub New(Geometrie As Geometry, Datenzeile As System.Data.DataRow)
        _Geometrie = Geometrie
        _Datenzeile = Datenzeile
    End Sub


    Public Property Geometrie As Geometry
        Get
            Return _Geometrie
        End Get
        Set(value As Geometry)
            _Geometrie = value
        End Set
    End Property


    Public Property Datenzeile As System.Data.DataRow
        Get
            Return _Datenzeile
        End Get
        Set(value As System.Data.DataRow)
            _Datenzeile = value
        End Set
    End Property


    ''' <summary>
    ''' Builds a new Ausdehnung on every call from the geometry's envelope, or an empty one when
    ''' there is no geometry, so changing it never affects the object.
    ''' </summary>
    Public ReadOnly Property Ausdehnung As Ausdehnung
        Get
            If _Geometrie Is Nothing OrElse _Geometrie.IsEmpty Then
                Return New Ausdehnung
            Else
                Return New Ausdehnung(_Geometrie.EnvelopeInternal)
            End If
        End Get
    End Property


    ''' <summary>
    ''' Uses the same test as Ausdehnung, so an object that counts as having geometry always has a
    ''' non-empty extent.
    ''' </summary>
    Public ReadOnly Property OhneGeometrie As Boolean
        Get
            Return _Geometrie Is Nothing OrElse _Geometrie.IsEmpty
        End Get
    End Property


    ''' <summary>
    ''' Returns Nothing for a missing row, an unknown column and a DBNull value alike, so callers
    ''' cannot tell these cases apart.
    ''' </summary>
    Public Function Wert(Feldname As String) As Object
        If _Datenzeile Is Nothing Then Return Nothing
        If Not _Datenzeile.Table.Columns.Contains(Feldname) Then Return Nothing
        If _Datenzeile.IsNull(Feldname) Then Return Nothing
        Return _Datenzeile(Feldname)
    End Function

End Class
