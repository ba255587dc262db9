' Stand-in for Bezugssystem of the maker's library NORNERIO.Standard.WebTile (projection engine).
Namespace NORNERIO.Standard.WebTile.Projektion

    Public NotInheritable Class Bezugssystem

        Public Shared Function AusProj4OderNichts(ByVal Proj4 As String) As Bezugssystem
            Throw New NotImplementedException()
        End Function

        Public Function IstDeckungsgleich(ByVal Anderes As Bezugssystem) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Sub NachWgs84(ByVal X As Double, ByVal Y As Double, ByRef Lat As Double, ByRef Lon As Double)
            Throw New NotImplementedException()
        End Sub

        Public Shared Function Rechne(ByRef X As Double, ByRef Y As Double, ByVal Quelle As Bezugssystem, ByVal Ziel As Bezugssystem) As Boolean
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
