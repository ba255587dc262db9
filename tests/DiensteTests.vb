Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports NORNERIO.Standard.BaseClasses

''' <summary>Starts the stand-in server of stubs/Dienste under mono on a free port and stops it afterwards.</summary>
Public Class DiensteFixture
    Implements IDisposable

    Public ReadOnly Port As Integer = FreierPort()
    Private ReadOnly mProzess As Process

    Public Sub New()
        ' The tests run from tests/bin/<Konfiguration>/net48, the stand-in lies in stubs/Dienste/bin/<Konfiguration>/net48.
        Dim oAusgabe As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar))
        Dim oExe As String = Path.Combine(oAusgabe.Parent.Parent.Parent.Parent.FullName, "stubs", "Dienste", "bin", oAusgabe.Parent.Name, oAusgabe.Name, "Dienste.exe")
        mProzess = Process.Start(New ProcessStartInfo("mono", """" & oExe & """ " & Port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' The stand-in writes one line once it listens.
        mProzess.StandardOutput.ReadLine()
    End Sub

    Public Shared Function FreierPort() As Integer
        Dim oHoerer As New TcpListener(IPAddress.Loopback, 0)
        oHoerer.Start()
        Dim oPort As Integer = CType(oHoerer.LocalEndpoint, IPEndPoint).Port
        oHoerer.Stop()
        Return oPort
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mProzess.Kill()
        mProzess.WaitForExit()
        mProzess.Dispose()
    End Sub

End Class

''' <summary>The web service functions of clsFunctions, answered by the stand-in server.</summary>
Public Class DiensteTests
    Implements IClassFixture(Of DiensteFixture)

    Private ReadOnly mFunktionen As New clsFunctions()
    Private ReadOnly mWms As String
    Private ReadOnly mProxy As clsProxyProperties

    Public Sub New(ByVal Dienste As DiensteFixture)
        mWms = "http://127.0.0.1:" & Dienste.Port & "/wms"
        mProxy = New clsProxyProperties With {.Adresse = "http://127.0.0.1:" & Dienste.Port}
    End Sub

    ' A point in Hannover; the stand-in's codes are exact to 1/10000 (mapcode) and 1/30000 degree (what3words).
    Private Sub AssertHannover(ByVal Punkt As Coordinate, ByVal Genauigkeit As Double)
        Assert.Equal(9.73, Punkt.X, Genauigkeit)
        Assert.Equal(52.37, Punkt.Y, Genauigkeit)
    End Sub

    <Fact>
    Public Sub WmsEbenen()
        Assert.Equal({"tk25", "gewaesser", "schutzgebiete"}, mFunktionen.GetWMSCapabilities(mWms).Ebenen.Select(Function(e) e.Name))
        Assert.Equal("Gewässer", mFunktionen.GetWMSLayer(mWms, "gewaesser").Titel)
        Assert.Null(mFunktionen.GetWMSLayer(mWms, "strassen"))
        ' An address that already names its request is taken as it is.
        Assert.Equal(3, mFunktionen.GetWMSCapabilities(mWms & "?service=WMS&request=GetCapabilities&version=1.3.0").Ebenen.Count)
    End Sub

    <Fact>
    Public Sub MapCodeHinUndZurueck()
        Dim oCode = mFunktionen.MapCode_Encode(9.73, 52.37, "", mProxy)
        Assert.Equal("N52E009-1", oCode.MapCode_NationalContext)
        AssertHannover(mFunktionen.MapCode_Decode(oCode.MapCode_National, oCode.MapCode_NationalContext, mProxy), 0.0001)
        AssertHannover(mFunktionen.MapCode_Decode(oCode.MapCode_International, "", mProxy), 0.0001)
        ' A point on an exact step edge lies in the same cell in both codes.
        Assert.Equal(mFunktionen.MapCode_Decode(oCode.MapCode_International, "", mProxy), mFunktionen.MapCode_Decode(oCode.MapCode_National, oCode.MapCode_NationalContext, mProxy))

        ' A context other than the local territory is looked up in the list of all territories of the point,
        ' ignoring case; one that is not in it gives no national code.
        oCode = mFunktionen.MapCode_Encode(9.73, 52.37, "n50e000-10", mProxy)
        Assert.Equal("N50E000-10", oCode.MapCode_NationalContext)
        AssertHannover(mFunktionen.MapCode_Decode(oCode.MapCode_National, oCode.MapCode_NationalContext, mProxy), 0.0001)
        oCode = mFunktionen.MapCode_Encode(9.73, 52.37, "S10W020-1", mProxy)
        Assert.Equal("", oCode.MapCode_National)
        Assert.NotEqual("", oCode.MapCode_International)
    End Sub

    <Fact>
    Public Sub What3WordsHinUndZurueck()
        Dim oWorte As String = mFunktionen.What3Words_Encode(9.73, 52.37, mProxy)
        Assert.Matches("^[a-z]+\.[a-z]+\.[a-z]+$", oWorte)
        AssertHannover(mFunktionen.What3Words_Decode(oWorte, mProxy), 0.00004)
    End Sub

    <Fact>
    Public Sub FehlerGebenKeinErgebnis()
        ' Codes the service refuses ...
        Assert.Null(mFunktionen.What3Words_Decode("xx.yy.zz", mProxy))
        Assert.Null(mFunktionen.MapCode_Decode("ABC", "N52E009-1", mProxy))
        ' ... and a proxy or WMS address where nothing listens give no result, without an exception.
        Dim oPort As Integer = DiensteFixture.FreierPort()
        Dim oNiemand As New clsProxyProperties With {.Adresse = "http://127.0.0.1:" & oPort}
        Assert.Equal("", mFunktionen.What3Words_Encode(9.73, 52.37, oNiemand))
        Assert.Null(mFunktionen.What3Words_Decode("a.b.c", oNiemand))
        Assert.Equal("", mFunktionen.MapCode_Encode(9.73, 52.37, "", oNiemand).MapCode_International)
        Assert.Null(mFunktionen.MapCode_Decode("ABC.DEF", "", oNiemand))
        Assert.Null(mFunktionen.GetWMSCapabilities("http://127.0.0.1:" & oPort & "/wms"))
    End Sub

End Class
