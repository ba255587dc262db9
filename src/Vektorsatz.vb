' Keeps a vector dataset in memory: a list of Vektorobjekt kept index-aligned with the rows of one
' DataTable, plus a geometry kind and a cached overall extent. Hinzufuegen adds row and object
' together, sets the kind from the first geometry and widens the extent; Entferne removes both and
' recomputes the extent; IstStimmig checks the alignment. Reading goes through Shapeleser and
' saving through Shapeschreiber. After Dispose the table is Nothing, so the members that add rows
' or columns need a set that is not yet disposed.
Imports NetTopologySuite.Geometries


''' <summary>
''' Unbestimmt is the starting kind; it is written as a Leer shapefile.
''' </summary>
Public Enum Geometrieart
    Unbestimmt
    Punkt
    Linie
    Flaeche
    Mehrpunkt
End Enum


Public Class Vektorsatz
    Implements IDisposable


    Private _Sachdaten As DataTable = Nothing
    Private _Objekte As List(Of Vektorobjekt) = New List(Of Vektorobjekt)
    Private _Geometrieart As Geometrieart = Geometrieart.Unbestimmt
    ''' <summary>
    ''' Maintained by Hinzufuegen, Entferne and Leeren only; changing a geometry or the Objekte list
    ''' directly leaves it stale until AusdehnungNeuRechnen runs.
    ''' </summary>
    Private _Ausdehnung As Ausdehnung = Nothing
    Private _Dateiname As String = ""
    Private _EPSG As Integer = 0
    Private _PROJ4 As String = ""
    Private _Freigegeben As Boolean = False


    Public Sub New()
        Me.New(Geometrieart.Unbestimmt)
    End Sub


    ''' <summary>
    ''' Starts with an empty table without columns and an empty extent.
    ''' </summary>
    Public Sub New(Geometrieart As Geometrieart)
        _Geometrieart = Geometrieart
        _Sachdaten = New System.Data.DataTable
        _Ausdehnung = New Ausdehnung
    End Sub


    Public Shared Function OeffneDatei(Dateiname As String) As Vektorsatz
        Return Shapeleser.Lies(Dateiname)
    End Function


    Public Property Sachdaten As DataTable
        Get
            Return _Sachdaten
        End Get
        Set(value As DataTable)
            _Sachdaten = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the live list; adding to it directly skips the row, kind and extent handling of
    ''' Hinzufuegen and makes IstStimmig return False.
    ''' </summary>
    Public ReadOnly Property Objekte As List(Of Vektorobjekt)
        Get
            Return _Objekte
        End Get
    End Property


    Public Property Geometrieart As Geometrieart
        Get
            Return _Geometrieart
        End Get
        Set(value As Geometrieart)
            _Geometrieart = value
        End Set
    End Property


    Public ReadOnly Property Anzahl As Integer
        Get
            Return _Objekte.Count
        End Get
    End Property


    ''' <summary>
    ''' Can differ from Anzahl when rows or objects were changed outside Hinzufuegen and Entferne.
    ''' </summary>
    Public ReadOnly Property AnzahlZeilen As Integer
        Get
            If _Sachdaten Is Nothing Then Return 0
            Return _Sachdaten.Rows.Count
        End Get
    End Property


    Default Public ReadOnly Property Element(Index As Integer) As Vektorobjekt
        Get
            ' An out-of-range index returns Nothing instead of throwing.
            If Index < 0 OrElse Index >= _Objekte.Count Then Return Nothing
            Return _Objekte(Index)
        End Get
    End Property


    Public Property Dateiname As String
        Get
            Return _Dateiname
        End Get
        Set(value As String)
            _Dateiname = value
        End Set
    End Property


    Public Property EPSG As Integer
        Get
            Return _EPSG
        End Get
        Set(value As Integer)
            _EPSG = value
        End Set
    End Property


    Public Property PROJ4 As String
        Get
            Return _PROJ4
        End Get
        Set(value As String)
            _PROJ4 = value
        End Set
    End Property


    Public ReadOnly Property Ausdehnung As Ausdehnung
        Get
            Return _Ausdehnung
        End Get
    End Property


    ''' <summary>
    ''' Widens a fresh extent with every object that has geometry; with none it stays empty.
    ''' </summary>
    Public Sub AusdehnungNeuRechnen()
        _Ausdehnung = New Ausdehnung()
        For Each o As Vektorobjekt In _Objekte
            If o.OhneGeometrie Then Continue For
            _Ausdehnung.Erweitere(o.Ausdehnung)
        Next
    End Sub


    Public Function Hinzufuegen(Geometrie As Geometry) As Vektorobjekt
        Return Hinzufuegen(Geometrie, Nothing)
    End Function


    ''' <summary>
    ''' Values are assigned by position: entries beyond the column count are ignored and Nothing
    ''' entries keep the column default. The row is added before the object so both lists grow at
    ''' the same index.
    ''' </summary>
    Public Function Hinzufuegen(Geometrie As Geometry, Werte() As Object) As Vektorobjekt
        Dim neueZeile As DataRow = _Sachdaten.NewRow()
        If Not Werte Is Nothing Then
            For i = 0 To Math.Min(Werte.Length, _Sachdaten.Columns.Count) - 1
                If Not Werte(i) Is Nothing Then neueZeile(i) = Werte(i)
            Next i
        End If
        _Sachdaten.Rows.Add(neueZeile)
        Dim objekt As New Vektorobjekt(Geometrie, neueZeile)
        _Objekte.Add(objekt)
        ' Only the first non-null geometry sets the kind, while it is still Unbestimmt; an empty
        ' geometry of a known type counts, and later geometries of other kinds leave the kind
        ' unchanged.
        If _Geometrieart = Geometrieart.Unbestimmt AndAlso Not Geometrie Is Nothing Then
            _Geometrieart = ArtVon(Geometrie)
        End If
        If Not objekt.OhneGeometrie Then
            _Ausdehnung.Erweitere(objekt.Ausdehnung)
        End If
        Return objekt
    End Function


    ''' <summary>
    ''' Out-of-range indices are ignored. The row is removed only if it is attached to a table, and
    ''' the extent is rebuilt from scratch because removing an object can shrink it.
    ''' </summary>
    Public Sub Entferne(Index As Integer)
        If Index < 0 OrElse Index >= _Objekte.Count Then Return
        Dim zeile As DataRow = _Objekte(Index).Datenzeile
        _Objekte.RemoveAt(Index)
        If Not zeile Is Nothing AndAlso zeile.RowState <> DataRowState.Detached Then
            _Sachdaten.Rows.Remove(zeile)
        End If
        AusdehnungNeuRechnen()
    End Sub


    ''' <summary>
    ''' Keeps the columns; only objects, rows and the extent are reset.
    ''' </summary>
    Public Sub Leeren()
        _Objekte.Clear()
        If Not _Sachdaten Is Nothing Then _Sachdaten.Rows.Clear()
        _Ausdehnung = New Ausdehnung
    End Sub


    ''' <summary>
    ''' Compares by reference in order: two objects whose rows are stored in swapped order fail even
    ''' though the counts match; with no table, only an empty object list counts as consistent.
    ''' </summary>
    Public Function IstStimmig() As Boolean
        If _Sachdaten Is Nothing Then Return _Objekte.Count = 0
        If _Objekte.Count <> _Sachdaten.Rows.Count Then Return False
        For i = 0 To _Objekte.Count - 1
            If Not Object.ReferenceEquals(_Objekte(i).Datenzeile, _Sachdaten.Rows(i)) Then Return False
        Next i
        Return True
    End Function


    ''' <summary>
    ''' Objects are first filtered cheaply by extent, then tested exactly against the rectangle; if
    ''' the exact test throws, the object is still counted as a hit, so the result may include extra
    ''' objects but not drop candidates.
    ''' </summary>
    Public Function Waehle(Bereich As Ausdehnung) As List(Of Vektorobjekt)
        Dim treffer As New List(Of Vektorobjekt)
        If Bereich Is Nothing OrElse Bereich.IstLeer() Then Return treffer
        Dim rechteck As Geometry = New GeometryFactory().ToGeometry(Bereich.AlsEnvelope())
        For Each objekt As Vektorobjekt In _Objekte
            If objekt.OhneGeometrie Then Continue For
            If Not Bereich.Schneidet(objekt.Ausdehnung) Then Continue For
            Try
                If objekt.Geometrie.Intersects(rechteck) Then treffer.Add(objekt)
            Catch
                treffer.Add(objekt)
            End Try
        Next
        Return treffer
    End Function


    Public Sub SachdatenLaden()
    End Sub


    Public ReadOnly Property SachdatenGeladen As Boolean
        Get
            Return True
        End Get
    End Property


    Public Function GetColumns() As DataColumnCollection
        If _Sachdaten Is Nothing Then Return Nothing
        Return _Sachdaten.Columns
    End Function


    Public ReadOnly Property Filename As String
        Get
            Return _Dateiname
        End Get
    End Property


    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return _Freigegeben
        End Get
    End Property


    ''' <summary>
    ''' The field is added as a column of Sachdaten; Felder later lists only columns of this type,
    ''' so columns added to the table by other means are left out.
    ''' </summary>
    Public Function FeldAnlegen(Name As String, Feldart As clsFunctions.eShapeFieldType, Optional Laenge As Byte = 0, Optional Nachkommastellen As Byte = 0) As Sachfeld
        Dim feld As New Sachfeld(Name, Feldart, Laenge, Nachkommastellen)
        _Sachdaten.Columns.Add(feld)
        Return feld
    End Function


    Public Function Felder() As List(Of Sachfeld)
        Dim liste As New List(Of Sachfeld)
        If _Sachdaten Is Nothing Then Return liste
        For Each spalte As Object In _Sachdaten.Columns
            Dim feld As Sachfeld = TryCast(spalte, Sachfeld)
            If Not feld Is Nothing Then liste.Add(feld)
        Next
        Return liste
    End Function


    ''' <summary>
    ''' The name is stored as given, extension included, and only after the write succeeded.
    ''' </summary>
    Public Sub SpeichereAls(Dateiname As String, Optional Ueberschreiben As Boolean = True)
        Shapeschreiber.Schreibe(Me, Dateiname, Ueberschreiben)
        _Dateiname = Dateiname
    End Sub


    ''' <summary>
    ''' Multi-lines and multi-polygons fold into Linie and Flaeche; geometry collections and other
    ''' types give Unbestimmt.
    ''' </summary>
    Public Shared Function ArtVon(Geometrie As Geometry) As Geometrieart
        If Geometrie Is Nothing Then Return Geometrieart.Unbestimmt
        Select Case Geometrie.OgcGeometryType
            Case Global.NetTopologySuite.Geometries.OgcGeometryType.Point
                Return Geometrieart.Punkt
            Case Global.NetTopologySuite.Geometries.OgcGeometryType.MultiPoint
                Return Geometrieart.Mehrpunkt
            Case Global.NetTopologySuite.Geometries.OgcGeometryType.LineString,
                 Global.NetTopologySuite.Geometries.OgcGeometryType.MultiLineString
                Return Geometrieart.Linie
            Case Global.NetTopologySuite.Geometries.OgcGeometryType.Polygon,
                 Global.NetTopologySuite.Geometries.OgcGeometryType.MultiPolygon
                Return Geometrieart.Flaeche
            Case Else
                Return Geometrieart.Unbestimmt
        End Select
    End Function


    Public Sub Schliessen()
        Dispose
    End Sub


    ''' <summary>
    ''' A second call returns at once; afterwards Sachdaten is Nothing, so AnzahlZeilen is 0,
    ''' GetColumns returns Nothing and Felder an empty list.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If _Freigegeben Then Return
        _Freigegeben = True
        _Objekte.Clear
        If Not _Sachdaten Is Nothing Then
            _Sachdaten.Dispose
            _Sachdaten = Nothing
        End If
        GC.SuppressFinalize(Me)
    End Sub


    Public ReadOnly Property IstFreigegeben As Boolean
        Get
            Return _Freigegeben
        End Get
    End Property

End Class
