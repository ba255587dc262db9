' Declares four named geometries numbered 1 to 4, leaving 0 (the enum's default value) unnamed.
Partial Public Class clsData


    Public Enum eGeometrys
        BioRegion_Alpin_WGS84 = 1
        BioRegion_Kontinental_WGS84 = 2
        BioRegion_Altantisch_WGS84 = 3
        Land_Deutschland_WGS84 = 4

    End Enum

End Class
