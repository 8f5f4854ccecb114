''' <summary>
''' The self-referencing constraint makes Clone return the implementing type itself, so callers need
''' no cast.
''' </summary>
Public Interface ISimpleCloneable(Of T As ISimpleCloneable(Of T))
    Function Clone() As T
End Interface
