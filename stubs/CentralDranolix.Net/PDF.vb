' Stand-in for the data library's PDF constants that the DAMDFE passes as iText's integers.
Public Enum PDF_Alinhamento
    Left = 0
    Centro = 1
    Right = 2
End Enum

Public Enum PDF_Tipo
    Normal = 0
    Negrito = 1
End Enum
