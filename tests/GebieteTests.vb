''' <summary>
''' Checks clsData's area queries against the stored geometries for Germany and three of its
''' regions: whether a point or line lies inside, crosses the border, how far a point is from the
''' area, and that each fetched geometry is a copy. Every test makes its own clsData, and points are
''' given as longitude (X) and latitude (Y).
''' </summary>
Public Class GebieteTests

    ''' <summary>
    ''' Each point is tested against all three regions, so the theory also proves that a point in
    ''' one region is not reported in the other two.
    ''' </summary>
    Private Shared ReadOnly Regionen As clsData.eGeometrys() = {clsData.eGeometrys.BioRegion_Alpin_WGS84,
        clsData.eGeometrys.BioRegion_Kontinental_WGS84, clsData.eGeometrys.BioRegion_Altantisch_WGS84}

    ' Region 0: the point lies outside Germany and so in no region.
    <Theory>
    <InlineData(9.73, 52.37, clsData.eGeometrys.BioRegion_Altantisch_WGS84)>
    <InlineData(8.8, 53.08, clsData.eGeometrys.BioRegion_Altantisch_WGS84)>
    <InlineData(11.58, 48.14, clsData.eGeometrys.BioRegion_Kontinental_WGS84)>
    <InlineData(11.1, 47.49, clsData.eGeometrys.BioRegion_Alpin_WGS84)>
    <InlineData(2.35, 48.86, 0)>
    Public Sub EnthaeltOrtInSeinerRegion(Laenge As Double, Breite As Double, Region As Integer)
        Dim daten As New clsData()
        Dim ort As New NetTopologySuite.Geometries.Point(Laenge, Breite)
        ' r = Region compares the enum value with the integer from InlineData, so Enthaelt must be
        ' true for the expected region alone.
        For Each r In Regionen
            Assert.Equal(r = Region, daten.Enthaelt(r, ort))
        Next
        ' Germany must contain exactly the points that were given a region.
        Assert.Equal(Region <> 0, daten.Enthaelt(clsData.eGeometrys.Land_Deutschland_WGS84, ort))
    End Sub

    <Fact>
    Public Sub SchneidetLinieUeberDieGrenze()
        Dim daten As New clsData()
        Dim strassburg As New Coordinate(7.75, 48.58)
        ' This line runs from Strasbourg eastwards across the Rhine: it must cross Germany's
        ' outline without lying wholly inside it.
        Dim ueberDenRhein As New LineString({strassburg, New Coordinate(7.94, 48.47)})
        Assert.True(daten.Schneidet(clsData.eGeometrys.Land_Deutschland_WGS84, ueberDenRhein))
        Assert.False(daten.Enthaelt(clsData.eGeometrys.Land_Deutschland_WGS84, ueberDenRhein))
        ' A line that stays in France must not touch Germany at all.
        Dim inFrankreich As New LineString({strassburg, New Coordinate(2.35, 48.86)})
        Assert.False(daten.Schneidet(clsData.eGeometrys.Land_Deutschland_WGS84, inFrankreich))
    End Sub

    <Fact>
    Public Sub AbstandVonStrassburgZuDeutschland()
        ' The distance is in coordinate units, that is degrees, since the geometry is in WGS84:
        ' Strasbourg lies just outside, so the value is small but above zero.
        Dim abstand As Double = New clsData().Abstand(clsData.eGeometrys.Land_Deutschland_WGS84, New NetTopologySuite.Geometries.Point(7.75, 48.58))
        Assert.InRange(abstand, 0.001, 0.2)
        ' Berlin lies inside, far from the border.
        Assert.Equal(0.0, New clsData().Abstand(clsData.eGeometrys.Land_Deutschland_WGS84, New NetTopologySuite.Geometries.Point(13.4, 52.52)))
    End Sub

    <Fact>
    Public Sub GetGeometryGibtEineKopie()
        Dim daten As New clsData()
        Dim vorher As Geometry = daten.GetGeometry(clsData.eGeometrys.Land_Deutschland_WGS84)
        Dim kopie As Geometry = daten.GetGeometry(clsData.eGeometrys.Land_Deutschland_WGS84)
        ' Only the second copy is changed; GeometryChanged resets the data that NetTopologySuite
        ' keeps cached for the geometry, so the comparison sees the new first vertex.
        CType(kopie.GetGeometryN(0), Polygon).ExteriorRing.CoordinateSequence.SetOrdinate(0, Ordinate.X, 0.0)
        kopie.GeometryChanged()
        Assert.False(kopie.EqualsExact(vorher))
        ' A third call must still equal the first result, so the change did not reach the geometry
        ' that clsData keeps.
        Assert.True(daten.GetGeometry(clsData.eGeometrys.Land_Deutschland_WGS84).EqualsExact(vorher))
    End Sub

End Class
