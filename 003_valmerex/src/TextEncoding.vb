''' <summary>
''' Names two text encodings: Hex as 0 and Base32 as 1.
''' </summary>
Public Enum TextEncoding As Integer
    Hex = 0
    Base32 = 1
End Enum
