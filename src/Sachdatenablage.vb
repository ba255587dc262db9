' Converts between dBase-style attribute files and DataTables and saves vector data sets as
' shapefiles. Sachdatendatei.Lies reads a 32-byte header, a list of 32-byte field descriptors and
' fixed-width records. It builds one Sachfeld column per descriptor and turns each raw value into
' a typed cell through DeuteWert. Schreibe does the reverse: FelderVon derives the fields,
' FormeWert renders each cell to its fixed width, and the header is written with
' Schreibzeichensatz. Shapeablage saves a Vektorsatz, optionally shrinking text widths first, then
' writes a .prj file.
Imports System.IO
Imports System.Text

Friend Class Sachdatendatei

    ''' <summary>
    ''' Written to header byte 0 as the file version.
    ''' </summary>
    Const cVersion As Byte = 3
    ''' <summary>
    ''' Written to header byte 29. ZeichensatzZuKennung maps 89 to code page 1252, so a written file
    ''' reads back with the same encoding Schreibe used.
    ''' </summary>
    Const cZeichensatzKennung As Byte = 89
    Const cFeldlistenEnde As Byte = 13
    ''' <summary>
    ''' The record flag byte for a live record. Schreibe also uses it to prefill whole records, so
    ''' empty cells and short text end up padded with spaces.
    ''' </summary>
    Const cSatzGueltig As Byte = 32
    Const cSatzGeloescht As Byte = 42
    Const cEndmarke As Byte = 26
    ''' <summary>
    ''' The fixed header is 32 bytes and each field descriptor is 32 bytes. The first 11 bytes of a
    ''' descriptor hold the zero-terminated name, and byte 11 holds the type letter.
    ''' </summary>
    Const cKopfLaenge As Integer = 32
    Const cFeldLaenge As Integer = 32
    Const cNameLaenge As Integer = 11

    ''' <summary>
    ''' Maps the header's encoding byte to a code page; unknown bytes fall back to 1252.
    ''' </summary>
    Friend Shared Function ZeichensatzZuKennung(Kennung As Byte) As System.Text.Encoding
        Dim CodePage As Integer
        Select Case Kennung
            Case 1, 8, 11, 13, 14, 31, 102, 105
                CodePage = 437
            Case 2, 9, 10, 15, 100, 103, 107
                CodePage = 850
            Case 3, 87, 88, 89
                CodePage = 1252
            Case 4
                CodePage = 10000
            Case 101
                CodePage = 866
            Case 106
                CodePage = 737
            Case 120, 121
                CodePage = 950
            Case 122, 123
                CodePage = 936
            Case 124
                CodePage = 932
            Case 125
                CodePage = 1255
            Case 126
                CodePage = 1256
            Case 135
                CodePage = 852
            Case 136
                CodePage = 857
            Case 200
                CodePage = 1250
            Case 201
                CodePage = 1251
            Case 202
                CodePage = 1254
            Case 203
                CodePage = 1253
            Case Else
                CodePage = 1252
        End Select
        ' If the runtime cannot provide the chosen code page, GetEncoding throws and 1252 is used
        ' instead, so the reader always gets some encoding.
        Try
            Return System.Text.Encoding.GetEncoding(CodePage)
        Catch
            Return System.Text.Encoding.GetEncoding(1252)
        End Try
    End Function

    ''' <summary>
    ''' A new 1252 encoding is returned on each get. It must agree with cZeichensatzKennung, because
    ''' readers of written files decode by that header byte when no .cpg file is present.
    ''' </summary>
    Friend Shared ReadOnly Property Schreibzeichensatz As System.Text.Encoding
        Get
            Return System.Text.Encoding.GetEncoding(1252)
        End Get
    End Property

    ''' <summary>
    ''' Reads the encoding name from the .cpg file beside the given file. Returns Nothing when the
    ''' file is missing, cannot be read, is empty or names no known encoding, and Lies then falls
    ''' back to the header byte.
    ''' </summary>
    Friend Shared Function ZeichensatzAusCpg(Dateiname As String) As System.Text.Encoding

        Dim CpgDateiname As String = System.IO.Path.ChangeExtension(Dateiname, ".cpg")
        If Not System.IO.File.Exists(CpgDateiname) Then Return Nothing

        Dim Inhalt As String
        Try
            Inhalt = System.IO.File.ReadAllText(CpgDateiname).Trim().ToUpperInvariant()
        Catch ex As IO.IOException
            Return Nothing
        Catch ex As UnauthorizedAccessException
            Return Nothing
        End Try

        ' Trim and ToUpperInvariant have already run, so comparisons below are case-insensitive
        ' and whitespace-free.
        If Inhalt = "" Then Return Nothing

        'UTF-8 häufigster Fall
        If Inhalt = "UTF8" OrElse Inhalt = "UTF-8" OrElse Inhalt = "65001" Then
            Return New System.Text.UTF8Encoding(False)
        End If

        'Zahlen aus Codepage-Namen extrahieren wie "CP1252", "1252", "ISO-8859-1" → "88591"
        Dim Zahl As New System.Text.StringBuilder
        For Each c As Char In Inhalt
            If Char.IsDigit(c) Then Zahl.Append(c)
        Next
        Dim ZahlText As String = Zahl.ToString()

        ' ISO and LATIN names are looked up by name, so their digits are never used as a code
        ' page. For other names, "CP1252" yields the digits 1252 and GetEncoding(1252).
        Try
            If Inhalt.StartsWith("ISO") OrElse Inhalt.StartsWith("LATIN") Then
                Return System.Text.Encoding.GetEncoding(Inhalt)
            ElseIf ZahlText <> "" Then
                Try
                    ' CInt can overflow on a very long digit run; that OverflowException is not
                    ' caught here or below.
                    Return System.Text.Encoding.GetEncoding(CInt(ZahlText))
                Catch ex As Exception When TypeOf ex Is System.ArgumentException OrElse TypeOf ex Is System.NotSupportedException
                    ' Names such as "UTF-16" or "KOI8-R" hold digits that are no code page.
                    Return System.Text.Encoding.GetEncoding(Inhalt)
                End Try
            Else
                Return System.Text.Encoding.GetEncoding(Inhalt)
            End If
        Catch ex As System.ArgumentException
            Return Nothing
        Catch ex As System.NotSupportedException
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns one row per record up to the header's count, including records flagged deleted, so
    ''' row indexes match record positions.
    ''' </summary>
    Friend Shared Function Lies(Dateiname As String) As DataTable

        Dim Tabelle As New DataTable

        Using DateiStrom As New FileStream(Dateiname, FileMode.Open, FileAccess.Read, FileShare.Read)
            Using Leser As New BinaryReader(DateiStrom)

                'Dateikopf lesen
                Dim DbfDateikopfData() As Byte = Leser.ReadBytes(cKopfLaenge)
                ' A file shorter than the fixed header cannot be parsed at all, so this is the
                ' only case that throws rather than stopping early.
                If DbfDateikopfData.Length < cKopfLaenge Then Throw New System.IO.IOException("Die Sachdatendatei ist zu kurz: " & Dateiname)
                ' Offsets in the header: 4 holds the record count as Int32, 8 the header length
                ' and 10 the record length, both UInt16, all little-endian on usual platforms.
                Dim DbfAnzahlSaetze As Integer = System.BitConverter.ToInt32(DbfDateikopfData, 4)
                Dim DbfKopfLaenge As Integer = System.BitConverter.ToUInt16(DbfDateikopfData, 8)
                Dim DbfSatzLaenge As Integer = System.BitConverter.ToUInt16(DbfDateikopfData, 10)
                Dim Zeichensatz As System.Text.Encoding
                ' A .cpg file beside the table takes precedence over header byte 29.
                Dim CpgZeichensatz As System.Text.Encoding = ZeichensatzAusCpg(Dateiname)
                If CpgZeichensatz IsNot Nothing Then
                    Zeichensatz = CpgZeichensatz
                Else
                    Zeichensatz = ZeichensatzZuKennung(DbfDateikopfData(29))
                End If

                'Feldliste lesen
                Dim DbfAnzahlFelder As Integer = (DbfKopfLaenge - cKopfLaenge - 1) \ cFeldLaenge
                If DbfAnzahlFelder < 0 Then DbfAnzahlFelder = 0
                Dim Felder As New List(Of GIS.Sachfeld)
                For Feld As Integer = 0 To DbfAnzahlFelder - 1
                    Dim FeldDaten() As Byte = Leser.ReadBytes(cFeldLaenge)
                    ' A truncated descriptor ends the field list; fields read so far are kept.
                    If FeldDaten.Length < cFeldLaenge Then Exit For
                    Dim Nullposition As Integer = 0
                    ' The name ends at the first zero byte or after 11 bytes, whichever comes
                    ' first.
                    While Nullposition < cNameLaenge AndAlso FeldDaten(Nullposition) <> 0 : Nullposition += 1 : End While
                    Dim Name As String = Zeichensatz.GetString(FeldDaten, 0, Nullposition).Trim()
                    ' Blank names get a positional name such as FELD3, so DataTable.Columns.Add
                    ' receives a non-empty name. Duplicate names still make Add throw.
                    If Name = "" Then Name = "FELD" & (Feld + 1).ToString()
                    ' Byte 11 is the type letter, byte 16 the width and byte 17 the decimal count.
                    ' AusTypzeichen decides the column's .NET type from these.
                    Dim Sachfeld As Sachfeld = GIS.Sachfeld.AusTypzeichen(Name, System.Convert.ToChar(FeldDaten(cNameLaenge)), FeldDaten(16), FeldDaten(17))
                    Felder.Add(Sachfeld)
                    Tabelle.Columns.Add(Sachfeld)
                Next Feld

                'Sätze lesen
                DateiStrom.Seek(DbfKopfLaenge, SeekOrigin.Begin)
                Dim DbfSatz(DbfSatzLaenge - 1) As Byte
                For Satz As Integer = 0 To DbfAnzahlSaetze - 1

                    'Satz lesen
                    If DateiStrom.Read(DbfSatz, 0, DbfSatzLaenge) < DbfSatzLaenge Then Exit For

                    ' Dateiende-Marker erreicht > fertig
                    If DbfSatz(0) = cEndmarke Then Exit For

                    'Datenzeile
                    Dim Zeile As DataRow = Tabelle.NewRow()
                    Dim WertOffset As Integer = 1 ' byte 0 is the delete flag
                    For Feld As Integer = 0 To Felder.Count - 1
                        Dim Sachfeld As Sachfeld = Felder(Feld)
                        Dim FeldLaenge As Integer = Sachfeld.Laenge
                        ' A field that would run past the record length is not read. It and all
                        ' later fields keep the new row's default value.
                        If WertOffset + FeldLaenge > DbfSatzLaenge Then Exit For
                        Dim Wert As String = Zeichensatz.GetString(DbfSatz, WertOffset, FeldLaenge)
                        Zeile(Sachfeld.ColumnName) = DeuteWert(Wert, Sachfeld)
                        WertOffset += FeldLaenge
                    Next Feld
                    Tabelle.Rows.Add(Zeile)
                    ' A record flagged as deleted keeps its place, so row i still belongs to geometry i,
                    ' and is marked deleted for the reader to drop.
                    If DbfSatz(0) = cSatzGeloescht Then Zeile.AcceptChanges() : Zeile.Delete()

                Next Satz
            End Using
        End Using

        Return Tabelle

    End Function

    ''' <summary>
    ''' Turns one fixed-width raw field into a cell value. Blank, star-filled or unparsable numbers
    ''' become DBNull. Dates stay as their eight-character text, and logicals become "T", "F" or
    ''' DBNull.
    ''' </summary>
    Private Shared Function DeuteWert(Roh As String, Feld As Sachfeld) As Object

        Select Case Feld.Feldart

            Case clsFunctions.eShapeFieldType.IntegerField

                Dim Zahltext As String = Roh.Trim()
                ' A field filled with '*' is how FormeWert marks a number too wide for its field,
                ' so it reads back as DBNull.
                If Zahltext = "" OrElse Zahltext.Contains("*") Then Return DBNull.Value
                Dim Ganzzahl As Integer
                If Integer.TryParse(Zahltext, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, Ganzzahl) Then
                    Return Ganzzahl
                Else
                    Return DBNull.Value
                End If

            Case clsFunctions.eShapeFieldType.DoubleField

                Dim Zahltext As String = Roh.Trim()
                If Zahltext = "" OrElse Zahltext.Contains("*") Then Return DBNull.Value
                Dim Fliesskommazahl As Double
                If Double.TryParse(Zahltext, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, Fliesskommazahl) Then
                    Return Fliesskommazahl
                Else
                    Return DBNull.Value
                End If

            Case Else
                Select Case Feld.Typzeichen

                    Case "D"c
                        Dim Datum As String = Roh.Trim()
                        ' An all-zero date such as "00000000" counts as no date.
                        If Datum = "" OrElse Datum = New String("0"c, 8) Then Return DBNull.Value
                        Return Datum

                    Case "L"c
                        Dim BooleText As String = Roh.Trim().ToUpperInvariant()
                        ' Logical fields hold "T" or "F" as text, which fits their width and
                        ' is written back as is. Any other letter, such as "?", becomes DBNull.
                        Select Case BooleText
                            Case "T", "Y", "J", "1" : Return "T"
                            Case "F", "N", "0" : Return "F"
                            Case Else : Return DBNull.Value
                        End Select

                    Case Else
                        ' Text is trimmed only at the end, because leading spaces can be part of
                        ' the value while trailing ones are padding.
                        Dim Zeichenkette As String = Roh.TrimEnd()
                        If Zeichenkette = "" Then
                            Return DBNull.Value
                        Else
                            Return Zeichenkette
                        End If

                End Select
        End Select
    End Function

    ''' <summary>
    ''' Overwrites the file. Columns come from FelderVon, and each record is 1 + the sum of field
    ''' widths.
    ''' </summary>
    Friend Shared Sub Schreibe(Tabelle As DataTable, Dateiname As String, Zeitstempel As Date)

        Dim Felder As List(Of Sachfeld) = FelderVon(Tabelle)
        Dim Zeichensatz As System.Text.Encoding = Schreibzeichensatz
        ' For example, 3 fields give 32 + 3 * 32 + 1 = 129 header bytes. Lies reverses this
        ' formula to count fields.
        Dim KopfLaenge As Integer = cKopfLaenge + Felder.Count * cFeldLaenge + 1
        Dim SatzLaenge As Integer = 1
        For Each Feld As Sachfeld In Felder : SatzLaenge += Feld.Laenge : Next

        Using DateiStrom As New FileStream(Dateiname, FileMode.Create, FileAccess.Write, FileShare.None)
            Using Schreiber As New BinaryWriter(DateiStrom)

                'Dateikopf
                Dim DbfDateikopfData(cKopfLaenge - 1) As Byte
                DbfDateikopfData(0) = cVersion
                DbfDateikopfData(1) = CByte(Zeitstempel.Year - 1900)
                DbfDateikopfData(2) = CByte(Zeitstempel.Month)
                DbfDateikopfData(3) = CByte(Zeitstempel.Day)
                ' The count includes every row in Rows. A row in the Deleted state would still be
                ' counted, and it makes FormeWert's indexer throw.
                Array.Copy(BitConverter.GetBytes(Tabelle.Rows.Count), 0, DbfDateikopfData, 4, 4)
                Array.Copy(BitConverter.GetBytes(CUShort(KopfLaenge)), 0, DbfDateikopfData, 8, 2)
                Array.Copy(BitConverter.GetBytes(CUShort(SatzLaenge)), 0, DbfDateikopfData, 10, 2)
                DbfDateikopfData(29) = cZeichensatzKennung
                Schreiber.Write(DbfDateikopfData)

                'Feldliste
                Dim Namen As New List(Of String)
                For Each Feld As Sachfeld In Felder
                    Dim FeldDaten(cFeldLaenge - 1) As Byte
                    Dim NameBytes() As Byte = Zeichensatz.GetBytes(Feld.ColumnName)
                    ' At most 10 name bytes are kept, leaving byte 10 as the zero terminator Lies
                    ' looks for.
                    Dim NameLaenge As Integer = Math.Min(NameBytes.Length, 10)
                    ' A cut name that an earlier field already has ends in "_2", "_3" and so on.
                    Dim Nummer As Integer = 1
                    While Namen.Contains(Zeichensatz.GetString(NameBytes, 0, NameLaenge))
                        Nummer += 1
                        ' The suffix shortens the base so name plus "_N" stays within 9 + 1
                        ' characters. For example, a second "LANGERNAME" becomes "LANGERNA" & "_2"
                        ' = "LANGERNA_2", and a tenth becomes "LANGERN_10".
                        NameBytes = Zeichensatz.GetBytes(Zeichensatz.GetString(NameBytes, 0, Math.Min(NameLaenge, 9 - Nummer.ToString().Length)) & "_" & Nummer)
                        NameLaenge = NameBytes.Length
                    End While
                    Namen.Add(Zeichensatz.GetString(NameBytes, 0, NameLaenge))
                    Array.Copy(NameBytes, 0, FeldDaten, 0, NameLaenge)
                    ' Typzeichen keeps D and L letters read from a file. Other fields get C for
                    ' text or N for numbers.
                    FeldDaten(cNameLaenge) = CByte(Asc(Feld.Typzeichen))
                    FeldDaten(16) = Feld.Laenge
                    FeldDaten(17) = Feld.Nachkommastellen
                    Schreiber.Write(FeldDaten)
                Next Feld
                ' Terminator byte after the descriptors; the header length computed above counts
                ' it.
                Schreiber.Write(cFeldlistenEnde)

                'Sätze
                Dim Puffer(SatzLaenge - 1) As Byte
                For Each Zeile As DataRow In Tabelle.Rows
                    'Satzkennung
                    For i As Integer = 0 To SatzLaenge - 1 : Puffer(i) = cSatzGueltig : Next i
                    Dim Position As Integer = 1
                    For Each Feld As Sachfeld In Felder
                        Dim Breite As Integer = Feld.Laenge
                        Dim Wert As String = FormeWert(Zeile, Feld)
                        If Wert <> "" Then
                            Dim WertBytes() As Byte = Zeichensatz.GetBytes(Wert)
                            ' The text is cut to the width in bytes, because FormeWert cut it in
                            ' characters and a multibyte encoding could exceed the width.
                            Dim KopierLaenge As Integer = Math.Min(WertBytes.Length, Breite)
                            Array.Copy(WertBytes, 0, Puffer, Position, KopierLaenge)
                        End If
                        Position += Breite
                    Next Feld
                    Schreiber.Write(Puffer)
                Next Zeile

            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Renders a cell as field text. Missing columns and nulls give "", and numbers are
    ''' right-aligned. A number wider than the field becomes a run of '*', for example 123456 in
    ''' width 5 gives "*****".
    ''' </summary>
    Private Shared Function FormeWert(Zeile As DataRow, Feld As Sachfeld) As String

        Dim Laenge As Integer = Feld.Laenge
        If Zeile Is Nothing Then Return ""
        If Not Zeile.Table.Columns.Contains(Feld.ColumnName) Then Return ""
        If Zeile.IsNull(Feld.ColumnName) Then Return ""
        Dim Wert As Object = Zeile(Feld.ColumnName)
        Dim ci As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
        Select Case Feld.Feldart
            Case clsFunctions.eShapeFieldType.IntegerField
                Dim Ganzzahl As String = System.Convert.ToInt64(Wert, ci).ToString(ci)
                If Ganzzahl.Length > Laenge Then Return New String("*"c, Laenge)
                Return Ganzzahl.PadLeft(Laenge)
            Case clsFunctions.eShapeFieldType.DoubleField
                ' Doubles use the fixed-point format with the field's decimal count. For example,
                ' 3.14159 with 2 decimals in width 8 gives "    3.14".
                Dim Fliesskommazahl As String = System.Convert.ToDouble(Wert, ci).ToString("F" & Feld.Nachkommastellen.ToString(), ci)
                If Fliesskommazahl.Length > Laenge Then Return New String("*"c, Laenge)
                Return Fliesskommazahl.PadLeft(Laenge)
            Case Else
                Dim Wortlaut As String = System.Convert.ToString(Wert, ci)
                If Wortlaut Is Nothing Then Return ""
                ' Text is left-aligned and cut at the width. Schreibe pads the rest with spaces.
                If Wortlaut.Length > Laenge Then Wortlaut = Wortlaut.Substring(0, Laenge)
                Return Wortlaut
        End Select
    End Function

    ''' <summary>
    ''' Columns that are already Sachfeld objects are used as they are; others get a field derived
    ''' from their .NET type. Boolean columns count as integers, and Convert.ToInt64 writes them as
    ''' 0 or 1.
    ''' </summary>
    Friend Shared Function FelderVon(Tabelle As DataTable) As List(Of Sachfeld)
        Dim Liste As New List(Of Sachfeld)
        If Tabelle Is Nothing Then Return Liste
        For Each Spalte As DataColumn In Tabelle.Columns
            Dim Sachfeld As Sachfeld = TryCast(Spalte, Sachfeld)
            If Sachfeld IsNot Nothing Then
                Liste.Add(Sachfeld)
                Continue For
            End If
            Dim Feldart As clsFunctions.eShapeFieldType
            Select Case Type.GetTypeCode(Spalte.DataType)
                Case TypeCode.Boolean, TypeCode.Byte, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64,
                     TypeCode.SByte, TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64
                    Feldart = clsFunctions.eShapeFieldType.IntegerField
                Case TypeCode.Decimal, TypeCode.Double, TypeCode.Single
                    Feldart = clsFunctions.eShapeFieldType.DoubleField
                Case Else
                    Feldart = clsFunctions.eShapeFieldType.StringField
            End Select
            ' A width of 0 makes the Sachfeld constructor choose its default: 20 for numbers, and
            ' 254 for text without a usable MaxLength.
            Dim Laenge As Byte = 0
            If Feldart = clsFunctions.eShapeFieldType.StringField AndAlso Spalte.MaxLength > 0 AndAlso Spalte.MaxLength <= 254 Then
                Laenge = CByte(Spalte.MaxLength)
            End If
            Liste.Add(New Sachfeld(Spalte.ColumnName, Feldart, Laenge, 0))
        Next Spalte
        Return Liste
    End Function

End Class

''' <summary>
''' A DataColumn that also carries the file field's width, decimal count, kind and type letter. For
''' text fields the constructors and the Laenge setter keep MaxLength equal to the width.
''' </summary>
Public Class Sachfeld : Inherits System.Data.DataColumn

    Private _Laenge As Byte = 0
    Private _Nachkommastellen As Byte = 0
    Private _Feldart As clsFunctions.eShapeFieldType = clsFunctions.eShapeFieldType.StringField
    ''' <summary>
    ''' The null character means no letter was read; Typzeichen then derives one from Feldart.
    ''' </summary>
    Private _Typzeichen As Char = Nothing

    Public Sub New()
        MyBase.New()
        Me.DataType = GetType(System.String)
        Me.AllowDBNull = True
        Me._Feldart = clsFunctions.eShapeFieldType.StringField
        Me._Laenge = 254
    End Sub

    ''' <summary>
    ''' Copies name and type from an existing column. Numbers get width 20, and doubles get 6
    ''' decimals; text gets its MaxLength if it is 1 to 254, otherwise 254.
    ''' </summary>
    Public Sub New(Spalte As DataColumn)
        MyBase.New(If(Spalte Is Nothing, "", Spalte.ColumnName))
        If Spalte Is Nothing Then
            Me.DataType = GetType(String)
            Me.AllowDBNull = True
            Me._Feldart = clsFunctions.eShapeFieldType.StringField
            Me._Laenge = 254
            Exit Sub
        End If
        Me.DataType = Spalte.DataType
        Me.AllowDBNull = True
        Select Case Type.GetTypeCode(Spalte.DataType)
            Case TypeCode.Boolean, TypeCode.Byte, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64,
                 TypeCode.SByte, TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64
                Me._Feldart = clsFunctions.eShapeFieldType.IntegerField
                Me._Laenge = 20
            Case TypeCode.Decimal, TypeCode.Double, TypeCode.Single
                Me._Feldart = clsFunctions.eShapeFieldType.DoubleField
                Me._Laenge = 20
                Me._Nachkommastellen = 6
            Case Else
                Me._Feldart = clsFunctions.eShapeFieldType.StringField
                If Spalte.MaxLength > 0 AndAlso Spalte.MaxLength <= 254 Then Me._Laenge = CByte(Spalte.MaxLength) Else Me._Laenge = 254
                ' A date or other column keeps its type, which takes no MaxLength.
                If Me.DataType Is GetType(String) Then Me.MaxLength = Me._Laenge
        End Select
    End Sub

    ''' <summary>
    ''' A width or decimal count of 0 selects the default: 20 for numbers, 254 for text and 6
    ''' decimals for doubles.
    ''' </summary>
    Public Sub New(Name As String, Feldart As clsFunctions.eShapeFieldType, Optional Laenge As Byte = 0, Optional Nachkommastellen As Byte = 0)
        MyBase.New(Name)
        Me._Feldart = Feldart
        Me.AllowDBNull = True
        Select Case Feldart
            Case clsFunctions.eShapeFieldType.IntegerField
                Me.DataType = GetType(Integer)
                Me._Laenge = If(Laenge > 0, Laenge, CByte(20))
                Me._Nachkommastellen = 0
            Case clsFunctions.eShapeFieldType.DoubleField
                Me.DataType = GetType(Double)
                Me._Laenge = If(Laenge > 0, Laenge, CByte(20))
                Me._Nachkommastellen = If(Nachkommastellen > 0, Nachkommastellen, CByte(6))
            Case Else
                Me.DataType = GetType(String)
                Me._Laenge = If(Laenge > 0, Laenge, CByte(254))
                Me._Nachkommastellen = 0
                Me.MaxLength = Me._Laenge
        End Select
    End Sub

    ''' <summary>
    ''' Changing the width of a text field also changes MaxLength, so longer strings are rejected by
    ''' the DataTable.
    ''' </summary>
    Public Property Laenge As Byte
        Get
            Return Me._Laenge
        End Get
        Set
            Me._Laenge = Value
            If Me._Feldart = clsFunctions.eShapeFieldType.StringField Then
                Me.MaxLength = Value
            End If
        End Set
    End Property

    Public Property Nachkommastellen As Byte
        Get
            Return Me._Nachkommastellen
        End Get
        Set
            Me._Nachkommastellen = Value
        End Set
    End Property

    Public ReadOnly Property Feldart As clsFunctions.eShapeFieldType
        Get
            Return Me._Feldart
        End Get
    End Property

    Public ReadOnly Property Typzeichen As Char
        Get
            Return If(Me._Typzeichen <> Nothing, Me._Typzeichen,
                If(Me._Feldart = clsFunctions.eShapeFieldType.StringField, "C"c, "N"c))
        End Get
    End Property

    ''' <summary>
    ''' Builds a field from a descriptor read from a file. D and L fields become text columns but
    ''' keep their letter, so Schreibe writes them back with the same type.
    ''' </summary>
    Public Shared Function AusTypzeichen(Name As String, Typzeichen As Char, Laenge As Byte,
            Nachkommastellen As Byte) As Sachfeld
        Dim Feldart As clsFunctions.eShapeFieldType
        Select Case Char.ToUpperInvariant(Typzeichen)
            Case "C"c, "D"c, "L"c
                Feldart = clsFunctions.eShapeFieldType.StringField
            Case "N"c, "F"c
                ' Widths up to 9 with no decimals always fit an Int32. For example, N with width 9
                ' becomes an integer column, while N with width 10 or with 2 decimals becomes a
                ' double column.
                If Nachkommastellen = 0 AndAlso Laenge <= 9 Then
                    Feldart = clsFunctions.eShapeFieldType.IntegerField
                Else
                    Feldart = clsFunctions.eShapeFieldType.DoubleField
                End If
            Case Else
                Feldart = clsFunctions.eShapeFieldType.StringField
        End Select
        Dim Feld As New Sachfeld(Name, Feldart, Laenge, Nachkommastellen)
        ' Restores the descriptor's values over the constructor's defaults. For example, N width
        ' 12 with 0 decimals would otherwise get 6 decimals and be written back differently.
        Feld._Laenge = Laenge
        Feld._Nachkommastellen = Nachkommastellen
        If Feldart = clsFunctions.eShapeFieldType.StringField Then Feld.MaxLength = Laenge
        Feld._Typzeichen = Char.ToUpperInvariant(Typzeichen)
        Return Feld
    End Function

End Class

Public Class Shapeablage

    'Ruft basierend auf den Einstellungen für Kürzungen etc. alle notwendigen Nachbearbeitungen
    'am Satz auf und spiechert ihn.
    Public Shared Function Schreibe(Satz As Vektorsatz, Dateiname As String, EPSG As Integer,
            Optional FelderKuerzen As Boolean = True) As Boolean

        ' Returns False without writing for a missing data set or a blank file name. Otherwise it
        ' returns whether the .shp file exists afterwards.
        If Satz Is Nothing Then Return False
        If Dateiname Is Nothing OrElse Dateiname.Trim() = "" Then Return False

        ' Shrinks text fields before saving, so the written widths match the data.
        If FelderKuerzen Then KuerzeTextfelder(Satz)

        If NORNERIO.Standard.Components.clsGlobalFunctions.IsOnNetworkDrive(Dateiname) Then
            'Speichern geht schneller auf lokalem Laufwerk;  Verschieben innerhalb gleichen Laufwerks geht schneller als zwischen Netzlaufwerken
            Dim FileFunctions As New NORNERIO.Standard.BaseClasses.clsFileFunctions
            Dim TempPath As String = ""
            Dim TempFilename As String = FileFunctions.GetTempFileName(".shp", TempPath, False)
            If Not TempPath.EndsWith("\") Then TempPath &= "\"
            TempFilename = TempPath & TempFilename
            Satz.SpeichereAls(TempFilename, True)
            If Not System.IO.File.Exists(TempFilename) Then Return False
            ' The target is deleted before the move. If the move then fails, the target is gone
            ' and only the temporary copy remains.
            clsFunctions.DeleteShapeFile(Dateiname)
            If Not clsFunctions.MoveShapeFile(TempFilename, Dateiname) Then Return False
            Satz.Dateiname = Dateiname
        Else
            'Gleich am Ziel speichern
            Satz.SpeichereAls(Dateiname, True)
        End If

        SchreibePRJ(Dateiname, EPSG)
        ' The result does not reflect whether the .prj file was written.
        Return System.IO.File.Exists(System.IO.Path.ChangeExtension(Dateiname, ".shp"))

    End Function

    ''' <summary>
    ''' Writes a .prj only for a positive EPSG code the coordinate system class accepts; any
    ''' exception from it is swallowed.
    ''' </summary>
    Private Shared Sub SchreibePRJ(Dateiname As String, EPSG As Integer)
        If EPSG > 0 Then
            Try
                Dim CS As New clsCoordinateSystem(EPSG)
                If CS.EPSG > 0 Then CS.WritePRJFile(Dateiname)
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sets each text field's width to its longest non-null value, measured in characters. Fields
    ''' with only nulls or empty strings keep their width.
    ''' </summary>
    Public Shared Sub KuerzeTextfelder(Satz As Vektorsatz)
        If Satz IsNot Nothing AndAlso Satz.Sachdaten IsNot Nothing Then
            For Each Feld As Sachfeld In Satz.Felder()
                If Feld.Feldart = clsFunctions.eShapeFieldType.StringField Then
                    Dim MaxLaenge As Integer = 0
                    For Each Zeile As DataRow In Satz.Sachdaten.Rows
                        If Not Zeile.IsNull(Feld.ColumnName) Then
                            Dim Laenge As Integer = System.Convert.ToString(Zeile(Feld.ColumnName)).Length
                            If Laenge > MaxLaenge Then MaxLaenge = Laenge
                            ' Values of 254 or more characters give the largest allowed width, so
                            ' the scan of this field can stop there.
                            If MaxLaenge >= 254 Then Exit For
                        End If
                    Next Zeile
                    ' A longest value above 254 characters leaves the width unchanged, and
                    ' FormeWert cuts such text when writing.
                    If MaxLaenge > 0 AndAlso MaxLaenge <= 254 Then
                        Feld.Laenge = CByte(MaxLaenge)
                    End If
                End If
            Next Feld
        End If
    End Sub

End Class
