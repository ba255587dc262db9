Imports System.Runtime.CompilerServices
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.Geometries.Prepared
Imports NetTopologySuite.Operation.Distance

''' <summary>
''' Hält eine kleine temporäre Auswahl an vorbereiteten Geometrien, um für das Arbeiten darauf in verschiedenen Schleifen
''' nicht alles immer und immer wieder berechnen zu müssen, sondern bereits effektive oder indizierte Objekte 
''' abrufbereit vorzuhalten.
''' 
''' Alles Rechnen mit Geometrien ist teilweise mehrdimensional, sehr komplex und fehleranfällig. Alles, das dieses Sologs,
''' sollte zusammengefasst, gekapselt, begrenzt und überprüft werden. 
''' </summary>
Public NotInheritable Class clsVorbereitet

	''' <summary>
	''' Both caches are keyed by object identity, not by geometric equality, and an entry lives
	''' only as long as its key geometry. A geometry whose coordinates change in place keeps its
	''' earlier prepared form.
	''' </summary>
	Private Shared ReadOnly _Vorrat As New ConditionalWeakTable(Of Geometry, IPreparedGeometry)
	Private Shared ReadOnly _Abstaende As New ConditionalWeakTable(Of Geometry, IndexedFacetDistance)

	Private Sub New()
	End Sub

	''' <summary>
	''' Gibt einen vorbereiteten Geometriesatz zurück. 
	''' </summary>
	''' <param name="Geometrie"></param>
	''' <returns></returns>
	Public Shared Function Fuer(Geometrie As Geometry) As IPreparedGeometry

		If Geometrie Is Nothing Then Return Nothing

		Return _Vorrat.GetValue(Geometrie, Function(g) PreparedGeometryFactory.Prepare(g))

	End Function

	Public Shared Function Schneidet(Geometrie As Geometry, Objekt As Geometry) As Boolean

		If Geometrie Is Nothing OrElse Objekt Is Nothing Then Return False

		Return Fuer(Geometrie).Intersects(Objekt)

	End Function

	Public Shared Function Enthaelt(Geometrie As Geometry, Objekt As Geometry) As Boolean

		If Geometrie Is Nothing OrElse Objekt Is Nothing Then Return False

		Return Fuer(Geometrie).Contains(Objekt)

	End Function

	Public Shared Function Abstand(Geometrie As Geometry, Objekt As Geometry) As Double

		' Nothing and empty input give 0, the same value as touching geometries, so 0 alone
		' does not tell a real distance from missing input.
		If Geometrie Is Nothing OrElse Objekt Is Nothing Then Return 0
		If Geometrie.IsEmpty OrElse Objekt.IsEmpty Then Return 0
		' The intersection test comes first because the facet index measures between segments
		' and vertices. Without it, a point inside a polygon would get its distance to the
		' boundary instead of 0.
		If Fuer(Geometrie).Intersects(Objekt) Then Return 0

		Return _Abstaende.GetValue(Geometrie, Function(g) New IndexedFacetDistance(g)).Distance(Objekt)

	End Function

End Class
