''' <summary>
''' Shape type codes; the writer stores the value as a little-endian integer in headers and records.
''' </summary>
Public Enum Shapeformtyp As Integer
    Leer = 0
    Punkt = 1
    Linienzug = 3
    Flaeche = 5
    Mehrpunkt = 8
    PunktZ = 11
    LinienzugZ = 13
    FlaecheZ = 15
    MehrpunktZ = 18
    PunktM = 21
    LinienzugM = 23
    FlaecheM = 25
    MehrpunktM = 28
    Mehrflaeche = 31
End Enum
