''' <summary>
''' Flag values are distinct powers of two, so materials combine with Or; Unknown is zero and means
''' no material is set.
''' </summary>
<Flags>
Public Enum MaterialType
    Unknown = 0
    Wood = 1
    Plastics = 2
    Aluminum = 4
    WoodAluminum = 8
    AluPlus = 16
End Enum
