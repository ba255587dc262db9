' Stand-in for WmsFaehigkeiten and WmsEbene of the maker's library NORNERIO.Standard.WebTile.
' Reads the named layers from the GetCapabilities document of a WMS (versions 1.1.1 and 1.3.0).
Imports System.Xml
Imports NORNERIO.Standard.BaseClasses

Namespace NORNERIO.Standard.WebTile.Wms

    ''' <summary>A named layer of a WMS.</summary>
    Public Class WmsEbene
        Public Property Name As String
        Public Property Titel As String
    End Class

    ''' <summary>What a WMS says of itself: its named layers.</summary>
    Public Class WmsFaehigkeiten

        Public ReadOnly Property Ebenen As New List(Of WmsEbene)

        ''' <summary>
        ''' Fetches the GetCapabilities document from Adresse, adding SERVICE=WMS&amp;REQUEST=GetCapabilities
        ''' when the address has no REQUEST parameter; Nothing when the service cannot be read.
        ''' </summary>
        Public Shared Function Abrufen(ByVal Adresse As String, ByVal Proxy As clsProxyProperties) As WmsFaehigkeiten

            If Not Adresse.ToLower.Contains("request=") Then
                Adresse &= If(Adresse.Contains("?"), If(Adresse.EndsWith("?") OrElse Adresse.EndsWith("&"), "", "&"), "?") & "SERVICE=WMS&REQUEST=GetCapabilities"
            End If

            Try

                Using Verbindung As New clsHttpAufruf(True)
                    Using oAntwort = Verbindung.Sende(Proxy, "GET", Adresse, Nothing, Nothing, Nothing, 60000)

                        If Not oAntwort.IstErfolg Then Return Nothing

                        ' Version 1.1.1 documents carry a DOCTYPE, whose DTD is not fetched.
                        Dim oEinstellungen As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore, .XmlResolver = Nothing}
                        Dim oDokument As XDocument
                        Using oLeser = XmlReader.Create(oAntwort.GetResponseStream(), oEinstellungen)
                            oDokument = XDocument.Load(oLeser)
                        End Using

                        ' 1.3.0 puts its elements in the WMS namespace, 1.1.1 in none, so only local names count.
                        If oDokument.Root.Name.LocalName <> "WMS_Capabilities" AndAlso oDokument.Root.Name.LocalName <> "WMT_MS_Capabilities" Then Return Nothing

                        Dim oErgebnis As New WmsFaehigkeiten()
                        For Each oEbene In oDokument.Descendants().Where(Function(e) e.Name.LocalName = "Layer")
                            Dim oName = oEbene.Elements().FirstOrDefault(Function(e) e.Name.LocalName = "Name")
                            If oName Is Nothing Then Continue For
                            Dim oTitel = oEbene.Elements().FirstOrDefault(Function(e) e.Name.LocalName = "Title")
                            oErgebnis.Ebenen.Add(New WmsEbene With {.Name = oName.Value.Trim(), .Titel = If(oTitel Is Nothing, "", oTitel.Value.Trim())})
                        Next
                        Return oErgebnis

                    End Using
                End Using

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>The layer named Name, or Nothing.</summary>
        Public Function EbeneNachName(ByVal Name As String) As WmsEbene
            Return Ebenen.FirstOrDefault(Function(e) e.Name = Name)
        End Function

    End Class

End Namespace
