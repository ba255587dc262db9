Imports NetTopologySuite.Geometries

''' <summary>
''' Stellt eine achsenausgerichtete Ausdehnung (Bounding Box) dar.
''' </summary>
Public Class Ausdehnung

    ''' <summary>
    ''' A NaN in any bound marks the extent as empty. No member keeps MinX &lt;= MaxX or MinY &lt;=
    ''' MaxY.
    ''' </summary>
    Private _MinX As Double
    Private _MinY As Double
    Private _MaxX As Double
    Private _MaxY As Double

    ''' <summary>
    ''' Erstellt eine leere Ausdehnung.
    ''' </summary>
    Public Sub New()
        _MinX = Double.NaN
        _MinY = Double.NaN
        _MaxX = Double.NaN
        _MaxY = Double.NaN
    End Sub

    ''' <summary>
    ''' Erstellt eine Ausdehnung mit den gegebenen Werten.
    ''' </summary>
    ''' <param name="MinX">Minimaler x-Wert</param>
    ''' <param name="MinY">Minimaler y-Wert</param>
    ''' <param name="MaxX">Maximaler x-Wert</param>
    ''' <param name="MaxY">Maximaler y-Wert</param>
    Public Sub New(ByVal MinX As Double, ByVal MinY As Double, ByVal MaxX As Double, ByVal MaxY As Double)
        _MinX = Double.NaN
        _MinY = Double.NaN
        _MaxX = Double.NaN
        _MaxY = Double.NaN
        _MinX = MinX
        _MinY = MinY
        _MaxX = MaxX
        _MaxY = MaxY
    End Sub

    ''' <summary>
    ''' Erstellt eine Ausdehnung aus einem Umschlag.
    ''' </summary>
    ''' <param name="Umschlag">Der zugrundeliegende Umschlag</param>
    Public Sub New(ByVal Umschlag As Envelope)
        _MinX = Double.NaN
        _MinY = Double.NaN
        _MaxX = Double.NaN
        _MaxY = Double.NaN
        ' A missing or null Envelope leaves all bounds NaN, giving an empty extent.
        If Not Umschlag Is Nothing AndAlso Not Umschlag.IsNull Then
            _MinX = Umschlag.MinX
            _MinY = Umschlag.MinY
            _MaxX = Umschlag.MaxX
            _MaxY = Umschlag.MaxY
        End If
    End Sub

    ''' <summary>
    ''' Gibt die minimale x-Koordinate zurück oder legt sie fest.
    ''' </summary>
    Public Property MinX As Double
        Get
            Return _MinX
        End Get
        Set(value As Double)
            _MinX = value
        End Set
    End Property

    ''' <summary>
    ''' Gibt die minimale y-Koordinate zurück oder legt sie fest.
    ''' </summary>
    Public Property MinY As Double
        Get
            Return _MinY
        End Get
        Set(value As Double)
            _MinY = value
        End Set
    End Property

    ''' <summary>
    ''' Gibt die maximale x-Koordinate zurück oder legt sie fest.
    ''' </summary>
    Public Property MaxX As Double
        Get
            Return _MaxX
        End Get
        Set(value As Double)
            _MaxX = value
        End Set
    End Property

    ''' <summary>
    ''' Gibt die maximale y-Koordinate zurück oder legt sie fest.
    ''' </summary>
    Public Property MaxY As Double
        Get
            Return _MaxY
        End Get
        Set(value As Double)
            _MaxY = value
        End Set
    End Property

    ''' <summary>
    ''' Gibt die Breite der Ausdehnung zurück oder legt sie fest.
    ''' </summary>
    Public Property Breite As Double
        Get
            Return _MaxX - _MinX
        End Get
        Set(value As Double)
            ' MinX stays fixed and only MaxX moves. A negative width puts MaxX below MinX.
            _MaxX = _MinX + value
        End Set
    End Property

    ''' <summary>
    ''' Gibt die Höhe der Ausdehnung zurück oder legt sie fest.
    ''' </summary>
    Public Property Hoehe As Double
        Get
            Return _MaxY - _MinY
        End Get
        Set(value As Double)
            ' MinY stays fixed and only MaxY moves.
            _MaxY = _MinY + value
        End Set
    End Property

    ''' <summary>
    ''' Gibt die Mitte der Ausdehnung als Koordinate zurück. Diese Eigenschaft ist nur
    ''' lesend.
    ''' </summary>
    Public ReadOnly Property Mitte As Coordinate
        Get
            ' An empty extent yields a coordinate with NaN components.
            Return New Coordinate((_MinX + _MaxX) / 2.0, (_MinY + _MaxY) / 2.0)
        End Get
    End Property

    ''' <summary>
    ''' Ermittelt, ob die Ausdehnung leer (unbestimmt) ist.
    ''' </summary>
    ''' <returns>True, wenn sie leer ist, False sonst.</returns>
    Public Function IstLeer() As Boolean
        ' One NaN bound is enough to count as empty, so assigning NaN through any setter empties
        ' the extent.
        Return (Double.IsNaN(_MinX) OrElse Double.IsNaN(_MinY) OrElse Double.IsNaN(_MaxX) OrElse Double.IsNaN(_MaxY))
    End Function

    ''' <summary>
    ''' Ermittelt, ob sich diese Ausdehnung mit einer anderen schneidet.
    ''' </summary>
    ''' <param name="Andere">Die andere Ausdehnung</param>
    ''' <returns>True, wenn eine Schnittmenge vorliegt, False sonst.</returns>
    Public Function Schneidet(ByVal Andere As Ausdehnung) As Boolean
        If Andere Is Nothing OrElse Andere.IstLeer() OrElse Me.IstLeer() Then
            Return False
        Else
            ' Bounds are inclusive: extents that only share an edge or a corner count as
            ' intersecting.
            Return (Not (Andere.MinX > _MaxX OrElse Andere.MaxX < _MinX _
                        OrElse Andere.MinY > _MaxY OrElse Andere.MaxY < _MinY))
        End If
    End Function

    ''' <summary>
    ''' Ermittelt, ob sich diese Ausdehnung mit einem anderen Umschlag schneidet.
    ''' </summary>
    ''' <param name="Umschlag">Der andere Umschlag</param>
    ''' <returns>True, wenn eine Schnittmenge vorliegt, False sonst.</returns>
    Public Function Schneidet(ByVal Umschlag As Envelope) As Boolean
        If Umschlag Is Nothing OrElse Umschlag.IsNull Then
            Return False
        Else
            Return Schneidet(New Ausdehnung(Umschlag))
        End If
    End Function

    ''' <summary>
    ''' Ermittelt, ob diese Ausdehnung eine andere vollstaendig enthaelt.
    ''' </summary>
    ''' <param name="Andere">Die andere Ausdehnung</param>
    ''' <returns>True, wenn die Ausdehnung vollstaendig enthalten ist, False sonst.</returns>
    Public Function Enthaelt(ByVal Andere As Ausdehnung) As Boolean
        If Andere Is Nothing OrElse Andere.IstLeer() OrElse Me.IstLeer() Then
            Return False
        Else
            ' The test is inclusive, so every non-empty extent contains itself.
            Return (Andere.MinX >= _MinX _
                     AndAlso Andere.MaxX <= _MaxX _
                     AndAlso Andere.MinY >= _MinY _
                     AndAlso Andere.MaxY <= _MaxY)
        End If
    End Function

    ''' <summary>
    ''' Ermittelt, ob dieser Punkt innerhalb dieser Ausdehnung liegt. Die Grenzen
    ''' werden eingeschlossen.
    ''' </summary>
    ''' <param name="X">Die x-Koordinate</param>
    ''' <param name="Y">Die y-Koordinate</param>
    ''' <returns>True, wenn der Punkt enthalten ist, False sonst.</returns>
    Public Function Enthaelt(ByVal X As Double, ByVal Y As Double) As Boolean
        If Me.IstLeer() Then
            Return False
        Else
            ' A NaN coordinate fails every comparison and so is never contained.
            Return (X >= _MinX AndAlso X <= _MaxX AndAlso Y >= _MinY AndAlso Y <= _MaxY)
        End If
    End Function

    ''' <summary>
    ''' Ermittelt, ob diese Ausdehnung eine bestimmte Koordinate enthaelt. Die
    ''' Grenzen werden eingeschlossen.
    ''' </summary>
    ''' <param name="Koordinate">Die Koordinate, die zu testen ist.</param>
    ''' <returns>True, wenn die Koordinate enthalten ist, False sonst.</returns>
    Public Function Enthaelt(ByVal Koordinate As Coordinate) As Boolean
        If Koordinate Is Nothing Then
            Return False
        Else
            Return Enthaelt(Koordinate.X, Koordinate.Y)
        End If
    End Function

    ''' <summary>
    ''' Setzt die Werte der Ausdehnung.
    ''' </summary>
    ''' <param name="MinX">Minimaler x-Wert</param>
    ''' <param name="MinY">Minimaler y-Wert</param>
    ''' <param name="MaxX">Maximaler x-Wert</param>
    ''' <param name="MaxY">Maximaler y-Wert</param>
    Public Sub SetzeWerte(ByVal MinX As Double, ByVal MinY As Double, ByVal MaxX As Double, ByVal MaxY As Double)
        ' No check is made; a NaN argument makes the extent empty.
        _MinX = MinX
        _MinY = MinY
        _MaxX = MaxX
        _MaxY = MaxY
    End Sub

    ''' <summary>
    ''' Erweitert die Ausdehnung so, dass sie eine andere völlständig enthält.
    ''' </summary>
    ''' <param name="Andere">Die andere Ausdehnung</param>
    Public Sub Erweitere(ByVal Andere As Ausdehnung)
        If Andere Is Nothing OrElse Andere.IstLeer() Then
            Exit Sub
        End If
        ' An empty extent takes the other's bounds as they are, because comparisons against NaN
        ' are always false and would never replace them.
        If Me.IstLeer() Then
            SetzeWerte(Andere.MinX, Andere.MinY, Andere.MaxX, Andere.MaxY)
        Else
            If Andere.MinX < _MinX Then
                _MinX = Andere.MinX
            End If
            If Andere.MinY < _MinY Then
                _MinY = Andere.MinY
            End If
            If Andere.MaxX > _MaxX Then
                _MaxX = Andere.MaxX
            End If
            If Andere.MaxY > _MaxY Then
                _MaxY = Andere.MaxY
            End If
        End If
    End Sub

    ''' <summary>
    ''' Erweitert die Ausdehnung so, dass sie einen bestimmten Punkt enthält.
    ''' </summary>
    ''' <param name="X">Die x-Koordinate</param>
    ''' <param name="Y">Die y-Koordinate</param>
    Public Sub Erweitere(ByVal X As Double, ByVal Y As Double)
        ' A NaN coordinate is ignored. The first point added to an empty extent gives a zero-size
        ' extent at that point.
        If Double.IsNaN(X) OrElse Double.IsNaN(Y) Then
            Exit Sub
        ElseIf Me.IstLeer() Then
            SetzeWerte(X, Y, X, Y)
        Else
            If X < _MinX Then
                _MinX = X
            End If
            If Y < _MinY Then
                _MinY = Y
            End If
            If X > _MaxX Then
                _MaxX = X
            End If
            If Y > _MaxY Then
                _MaxY = Y
            End If
        End If
    End Sub

    ''' <summary>
    ''' Weitet die Ausdehnung in jeder Richtung um einen gegebenen Betrag.
    ''' </summary>
    ''' <param name="Betrag">Der bestimmte Betrag</param>
    ''' <remarks>Ruft <see cref="WeiteAuf(Double, Double)"/> auf.</remarks>
    Public Sub WeiteAuf(ByVal Betrag As Double)
        WeiteAuf(Betrag, Betrag)
    End Sub

    ''' <summary>
    ''' Weitet die Ausdehnung in jeder Richtung um einen gegebenen Betrag.
    ''' </summary>
    ''' <param name="dX">Der Betrag in x-Richtung</param>
    ''' <param name="dY">Der Betrag in y-Richtung</param>
    Public Sub WeiteAuf(ByVal dX As Double, ByVal dY As Double)
        ' Negative amounts shrink the extent, and an empty extent stays empty. X[0|10] widened by
        ' 2 gives X[-2|12].
        If Not Me.IstLeer() Then
            _MinX -= dX
            _MaxX += dX
            _MinY -= dY
            _MaxY += dY
        End If
    End Sub

    ''' <summary>
    ''' Verschiebt die Ausdehnung so, dass sie ihre gegenwärtige Ausdehnung
    ''' beibehält aber die Mitte einen bestimmten Punkt ist.
    ''' </summary>
    ''' <param name="X">Die x-Koordinate der Mitte</param>
    ''' <param name="Y">Die y-Koordinate der Mitte</param>
    Public Sub SetzeMitte(ByVal X As Double, ByVal Y As Double)
        If Not Me.IstLeer() Then
            Dim DX As Double
            Dim dY As Double
            ' The half sizes are taken before any bound changes, so the size is kept. X[0|10]
            ' centred on 20 becomes X[15|25].
            DX = (Me.Breite / 2.0)
            dY = (Me.Hoehe / 2.0)
            _MinX = (X - DX)
            _MaxX = (X + DX)
            _MinY = (Y - dY)
            _MaxY = (Y + dY)
        End If
    End Sub

    ''' <summary>
    ''' Liefert die Schnittmenge dieser Ausdehnung mit einer anderen.
    ''' </summary>
    ''' <param name="Andere">Die andere Ausdehnung</param>
    ''' <returns>Die Schnittmenge oder eine leere Ausdehnung, wenn keine
    ''' Schnittmenge vorhanden ist.</returns>
    Public Function Schnitt(ByVal Andere As Ausdehnung) As Ausdehnung
        ' Nothing or empty input also yields an empty result. Extents that only touch give a
        ' zero-width or zero-height result: X[0|10] and X[10|20] give X[10|10].
        If Not Me.Schneidet(Andere) Then
            Return New Ausdehnung()
        Else
            Return New Ausdehnung(System.Math.Max(_MinX, Andere.MinX), System.Math.Max(_MinY, Andere.MinY), System.Math.Min(_MaxX, Andere.MaxX), System.Math.Min(_MaxY, Andere.MaxY))
        End If
    End Function

    ''' <summary>
    ''' Erstellt ein Kopie dieser Ausdehnung.
    ''' </summary>
    ''' <returns>Die Kopie</returns>
    Public Function Kopie() As Ausdehnung
        ' Returns a separate instance, so later changes to either one do not affect the other.
        Return New Ausdehnung(_MinX, _MinY, _MaxX, _MaxY)
    End Function

    ''' <summary>
    ''' Konvertiert diese Ausdehnung in einen Umschlag.
    ''' </summary>
    ''' <returns>Der Umschlag</returns>
    Public Function AlsEnvelope() As Envelope
        If Me.IstLeer() Then
            ' An empty extent becomes a null Envelope rather than one with NaN bounds.
            Return New Envelope()
        Else
            ' Envelope takes x1, x2, y1, y2, hence the MinX, MaxX, MinY, MaxY order.
            Return New Envelope(_MinX, _MaxX, _MinY, _MaxY)
        End If
    End Function

    ''' <summary>
    ''' Erstellt ein Instanz aus einem Umschlag.
    ''' </summary>
    ''' <param name="Umschlag">Der Umschlag</param>
    ''' <returns>Die Ausdehnung</returns>
    Public Shared Function AusEnvelope(ByVal Umschlag As Envelope) As Ausdehnung
        Return New Ausdehnung(Umschlag)
    End Function

    ''' <summary>
    ''' Liefert eine Zeichenkettendarstellung dieser Ausdehnung.
    ''' </summary>
    ''' <returns>Zeichenkette</returns>
    Public Overrides Function ToString() As String
        ' The invariant culture keeps the decimal point whatever the locale, for example
        ' "X[0.5|10], Y[2|8]".
        Return String.Format(System.Globalization.CultureInfo.InvariantCulture, "X[{0}|{1}], Y[{2}|{3}]", _MinX, _MaxX, _MinY, _MaxY)
    End Function

    ''' <summary>
    ''' Vergleicht dieses Objekt mit einem anderen.
    ''' </summary>
    ''' <param name="obj">Das andere Objekt</param>
    ''' <returns>True bei Gleichheit, False sonst.</returns>
    Public Overrides Function Equals(obj As Object) As Boolean
        Dim Anderer As Ausdehnung
        Anderer = TryCast(obj, Ausdehnung)
        If Anderer Is Nothing Then
            Return False
        Else
            ' Double.Equals treats NaN as equal to NaN, so two all-NaN extents compare equal; the
            ' = operator would not.
            Return (_MinX.Equals(Anderer.MinX) _
                        AndAlso _MinY.Equals(Anderer.MinY) _
                        AndAlso _MaxX.Equals(Anderer.MaxX) _
                        AndAlso _MaxY.Equals(Anderer.MaxY))
        End If
    End Function

    ''' <summary>
    ''' Liefert einen Hashcode für dieses Objekt.
    ''' </summary>
    ''' <returns>Hashcode</returns>
    Public Overrides Function GetHashCode() As Integer
        ' Equal extents hash equally. The bounds are mutable, so an instance must not change while
        ' it is used as a hash key. Swapped values hash alike, for example MinX and MinY
        ' exchanged.
        Return (_MinX.GetHashCode() Xor _MinY.GetHashCode() _
                    Xor _MaxX.GetHashCode() Xor _MaxY.GetHashCode())
    End Function

End Class
