' Parses free-text grid-cell references into udtMattfeldItem values, and adds two helpers: a
' feature's position within its set, and a text key for a coordinate pair. A reference is a main
' column letter, a Roman row numeral, and optionally a sub-column a–d with a sub-row 1–4.
' GetMattfeldItems first rewrites multi-letter numerals as single marker letters. It then scans
' the text one character at a time, collecting the parts of the current cell. Whenever a new
' column letter appears, and once more at the end, it hands the collected parts to
' GetMattfeldItem, which turns them into indices and a display Value.
Partial Public Class clsFunctions

#Region "Umgang WGS84_X, WGS84_Y Mattfeld"

	Public Function GetMattfeldItems(ByVal InputText As String) As List(Of udtMattfeldItem)

		Dim result As New List(Of udtMattfeldItem) '= "U3d Z" jedes Item einzeln

		InputText = InputText.Replace(" ", "").Trim

		If InputText.Length=0 Then Return result

		' den Input von römischen X-Wert ins Arabische umwandeln
		Dim NewInput As String = InputText  '"U3d Z"
		If NewInput.ToLower.StartsWith("i") Then NewInput = "J" & NewInput.Substring(1) '"J3d Z"
		' Longer numerals are replaced first so their pieces are not consumed by shorter patterns.
		' For example, replacing "III" before "VIII" would turn "VIII" into "VP" instead of "U".
		NewInput = NewInput.Replace("VIII", "U")
		NewInput = NewInput.Replace("XII", "Y")
		NewInput = NewInput.Replace("III", "P")
		NewInput = NewInput.Replace("VII", "T")
		NewInput = NewInput.Replace("XI", "W")
		NewInput = NewInput.Replace("IX", "R")
		NewInput = NewInput.Replace("II", "O")
		NewInput = NewInput.Replace("VI", "S")
		NewInput = NewInput.Replace("IV", "Q")

		NewInput = NewInput.Replace("VIII".ToLower, "U")
		NewInput = NewInput.Replace("XII".ToLower, "Y")
		NewInput = NewInput.Replace("III".ToLower, "P")
		NewInput = NewInput.Replace("VII".ToLower, "T")
		NewInput = NewInput.Replace("XI".ToLower, "W")
		NewInput = NewInput.Replace("IX".ToLower, "R")
		NewInput = NewInput.Replace("II".ToLower, "O")
		NewInput = NewInput.Replace("VI".ToLower, "S")
		NewInput = NewInput.Replace("IV".ToLower, "Q")


		Dim TextItem_Spalte_Main As String = ""
		Dim TextItem_Zeile_Main As String = ""
		Dim TextItem_Spalte_Child As String = ""
		Dim TextItem_Zeile_Child As String = ""

		' Example "kIIlIII": the replacements give "kOlP". K starts a cell and O sets row II. Then
		' l (uppercased to L) flushes "K II" and starts column L. P sets row III, and the final
		' flush after the loop adds "L III", giving two items.
		Do Until NewInput.Trim="" '= "J3d Z", "JOd Z", "JOzd Z", "Jz Oz", "z ByC z", "1s2 3t4", "3ars 4bqt", "2key5rz", "xiii", "RB"
			Dim curChar As String = NewInput.Substring(0, 1) '"J", "O", "z ", "1", "3", "2", "3", "2", "x", "R" 
			NewInput = NewInput.Substring(1) '= "3d Z", "Od Z", "zd Z", "z Oz", " ByC z", "s2 3t4", "ars 4bqt", "key5rz", "iii", "B"

			Select Case curChar
				Case "e", "f", "g", "h", "i", "j", "k", "l", "m", "v", "x"
					curChar = curChar.ToUpper
			End Select

			Select Case curChar
				Case "1", "2", "3", "4"
					' A sub-row digit is only kept once a sub-column exists; otherwise it is
					' ignored.
					If TextItem_Spalte_Child <> "" Then
						TextItem_Zeile_Child = curChar
					End If
				Case "a", "b", "c", "d"
					' A lowercase a–d becomes the main column only when no column is pending;
					' after that it sets, or overwrites, the sub-column.
					If TextItem_Spalte_Main = "" Then
						TextItem_Spalte_Main = curChar.ToUpper '"A", "K"
					Else
						TextItem_Spalte_Child = curChar '"B"
					End If
				Case "A", "B", "C", "D", "E", "F", "G", "H", "J", "K", "L", "M"
					' A new column letter closes the pending cell. On the first column letter
					' nothing is pending, so that flush is invalid and dropped.
					Dim oZelle As udtMattfeldItem 'ex "kC" oder "ByC f"
					oZelle = Me.GetMattfeldItem(TextItem_Spalte_Main, TextItem_Zeile_Main, TextItem_Spalte_Child, TextItem_Zeile_Child)
					If oZelle.IsValid Then result.Add(oZelle)

					TextItem_Spalte_Main = curChar
					TextItem_Zeile_Main = ""
					TextItem_Spalte_Child = ""
					TextItem_Zeile_Child = ""
				Case "O"
					TextItem_Zeile_Main = "II"
				Case "P"
					TextItem_Zeile_Main = "III"
				Case "Q"
					TextItem_Zeile_Main = "IV"
				Case "S"
					TextItem_Zeile_Main = "VI"
				Case "T"
					TextItem_Zeile_Main = "VII"
				Case "U"
					TextItem_Zeile_Main = "VIII"
				Case "R"
					TextItem_Zeile_Main = "IX"
				Case "W"
					TextItem_Zeile_Main = "XI"
				Case "Y"
					TextItem_Zeile_Main = "XII"
				Case "X"
					TextItem_Zeile_Main = "X"
				Case "I"
					TextItem_Zeile_Main = "I"
				Case "V"
					TextItem_Zeile_Main = "V"
			End Select
		Loop

		' The loop only emits a cell when the next column letter arrives, so the last pending cell
		' must be flushed here.
		Dim oLetzteZelle As udtMattfeldItem 'ex "kC" oder "ByC f"
		oLetzteZelle = Me.GetMattfeldItem(TextItem_Spalte_Main, TextItem_Zeile_Main, TextItem_Spalte_Child, TextItem_Zeile_Child)
		If oLetzteZelle.IsValid Then result.Add(oLetzteZelle)

		Return result
	End Function

	'Ex "k4b"
	Private Function GetMattfeldItem(ByVal TextItem_Spalte_Main As String, ByVal TextItem_Zeile_Main As String, ByVal TextItem_Spalte_Child As String, ByVal TextItem_Zeile_Child As String) As udtMattfeldItem

		' Every index starts at -1 so that unrecognised parts remain distinguishable. IsValid
		' stays False unless both a main column and a row are found.
		Dim result As New udtMattfeldItem
		result.IndexSpalte = -1
		result.IndexZeile = -1
		result.IndexSpalteChild = -1
		result.IndexZeileChild = -1
		result.IsValid = False

		' A missing column or row returns an invalid item whose Value was never set.
		If TextItem_Spalte_Main.Trim = "" Then Return result
		If TextItem_Zeile_Main.Trim = "" Then Return result

		Select Case TextItem_Spalte_Main
			Case "A"
				result.IndexSpalte = 0
				result.Value = "A"
			Case "B"
				result.IndexSpalte = 1
				result.Value = "B"
			Case "C"
				result.IndexSpalte = 2
				result.Value = "C"
			Case "D"
				result.IndexSpalte = 3
				result.Value = "D"
			Case "E"
				result.IndexSpalte = 4
				result.Value = "E"
			Case "F"
				result.IndexSpalte = 5
				result.Value = "F"
			Case "G"
				result.IndexSpalte = 6
				result.Value = "G"
			Case "H"
				result.IndexSpalte = 7
				result.Value = "H"
			Case "I"
				result.IndexSpalte = 8
				result.Value = "I"
			Case "J"
				result.IndexSpalte = 8
				result.Value = "I"
			Case "K"
				result.IndexSpalte = 9
				result.Value = "K"
			Case "L"
				result.IndexSpalte = 10
				result.Value = "L"
			Case "M"
				result.IndexSpalte = 11
				result.Value = "M"
		End Select

		Select Case TextItem_Zeile_Main
			Case "I"
				result.IndexZeile = 0
				result.Value &= " I"
			Case "II"
				result.IndexZeile = 1
				result.Value &= " II"
			Case "III"
				result.IndexZeile = 2
				result.Value &= " III"
			Case "IV"
				result.IndexZeile = 3
				result.Value &= " IV"
			Case "V"
				result.IndexZeile = 4
				result.Value &= " V"
			Case "VI"
				result.IndexZeile = 5
				result.Value &= " VI"
			Case "VII"
				result.IndexZeile = 6
				result.Value &= " VII"
			Case "VIII"
				result.IndexZeile = 7
				result.Value &= " VIII"
			Case "IX"
				result.IndexZeile = 8
				result.Value &= " IX"
			Case "X"
				result.IndexZeile = 9
				result.Value &= " X"
			Case "XI"
				result.IndexZeile = 10
				result.Value &= " XI"
			Case "XII"
				result.IndexZeile = 11
				result.Value &= " XII"
		End Select

		' Validity depends only on the main column and row; the sub-cell parts are optional and
		' are appended afterwards. Example ("K","IV","b","3") gives indices 9, 3, 1, 2 and Value
		' "K IV b 3".
		If result.IndexSpalte > -1 And result.IndexZeile > -1 Then result.IsValid = True

		Select Case TextItem_Spalte_Child
			Case "a"
				result.IndexSpalteChild = 0
				result.Value &= " a"
			Case "b"
				result.IndexSpalteChild = 1
				result.Value &= " b"
			Case "c"
				result.IndexSpalteChild = 2
				result.Value &= " c"
			Case "d"
				result.IndexSpalteChild = 3
				result.Value &= " d"
		End Select

		Select Case TextItem_Zeile_Child
			Case "1"
				result.IndexZeileChild = 0
				result.Value &= " 1"
			Case "2"
				result.IndexZeileChild = 1
				result.Value &= " 2"
			Case "3"
				result.IndexZeileChild = 2
				result.Value &= " 3"
			Case "4"
				result.IndexZeileChild = 3
				result.Value &= " 4"
		End Select

		Return result
	End Function

#End Region

	Public Function GetFID(ByVal oFeatureSet As Vektorsatz, ByVal oFeature As Vektorobjekt) As Integer
		' A missing set or feature yields -1; otherwise the result is the feature's position in
		' the set's Objekte list.
		If oFeatureSet Is Nothing Then Return -1
		If oFeature Is Nothing Then Return -1

		Return oFeatureSet.Objekte.IndexOf(oFeature)
	End Function

	''' <summary>Ein Koordinatenwert kann in der Datenbank nur anhand des Textes abgefragt/gesucht werden.</summary>
	Public Function GetKoordinatesKey(ByVal xWGS84 As Double, ByVal yWGS84 As Double) As String
		' Invariant culture guarantees a dot as the decimal separator regardless of system locale,
		' and five decimals are always written. For example, (8.5, 47.123456) gives
		' "8.50000_47.12346", so coordinates differing only beyond the fifth decimal share a key.
		Return xWGS84.ToString("0.00000", System.Globalization.CultureInfo.InvariantCulture) & "_" & yWGS84.ToString("0.00000", System.Globalization.CultureInfo.InvariantCulture)
	End Function

End Class
