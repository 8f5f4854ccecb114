''' <summary>
''' Hands out one shared sketch collection for each of the type letters P, T and Z. Each is a
''' SketchCollectionCached built with that letter on first access and returned again on every later
''' access. The private constructor keeps the class from being instantiated, so callers go through
''' the shared properties.
''' </summary>
Public NotInheritable Class SketchProvider
  Private Shared s_P As ISketchCollection
  Private Shared s_T As ISketchCollection
  Private Shared s_Z As ISketchCollection

  Private Sub New()
  End Sub

  Public Shared ReadOnly Property P As ISketchCollection
    Get
      If SketchProvider.s_P Is Nothing Then
        SketchProvider.s_P = New SketchCollectionCached("P")
      End If

      Return SketchProvider.s_P
    End Get
  End Property
  Public Shared ReadOnly Property T As ISketchCollection
    Get
      If SketchProvider.s_T Is Nothing Then
        SketchProvider.s_T = New SketchCollectionCached("T")
      End If

      Return SketchProvider.s_T
    End Get
  End Property
  Public Shared ReadOnly Property Z As ISketchCollection
    Get
      If SketchProvider.s_Z Is Nothing Then
        SketchProvider.s_Z = New SketchCollectionCached("Z")
      End If

      Return SketchProvider.s_Z
    End Get
  End Property
End Class
