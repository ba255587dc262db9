Imports NORNERIO.Standard.GIS

''' <summary>
''' Each test builds its own instances here, so Systeme and Funktionen carry no state from one test
''' into the next.
''' </summary>
Public Class KatalogUndRasterTests

    Private ReadOnly Systeme As New clsCoordinateSystems()
    Private ReadOnly Funktionen As New clsFunctions()

    <Fact>
    Public Sub KoordinatensystemeNachschlagen()
        Assert.Equal("25832: UTM (ETRS 89) Zone 32 N", Systeme.GetNameWithEPSGFirst(25832))
        Assert.Contains("Zone 32 N", Systeme.GetName(25832))
        ' An EPSG code outside the catalogue, here 9999, is expected to give an empty name and an
        ' empty proj4 text rather than an exception.
        Assert.Equal("", Systeme.GetName(9999))
        Assert.Contains("+zone=32", Systeme.GetProj4String(25832))
        Assert.Equal("", Systeme.GetProj4String(9999))
        ' The ESRI text of a system must map back to the same code, and an empty text yields 0,
        ' the value these lookups use for no match.
        Assert.Equal(31467, Systeme.GetEPSGFromESRIString(Systeme.GetESRIString(31467)))
        Assert.Equal(0, Systeme.GetEPSGFromESRIString(""))
        Assert.Equal(-35, Systeme.GetValidExtent(3035).MinX)
        ' For an unknown code the valid extent falls back to one that starts at longitude -180.
        Assert.Equal(-180, Systeme.GetValidExtent(9999).MinX)
        ' The expected zones fit the usual rule floor((lon + 180) / 6) + 1: (9.7 + 180) / 6 = 31.6
        ' gives 32 and (-9 + 180) / 6 = 28.5 gives 29. Longitude 0 is expected to give 0.
        Assert.Equal(32, Systeme.GetUTMZone(9.7))
        Assert.Equal(29, Systeme.GetUTMZone(-9))
        Assert.Equal(0, Systeme.GetUTMZone(0))
    End Sub

    <Fact>
    Public Sub EPSGAusPrjDateiNebenDerShapeDatei()
        Dim Ordner = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Ordner)
        ' Only a.prj is written. The lookup is given the path of a .shp that need not exist and
        ' reads the .prj beside it, so b.shp, with no b.prj, gives 0.
        File.WriteAllText(Path.Combine(Ordner, "a.prj"), Systeme.GetESRIString(4326))
        Assert.Equal(4326, Systeme.GetEPSGFromESRIPRJFile(Path.Combine(Ordner, "a.shp")))
        Assert.Equal(0, Systeme.GetEPSGFromESRIPRJFile(Path.Combine(Ordner, "b.shp")))
    End Sub

    <Fact>
    Public Sub TK25Blatt()
        Assert.Equal(3624, clsRasterFunctions.GetTK25Num(9.73, 52.37))
        Assert.Equal(0, clsRasterFunctions.GetTK25Num(Double.NaN, 52.37))
        Dim Blatt = clsRasterFunctions.GetTK25Extent(3624)
        ' The sheet begins at 9.6666667° east, which is 9° 40', and spans 52.3° to 52.4° north,
        ' which is 6 minutes. Comparisons are to six decimal places.
        Assert.Equal(9.6666667, Blatt.MinX, 6)
        Assert.Equal(52.3, Blatt.MinY, 6)
        Assert.Equal(52.4, Blatt.MaxY, 6)
        Assert.Null(clsRasterFunctions.GetTK25Extent(12))
        Assert.Equal("Hannover", New clsData().GetTK25Name(3624))
        Assert.Equal("", New clsData().GetTK25Name(3600))
    End Sub

    <Fact>
    Public Sub LAEAZellen()
        ' The expected values show how the numbers are built. x = 4321500 and y = 3210999 truncate
        ' to the kilometres 4321 and 3210, which follow a leading 1. The 10 km number puts 432 and
        ' 321 after a leading 10.
        Assert.Equal(143213210, clsRasterFunctions.GetLAEA1Num(4321500, 3210999))
        Assert.Equal(10432321, clsRasterFunctions.GetLAEA10Num(4321500, 3210999))
        Assert.Equal(0, clsRasterFunctions.GetLAEA10Num(999999, 3210999))
        Dim Eins = clsRasterFunctions.GetLAEA1Extent(143213210)
        Assert.Equal({4321000.0, 3210000.0, 4322000.0, 3211000.0}, {Eins.MinX, Eins.MinY, Eins.MaxX, Eins.MaxY})
        Dim Zehn = clsRasterFunctions.GetLAEA10Extent(10432321)
        Assert.Equal({4320000.0, 3210000.0, 4330000.0, 3220000.0}, {Zehn.MinX, Zehn.MinY, Zehn.MaxX, Zehn.MaxY})
        Assert.Null(clsRasterFunctions.GetLAEA10Extent(123))
        Assert.Equal("1kmE4321N3210", Funktionen.GetLAEA1CellName(143213210))
        Assert.Equal("", Funktionen.GetLAEA1CellName(42))
        Assert.Equal("10kmE432N321", Funktionen.GetLAEA10CellName(10432321))
    End Sub

    <Fact>
    Public Sub MattfelderEinesBlattes()
        Dim Mattfeld As New clsTK25Mattfeld(3624)
        ' Arguments count from 0, row first: row 1 gives II and column 2 gives C. Below, row 8,
        ' column 8, child row 2 and child column 1 give J IX b 3, so the letters skip I.
        Dim Feld = Mattfeld.GetMattfeldItem(1, 2)
        Assert.Equal("3624: C II", Feld.Name)
        Dim Blatt = clsRasterFunctions.GetTK25Extent(3624)
        Assert.True(Feld.X1 > Blatt.MinX AndAlso Feld.X2 < Blatt.MaxX AndAlso Feld.Y1 < Blatt.MaxY)
        Assert.Equal("3624: J IX b 3", Mattfeld.GetMattfeldItem(8, 8, 2, 1).Name)

        Dim Eintraege = Funktionen.GetMattfeldItems("C II b3 K IV")
        Assert.Equal({"C", "K"}, Eintraege.Select(Function(e) e.Value.Substring(0, 1)))
        Assert.Equal(2, Eintraege(0).IndexSpalte)
        Assert.Equal(1, Eintraege(0).IndexZeile)
        Assert.Equal(1, Eintraege(0).IndexSpalteChild)
        Assert.Equal(2, Eintraege(0).IndexZeileChild)
        ' A text with no valid entry gives an empty list, not Nothing.
        Assert.Empty(Funktionen.GetMattfeldItems("Z 99"))
        ' A sheet that does not exist has no cells.
        Assert.Null(New clsTK25Mattfeld(12).GetMattfeldItem(1, 2))
    End Sub

End Class
