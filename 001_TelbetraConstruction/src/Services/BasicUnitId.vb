' Identifiers run without gaps from 10101 for Piece to 10115 for Worker; Unknown, at zero, is the
' default value of an unset field.
Namespace Services
Public Enum BasicUnitId
  Unknown = 0
  Piece = 10101
  Meter = 10102
  Centimeter = 10103
  Millimeter = 10104
  SquareMeter = 10105
  CubicMeter = 10106
  Kilogram = 10107
  Part = 10108
  Person = 10109
  Field = 10110
  Liter = 10111
  Minute = 10112
  Hour = 10113
  Day = 10114
  Worker = 10115
End Enum
End Namespace
