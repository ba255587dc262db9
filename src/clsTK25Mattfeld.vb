' Splits one TK25 map sheet into a grid of Mattfeld cells and their sub-cells, and returns each
' cell as a named raster item with four corner coordinates. Whenever TK25 changes, CalculateData
' looks up the sheet and fills two things: one vertical step, and a table of 49 horizontal steps,
' one for each fine row boundary. GetMattfeldItem then builds corners from these fields alone. A
' cell spans four fine rows and four fine columns, and a sub-cell spans one of each.
Imports NORNERIO.Standard.Components.clsGlobalFunctions
Imports NORNERIO.Standard.GIS.clsCoordinateSystems
Public Class clsTK25Mattfeld

    ''' <summary>
    ''' Created on first use; every sheet lookup and distance calculation goes through this helper.
    ''' </summary>
    Private _Func As clsFunctions = Nothing
    Private ReadOnly Property Func As clsFunctions
        Get
            If _Func Is Nothing Then
                _Func = New clsFunctions
            End If
            Return _Func
        End Get
    End Property


    Private _TK25 As Integer
    Public Property TK25 As Integer
        Get
            Return _TK25
        End Get
        Set
            ' Only a changed value triggers a recalculation. Assigning the current value,
            ' including 0 on an instance made with New(), leaves the tables as they are.
            If Not Value = _TK25 Then
                _TK25 = Value
                CalculateData()
            End If
        End Set
    End Property

    Private _DeltaGrad_Rechts As New Dictionary(Of Integer, Double)
    Private _DeltaGrad_Hoch As Double
    Private _xMin As Double
    Private _yMin As Double
    Private _xMax As Double
    Private _yMax As Double

    Public Sub New(TK25 As Integer)
        _TK25 = TK25
        CalculateData()
    End Sub
    ''' <summary>
    ''' Leaves the step table empty until TK25 is assigned a different value.
    ''' </summary>
    Public Sub New()

    End Sub

    Private Sub CalculateData()
        ' Clearing first is required because Add throws when a key already exists, which happens
        ' on every recalculation.
        _DeltaGrad_Rechts.Clear()
        _DeltaGrad_Hoch = 0
        Dim TK25Item = Func.GetTK25Item(_TK25)
        ' Without a sheet or its polygon the step table stays empty, so every GetMattfeldItem
        ' call returns Nothing.
        If Not TK25Item Is Nothing AndAlso Not TK25Item.Polygon Is Nothing Then
            _xMin = TK25Item.X1
            _yMin = TK25Item.Y4
            _xMax = TK25Item.X2
            _yMax = TK25Item.Y1

            Dim Distance As Double
            Distance = Func.GetLengthFromWGS84(TK25Item.X1, TK25Item.Y1, TK25Item.X4, TK25Item.Y4)
            ' Divides one tenth of a degree by the length of the left edge, from X1,Y1 to X4,Y4,
            ' and multiplies by 250. Each fine row therefore covers 250 units of the distance that
            ' GetLengthFromWGS84 returns.
            _DeltaGrad_Hoch = (1 / 10) / Distance * 250 '250 Meter

            ' Keys 0 to 48 cover every row boundary that GetMattfeldItem can request.
            For i As Integer = 0 To 48
                'Verbinung X1-X2 in aktuellen Höhen ermitteln und einen Winkel für 1/6° daraus bestimmen
                Dim Winkel As Double
                Distance = Func.GetLengthFromWGS84(TK25Item.X1, TK25Item.Y1 - i * _DeltaGrad_Hoch, TK25Item.X2, TK25Item.Y2 - i * _DeltaGrad_Hoch)
                ' Divides one sixth of a degree by the top edge length measured at this row's
                ' height. The horizontal step therefore follows the edge length at each height
                ' rather than staying constant.
                Winkel = (1 / 6) / Distance * 250
                _DeltaGrad_Rechts.Add(i, Winkel)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Gibt die Koordinaten des Mattfeldpolygon zurück.
    ''' </summary>
    ''' <param name="IndexZeile">Von 0 bis 8</param>
    ''' <param name="IndexSpalte">Von 0 bis 11</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMattfeldItem(IndexZeile As Integer, IndexSpalte As Integer, Optional IndexZeileChild As Integer = -1, Optional IndexSpalteChild As Integer = -1) As clsRasterItem
        Try
            Dim sName As String = ""

            ' Column letters start at A and skip I: column 7 gives H, and column 8 gives J.
            If IndexSpalte >= 8 Then
                sName = CStr(Chr(65 + IndexSpalte + 1)) & " " & NumToRoman(IndexZeile + 1)
            Else
                sName = CStr(Chr(65 + IndexSpalte)) & " " & NumToRoman(IndexZeile + 1)
            End If

            ' Both child indexes must be set. A value outside 0 to 3 adds no letter or digit to
            ' the name, but it still shifts the coordinates.
            If IndexSpalteChild > -1 And IndexZeileChild > -1 Then
                Select Case IndexSpalteChild
                    Case 0
                        sName = sName & " a"
                    Case 1
                        sName = sName & " b"
                    Case 2
                        sName = sName & " c"
                    Case 3
                        sName = sName & " d"
                End Select
                Select Case IndexZeileChild
                    Case 0
                        sName = sName & " 1"
                    Case 1
                        sName = sName & " 2"
                    Case 2
                        sName = sName & " 3"
                    Case 3
                        sName = sName & " 4"
                End Select
            End If
            Dim pOut As New clsRasterItem
            With pOut
                .PROJ4 = Proj4_TK25
                .Name = CStr(_TK25) & ": " & sName
                .RasterSystemGUID = "EF811C56-BFC6-4D4F-AE79-288B91A550AD"
                .RasterSystemName = "TK 25 Mattfeld Deutschland"
                .Value = CStr(_TK25) & ": " & sName

                Dim pIndexSpalte As Integer
                Dim pIndexZeile As Integer
                ' Fine indexes are parent*4 + child. X1 and X2 use the step of the top fine row,
                ' while X3 and X4 use the step of the bottom row. Example: IndexZeile 2,
                ' IndexSpalte 3, child row 1, child column 2 gives fine row 9 and column 14. Then
                ' X1 = _xMin + 14 * step(9), X3 uses column 15 with step(10), and Y1 = _yMax - 9 *
                ' _DeltaGrad_Hoch.
                If IndexSpalteChild > -1 And IndexZeileChild > -1 Then
                    pIndexSpalte = IndexSpalte * 4 + IndexSpalteChild
                    pIndexZeile = IndexZeile * 4 + IndexZeileChild
                    .X1 = _xMin + pIndexSpalte * _DeltaGrad_Rechts.Item(pIndexZeile)
                    pIndexSpalte = IndexSpalte * 4 + IndexSpalteChild + 1
                    pIndexZeile = IndexZeile * 4 + IndexZeileChild
                    .X2 = _xMin + pIndexSpalte * _DeltaGrad_Rechts.Item(pIndexZeile)
                    pIndexSpalte = IndexSpalte * 4 + IndexSpalteChild + 1
                    pIndexZeile = IndexZeile * 4 + IndexZeileChild + 1
                    .X3 = _xMin + pIndexSpalte * _DeltaGrad_Rechts.Item(pIndexZeile)
                    pIndexSpalte = IndexSpalte * 4 + IndexSpalteChild
                    pIndexZeile = IndexZeile * 4 + IndexZeileChild + 1
                    .X4 = _xMin + pIndexSpalte * _DeltaGrad_Rechts.Item(pIndexZeile)
                    pIndexZeile = IndexZeile * 4 + IndexZeileChild
                    .Y1 = _yMax - pIndexZeile * _DeltaGrad_Hoch
                    pIndexZeile = IndexZeile * 4 + IndexZeileChild
                    .Y2 = _yMax - pIndexZeile * _DeltaGrad_Hoch
                    pIndexZeile = IndexZeile * 4 + IndexZeileChild + 1
                    .Y3 = _yMax - pIndexZeile * _DeltaGrad_Hoch
                    pIndexZeile = IndexZeile * 4 + IndexZeileChild + 1
                    .Y4 = _yMax - pIndexZeile * _DeltaGrad_Hoch
                Else
                    ' A whole cell spans four fine rows and columns; for example, IndexZeile 2
                    ' covers rows 8 to 12. IndexZeile can therefore reach 11 before key 48 is
                    ' exceeded.
                    pIndexSpalte = IndexSpalte * 4
                    pIndexZeile = IndexZeile * 4
                    .X1 = _xMin + pIndexSpalte * _DeltaGrad_Rechts.Item(pIndexZeile)
                    pIndexSpalte = IndexSpalte * 4 + 4
                    pIndexZeile = IndexZeile * 4
                    .X2 = _xMin + pIndexSpalte * _DeltaGrad_Rechts.Item(pIndexZeile)
                    pIndexSpalte = IndexSpalte * 4 + 4
                    pIndexZeile = IndexZeile * 4 + 4
                    .X3 = _xMin + pIndexSpalte * _DeltaGrad_Rechts.Item(pIndexZeile)
                    pIndexSpalte = IndexSpalte * 4
                    pIndexZeile = IndexZeile * 4 + 4
                    .X4 = _xMin + pIndexSpalte * _DeltaGrad_Rechts.Item(pIndexZeile)
                    pIndexZeile = IndexZeile * 4
                    .Y1 = _yMax - pIndexZeile * _DeltaGrad_Hoch
                    pIndexZeile = IndexZeile * 4
                    .Y2 = _yMax - pIndexZeile * _DeltaGrad_Hoch
                    pIndexZeile = IndexZeile * 4 + 4
                    .Y3 = _yMax - pIndexZeile * _DeltaGrad_Hoch
                    pIndexZeile = IndexZeile * 4 + 4
                    .Y4 = _yMax - pIndexZeile * _DeltaGrad_Hoch
                End If

                ' Only the right corners (X2, X3) and the bottom corners (Y3, Y4) are clamped.
                ' This cuts cells that reach past the sheet's right or lower bound.
                If .X2 > _xMax Then .X2 = _xMax
                If .X3 > _xMax Then .X3 = _xMax
                If .Y3 < _yMin Then .Y3 = _yMin
                If .Y4 < _yMin Then .Y4 = _yMin
            End With
            Return pOut
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class
