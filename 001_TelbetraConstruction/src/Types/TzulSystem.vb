Imports Telbetra.Framework

Namespace Types
  Public NotInheritable Class TzulSystem
    Implements ISimpleCloneable(Of TzulSystem)

    Private m_yWas As Byte
    Private m_sSystem As String

    Public Sub New()
      m_sSystem = String.Empty
    End Sub

    Public Property yWas() As Byte
      Get
        Return m_yWas
      End Get
      Set(ByVal value As Byte)
        m_yWas = value
      End Set
    End Property

    Public Property sSystem() As String
      Get
        Return m_sSystem
      End Get
      Set(ByVal value As String)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sSystem = value
      End Set
    End Property

    Public Function Clone() As TzulSystem Implements ISimpleCloneable(Of TzulSystem).Clone
      ' Strings are immutable, so sharing sSystem between the original and the copy cannot let one
      ' change the other.
      Return New TzulSystem() With {.yWas = yWas, _
                                    .sSystem = sSystem}
    End Function

  End Class
End Namespace
