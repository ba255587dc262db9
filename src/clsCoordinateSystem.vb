Imports System.IO

''' <summary>
''' Ein einzelnes Koordinatensystem, gegeben durch seine EPSG-Nummer oder seinen Proj4-Text.
''' EPSG ist nur für ein bekanntes System (nach Auflösung von Pseudonymen) größer 0.
''' </summary>
Public Class clsCoordinateSystem

    Private ReadOnly _Systeme As New clsCoordinateSystems

    Public ReadOnly Property EPSG As Integer
    Public ReadOnly Property PROJ4String As String

    Public Sub New(EPSG As Integer)
        PROJ4String = _Systeme.GetProj4String(EPSG)
        If PROJ4String <> "" Then Me.EPSG = _Systeme.GetEPSGFromProj4String(PROJ4String)
    End Sub

    Public Sub New(PROJ4 As String)
        PROJ4String = If(PROJ4, "")
        If PROJ4String.Trim() <> "" Then EPSG = _Systeme.GetEPSGFromProj4String(PROJ4String)
    End Sub

    ''' <summary>
    ''' True, wenn PROJ4 dieselben Koordinaten wie dieses System beschreibt.
    ''' </summary>
    Default Public ReadOnly Property Item(PROJ4 As String) As Boolean
        Get
            Return _Systeme.IsEqualData(PROJ4String, If(PROJ4, ""))
        End Get
    End Property

    ''' <summary>
    ''' Schreibt den ESRI-Text des Systems in die .prj-Datei neben der angegebenen Datei (z.B. x.shp → x.prj).
    ''' </summary>
    Public Sub WritePRJFile(Dateiname As String)
        File.WriteAllText(Path.ChangeExtension(Dateiname, ".prj"), _Systeme.GetESRIString(EPSG))
    End Sub

End Class
