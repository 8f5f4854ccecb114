' Groups are powers of two, but without a Flags attribute a combined value such as 6 prints as a
' plain number.
Namespace Services
Public Enum UserGroup
    Unknown = 0
    Guest = 1
    Typist = 2
    Administrator = 4
End Enum
End Namespace
