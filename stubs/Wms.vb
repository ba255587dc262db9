' Stand-in for WmsFaehigkeiten and WmsEbene of the maker's library NORNERIO.Standard.WebTile.
Namespace NORNERIO.Standard.WebTile.Wms

    Public Class WmsEbene
        Public Property Name As String
        Public Property Titel As String
    End Class

    Public Class WmsFaehigkeiten

        Public Shared Function Abrufen(ByVal Adresse As String, ByVal Proxy As BaseClasses.clsProxyProperties) As WmsFaehigkeiten
            Throw New NotImplementedException()
        End Function

        Public Function EbeneNachName(ByVal Name As String) As WmsEbene
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
