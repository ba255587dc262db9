' Stand-in for clsHttpAufruf and clsProxyProperties of the maker's library NORNERIO.Standard.BaseClasses.
' Sends one request and hands back its answer. With a proxy the request goes over plain TCP to the
' proxy with the full address in the request line (a forward proxy, no CONNECT tunnel), so that
' fixed https addresses can be answered by a local stand-in; without one it is an HttpWebRequest.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Namespace NORNERIO.Standard.BaseClasses

    ''' <summary>The forward proxy to send through, e.g. Adresse = "http://127.0.0.1:8080".</summary>
    Public Class clsProxyProperties
        Public Property Adresse As String
    End Class

    Public Class clsHttpAufruf
        Implements IDisposable

        ''' <summary>The flag that the callers pass (True) is not used by this stand-in.</summary>
        Public Sub New(ByVal Flag As Boolean)
        End Sub

        ''' <summary>
        ''' Sends Methode to Adresse and returns the answer; Zeitlimit is in milliseconds. Kopfzeilen,
        ''' Inhalt and Inhaltsart are not sent (the callers pass Nothing). A connection that fails throws.
        ''' </summary>
        Public Function Sende(ByVal Proxy As clsProxyProperties, ByVal Methode As String, ByVal Adresse As String,
                              ByVal Kopfzeilen As Object, ByVal Inhalt As Object, ByVal Inhaltsart As Object,
                              ByVal Zeitlimit As Integer) As clsHttpAntwort

            If Proxy Is Nothing Then Return SendeDirekt(Methode, Adresse, Zeitlimit)

            Dim oZiel As New Uri(Adresse)
            Dim oProxy As New Uri(Proxy.Adresse)

            Using oClient As New TcpClient()

                oClient.SendTimeout = Zeitlimit
                oClient.ReceiveTimeout = Zeitlimit
                oClient.Connect(oProxy.Host, oProxy.Port)

                Dim oStrom As NetworkStream = oClient.GetStream()
                Dim oAnfrage As Byte() = Encoding.ASCII.GetBytes(Methode & " " & oZiel.AbsoluteUri & " HTTP/1.1" & vbCrLf &
                                                                  "Host: " & oZiel.Authority & vbCrLf &
                                                                  "Connection: close" & vbCrLf & vbCrLf)
                oStrom.Write(oAnfrage, 0, oAnfrage.Length)

                ' The whole answer is read up to the closing of the connection, then split at the
                ' first empty line into head and body.
                Dim oPuffer As New MemoryStream()
                oStrom.CopyTo(oPuffer)
                Dim oDaten As Byte() = oPuffer.ToArray()

                Dim oText As String = Encoding.ASCII.GetString(oDaten)
                Dim oKopfende As Integer = oText.IndexOf(vbCrLf & vbCrLf)
                If oKopfende < 0 Then Throw New WebException("Unvollstaendige Antwort von " & Proxy.Adresse)

                ' Status line: "HTTP/1.1 200 OK".
                Dim oStatus As Integer = CInt(oText.Substring(0, oText.IndexOf(vbCrLf)).Split(" "c)(1))
                Dim oKoerper As Byte() = oDaten.Skip(oKopfende + 4).ToArray()

                Return New clsHttpAntwort(oStatus >= 200 AndAlso oStatus < 300, New MemoryStream(oKoerper))

            End Using

        End Function

        Private Shared Function SendeDirekt(ByVal Methode As String, ByVal Adresse As String, ByVal Zeitlimit As Integer) As clsHttpAntwort

            Dim oAnfrage As HttpWebRequest = CType(WebRequest.Create(Adresse), HttpWebRequest)
            oAnfrage.Method = Methode
            oAnfrage.Timeout = Zeitlimit
            ' No proxy means none, not one from the environment.
            oAnfrage.Proxy = Nothing

            Dim oAntwort As HttpWebResponse
            Try
                oAntwort = CType(oAnfrage.GetResponse(), HttpWebResponse)
            Catch ex As WebException When ex.Response IsNot Nothing
                ' An answer with an error status is an answer, not a failure to connect.
                oAntwort = CType(ex.Response, HttpWebResponse)
            End Try

            Dim oStatus As Integer = CInt(oAntwort.StatusCode)
            Return New clsHttpAntwort(oStatus >= 200 AndAlso oStatus < 300, oAntwort.GetResponseStream(), oAntwort)

        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

    Public Class clsHttpAntwort
        Implements IDisposable

        Private ReadOnly mStrom As Stream
        Private ReadOnly mAntwort As IDisposable

        Friend Sub New(ByVal IstErfolg As Boolean, ByVal Strom As Stream, Optional ByVal Antwort As IDisposable = Nothing)
            Me.IstErfolg = IstErfolg
            mStrom = Strom
            mAntwort = Antwort
        End Sub

        ''' <summary>True for a status of 200 to 299.</summary>
        Public ReadOnly Property IstErfolg As Boolean

        Public Function GetResponseStream() As Stream
            Return mStrom
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mStrom.Dispose()
            If mAntwort IsNot Nothing Then mAntwort.Dispose()
        End Sub

    End Class

End Namespace
