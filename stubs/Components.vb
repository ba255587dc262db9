' Stand-in for parts of the maker's library NORNERIO.Standard.Components, which is not available
' here. Only the members that NORNERIO.Standard.GIS calls are present.
Imports System.IO

Namespace NORNERIO.Standard.Components.clsGlobalFunctions

    Public Module Funktionen

        ''' <summary>Roman numeral of a positive number (1 = "I", 12 = "XII"); "" for 0 and below.</summary>
        Public Function NumToRoman(ByVal Zahl As Integer) As String
            Dim Werte As Integer() = {1000, 900, 500, 400, 100, 90, 50, 40, 10, 9, 5, 4, 1}
            Dim Zeichen As String() = {"M", "CM", "D", "CD", "C", "XC", "L", "XL", "X", "IX", "V", "IV", "I"}
            Dim Ergebnis As String = ""
            For i As Integer = 0 To Werte.Length - 1
                While Zahl >= Werte(i)
                    Ergebnis &= Zeichen(i)
                    Zahl -= Werte(i)
                End While
            Next
            Return Ergebnis
        End Function

        ''' <summary>True for a UNC path (\\server\share or //server/share) or a path on a network drive.</summary>
        Public Function IsOnNetworkDrive(ByVal Pfad As String) As Boolean
            If String.IsNullOrWhiteSpace(Pfad) Then Return False
            If Pfad.StartsWith("\\") OrElse Pfad.StartsWith("//") Then Return True
            Try
                Dim Wurzel As String = Path.GetPathRoot(Path.GetFullPath(Pfad))
                If Wurzel.Length < 2 OrElse Wurzel(1) <> ":"c Then Return False
                Return New DriveInfo(Wurzel).DriveType = DriveType.Network
            Catch ex As Exception When TypeOf ex Is ArgumentException OrElse TypeOf ex Is IOException OrElse TypeOf ex Is NotSupportedException
                Return False
            End Try
        End Function

    End Module

End Namespace
