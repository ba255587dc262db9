' Stand-in for clsHttpAufruf and clsProxyProperties of the maker's library NORNERIO.Standard.BaseClasses.
Imports System.IO

Namespace NORNERIO.Standard.BaseClasses

    Public Class clsProxyProperties
        Public Property Adresse As String
    End Class

    Public Class clsHttpAufruf
        Implements IDisposable

        Public Sub New(ByVal Flag As Boolean)
        End Sub

        Public Function Sende(ByVal Proxy As clsProxyProperties, ByVal Methode As String, ByVal Adresse As String,
                              ByVal Kopfzeilen As Object, ByVal Inhalt As Object, ByVal Inhaltsart As Object,
                              ByVal Zeitlimit As Integer) As clsHttpAntwort
            Throw New NotImplementedException()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

    Public Class clsHttpAntwort
        Implements IDisposable

        Public ReadOnly Property IstErfolg As Boolean

        Public Function GetResponseStream() As Stream
            Throw New NotImplementedException()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
