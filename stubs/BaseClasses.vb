' Stand-in for parts of the maker's library NORNERIO.Standard.BaseClasses, which is not available
' here. Only the members that NORNERIO.Standard.GIS calls are present.
Imports System.Globalization
Imports System.IO

Namespace NORNERIO.Standard.BaseClasses

    ''' <summary>Number helpers for text in German notation (decimal comma), independent of the process culture.</summary>
    Public Module clsGlobalFunctions

        Private ReadOnly Deutsch As CultureInfo = CultureInfo.GetCultureInfo("de-DE")

        ''' <summary>True for a number, or a text that is a number in German notation ("13,4", "-3624").</summary>
        Public Function IsNumber(ByVal Wert As Object) As Boolean
            If Wert Is Nothing OrElse TypeOf Wert Is DBNull Then Return False
            If TypeOf Wert Is String Then
                Dim Ergebnis As Double
                Return Double.TryParse(CStr(Wert), NumberStyles.Float, Deutsch, Ergebnis)
            End If
            Return TypeOf Wert Is Double OrElse TypeOf Wert Is Single OrElse TypeOf Wert Is Decimal OrElse
                   TypeOf Wert Is Integer OrElse TypeOf Wert Is Long OrElse TypeOf Wert Is Short OrElse TypeOf Wert Is Byte
        End Function

        ''' <summary>Converts a text in German notation, or a number, to Double.</summary>
        Public Function CDbl_DE(ByVal Wert As Object) As Double
            If TypeOf Wert Is String Then Return Double.Parse(CStr(Wert), NumberStyles.Float, Deutsch)
            Return Convert.ToDouble(Wert, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>Reads a number whose decimal mark is Trennzeichen; 0 for text that is no number.</summary>
        Public Function StringToDouble(ByVal Text As String, ByVal Trennzeichen As String) As Double
            Dim Format As New NumberFormatInfo With {.NumberDecimalSeparator = Trennzeichen}
            Dim Ergebnis As Double
            If Text Is Nothing OrElse Not Double.TryParse(Text.Trim(), NumberStyles.Float, Format, Ergebnis) Then Return 0
            Return Ergebnis
        End Function

    End Module

    ''' <summary>A progress display that the caller hands in.</summary>
    Public Interface IProgressTask
        Property InfoText As String
        Property MinValue As Integer
        Property MaxValue As Integer
        Property Increment As Integer
        Property Value As Integer
        Sub Refresh()
        Sub PerformStep()
        ReadOnly Property IsCancelRequested As Boolean
    End Interface

    Public Class clsFileFunctions

        ''' <summary>
        ''' Returns a new unique file name (without folder) ending in Endung and sets Pfad to the local
        ''' temporary folder in which it may be created.
        ''' </summary>
        Public Function GetTempFileName(ByVal Endung As String, ByRef Pfad As String, ByVal Anlegen As Boolean) As String
            Pfad = Path.GetTempPath()
            Dim Name As String = Guid.NewGuid().ToString("N") & Endung
            If Anlegen Then File.Create(Path.Combine(Pfad, Name)).Dispose()
            Return Name
        End Function

    End Class

End Namespace

Namespace NORNERIO.Standard.BaseClasses.Enums

    Public Enum eDBMS
        Unbekannt = 0
        SQLServer = 1
        PostgreSQL = 2
        Oracle = 3
    End Enum

End Namespace
