' Stand-in for clsUDLData of the maker's library NORNERIO.Standard.BaseClasses, which is not
' available here. Only the members that NORNERIO.Standard.GIS calls are present.
Imports System.Data.Common
Imports NORNERIO.Standard.BaseClasses.Enums

Namespace NORNERIO.Standard.BaseClasses

    ''' <summary>The parts of an OLE DB (UDL) connection string: host, kind of database, and its ADO.NET form.</summary>
    Public Class clsUDLData

        Private ReadOnly _Teile As New DbConnectionStringBuilder()

        Public Sub FromConnectionString(ByVal Verbindung As String)
            ' A .udl file's text starts with "[oledb]" and a comment line; only the key=value part counts.
            Dim Zeilen = Verbindung.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).
                Where(Function(z) Not z.TrimStart().StartsWith("[") AndAlso Not z.TrimStart().StartsWith(";"))
            _Teile.ConnectionString = String.Join(";", Zeilen)
        End Sub

        Private Function Wert(ParamArray Namen As String()) As String
            For Each Name In Namen
                Dim Ergebnis As Object = Nothing
                If _Teile.TryGetValue(Name, Ergebnis) Then Return CStr(Ergebnis)
            Next
            Return ""
        End Function

        Public ReadOnly Property HostName As String
            Get
                ' A SQL Server named instance ("host\instance") names its machine before the backslash.
                Return Wert("Data Source", "Server", "Host").Split("\"c)(0)
            End Get
        End Property

        ''' <summary>The kind of database, from the name of the OLE DB provider.</summary>
        Public ReadOnly Property DBMS As eDBMS
            Get
                Dim Provider As String = Wert("Provider").ToUpperInvariant()
                If Provider.StartsWith("SQLOLEDB") OrElse Provider.StartsWith("SQLNCLI") OrElse Provider.StartsWith("MSOLEDBSQL") Then Return eDBMS.SQLServer
                If Provider.Contains("PGNP") OrElse Provider.Contains("POSTGRES") Then Return eDBMS.PostgreSQL
                If Provider.Contains("ORA") Then Return eDBMS.Oracle
                Return eDBMS.Unbekannt
            End Get
        End Property

        ''' <summary>The connection string; without the Provider unless MitProvider, without the password unless MitPasswort.</summary>
        Public Function ConnectionString(ByVal MitPasswort As Boolean, ByVal MitProvider As Boolean) As String
            Dim Ergebnis As New DbConnectionStringBuilder()
            For Each Schluessel As String In _Teile.Keys
                If Not MitProvider AndAlso Schluessel.Equals("Provider", StringComparison.OrdinalIgnoreCase) Then Continue For
                If Not MitPasswort AndAlso (Schluessel.Equals("Password", StringComparison.OrdinalIgnoreCase) OrElse Schluessel.Equals("Pwd", StringComparison.OrdinalIgnoreCase)) Then Continue For
                Ergebnis(Schluessel) = _Teile(Schluessel)
            Next
            Return Ergebnis.ConnectionString
        End Function

    End Class

End Namespace
