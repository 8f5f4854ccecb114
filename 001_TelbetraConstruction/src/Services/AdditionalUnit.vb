' No member has value 1, so a stored 1 converts to an unnamed AdditionalUnit.
Namespace Services
Public Enum AdditionalUnit
  Unknown = 0
  Jalousie = 2
  FlyScreen = 3
End Enum
End Namespace
