' Stand-in for the map objects, tile providers and tile stores of the maker's library
' NORNERIO.Standard.WebTile, which is not available here. Plain data classes with only the
' members that NORNERIO.Standard.GIS uses; drawing and tile loading are not part of it.
Imports System.Drawing

Namespace NORNERIO.Standard.WebTile.Geometrie

    ''' <summary>A point given by latitude and longitude in degrees (WGS84).</summary>
    Public Class PunktLatLng

        Public Sub New(ByVal Lat As Double, ByVal Lng As Double)
            Me.Lat = Lat
            Me.Lng = Lng
        End Sub

        Public Property Lat As Double
        Public Property Lng As Double

    End Class

End Namespace

Namespace NORNERIO.Standard.WebTile.Steuerung

    Public Enum Nadelart
        Keine = 0
        Standard = 1
    End Enum

    Public Enum HinweisArt
        Keiner = 0
        OhneRahmen = 1
        MitRahmen = 2
    End Enum

    ''' <summary>A named layer of polygons, lines and markers for a map.</summary>
    Public Class Kartenebene

        Public Sub New(ByVal Name As String)
            Me.Name = Name
        End Sub

        Public Property Name As String
        Public ReadOnly Property Vielecke As New List(Of Vieleck)
        Public ReadOnly Property Linienzuege As New List(Of Linienzug)
        Public ReadOnly Property Markierungen As New List(Of Markierung)

    End Class

    ''' <summary>A line on the map.</summary>
    Public Class Linienzug

        Public Sub New(ByVal Punkte As List(Of Geometrie.PunktLatLng), Optional ByVal Name As String = "")
            Me.Punkte = Punkte
            Me.Name = Name
        End Sub

        Public Property Punkte As List(Of Geometrie.PunktLatLng)
        Public Property Name As String
        Public Property Tag As Object
        Public Property Linienfarbe As Color
        Public Property Linienstaerke As Single

    End Class

    ''' <summary>A polygon on the map: outer ring, holes, line and fill.</summary>
    Public Class Vieleck
        Inherits Linienzug

        Public Sub New(ByVal Punkte As List(Of Geometrie.PunktLatLng), Optional ByVal Name As String = "")
            MyBase.New(Punkte, Name)
        End Sub

        Public ReadOnly Property Loecher As New List(Of List(Of Geometrie.PunktLatLng))
        Public Property IstGefuellt As Boolean
        Public Property Fuellfarbe As Color

    End Class

    ''' <summary>A marker at one position on the map.</summary>
    Public Class Markierung

        Public Sub New(ByVal Position As Geometrie.PunktLatLng, Optional ByVal Nadel As Nadelart = Nadelart.Standard)
            Me.Position = Position
            Me.Nadel = Nadel
        End Sub

        Public Property Position As Geometrie.PunktLatLng
        Public Property Nadel As Nadelart
        Public Property Hinweis As String
        Public Property HinweisZeigen As HinweisArt
        Public Property NimmtTreffer As Boolean
        Public Property Tag As Object
        Public Property Farbe As Color

    End Class

End Namespace

Namespace NORNERIO.Standard.WebTile.Provider

    ''' <summary>A source of map tiles; the caller hands in one of the kinds below.</summary>
    Public MustInherit Class WebTileProvider
    End Class

    ''' <summary>Tiles from a local file or folder.</summary>
    Public Class OertlicherKachelProvider
        Inherits WebTileProvider
        Public Property Datei As String = ""
        Public Property Verzeichnis As String = ""
    End Class

    ''' <summary>Tiles from a WMS at a base address.</summary>
    Public Class WmsKachelProvider
        Inherits WebTileProvider
        Public Property Grundanschrift As String = ""
    End Class

    ''' <summary>Tiles from an address pattern with {z}, {x}, {y} and {s}.</summary>
    Public Class UrlKachelProvider
        Inherits WebTileProvider
        Public Property Muster As String = ""
    End Class

    ''' <summary>Tiles from a String.Format pattern ({0} zoom, {1} y, {2} x), with an optional overlay pattern.</summary>
    Public Class NummernKachelProvider
        Inherits WebTileProvider
        Public Property Muster As String = ""
        Public Property MusterOberhalb As String = ""
    End Class

End Namespace

Namespace NORNERIO.Standard.WebTile.Kacheln

    ''' <summary>A store for map tiles.</summary>
    Public Interface IKachelSpeicher
    End Interface

    Public Enum Speicherart
        Ordner
        SqlServer
        PostgreSql
        Oracle
    End Enum

    ''' <summary>A tile store in a folder or in a database given by its connection string.</summary>
    Public Class DatenbankSpeicher
        Implements IKachelSpeicher

        Private Sub New(ByVal Art As Speicherart, ByVal Ort As String)
            Me.Art = Art
            Me.Ort = Ort
        End Sub

        Public ReadOnly Property Art As Speicherart
        ''' <summary>The folder or the connection string.</summary>
        Public ReadOnly Property Ort As String

        Public Shared Function FuerOrdner(ByVal Ordner As String) As DatenbankSpeicher
            Return New DatenbankSpeicher(Speicherart.Ordner, Ordner)
        End Function

        Public Shared Function FuerSqlServer(ByVal Verbindung As String) As DatenbankSpeicher
            Return New DatenbankSpeicher(Speicherart.SqlServer, Verbindung)
        End Function

        Public Shared Function FuerPostgreSql(ByVal Verbindung As String) As DatenbankSpeicher
            Return New DatenbankSpeicher(Speicherart.PostgreSql, Verbindung)
        End Function

        Public Shared Function FuerOracle(ByVal Verbindung As String) As DatenbankSpeicher
            Return New DatenbankSpeicher(Speicherart.Oracle, Verbindung)
        End Function

    End Class

End Namespace
