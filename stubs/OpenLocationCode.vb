' Stand-in for the outside library Google.OpenLocationCode (Plus codes).
Namespace Google.OpenLocationCode

    Public Class CodeArea
        Public Property CenterLatitude As Double
        Public Property CenterLongitude As Double
    End Class

    Public NotInheritable Class OpenLocationCode

        Public Shared Function IsValid(ByVal Code As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Shared Function IsShort(ByVal Code As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Shared Function Decode(ByVal Code As String) As CodeArea
            Throw New NotImplementedException()
        End Function

        Public Shared Function Encode(ByVal Latitude As Double, ByVal Longitude As Double, ByVal CodeLength As Integer) As String
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
