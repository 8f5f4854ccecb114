' Holds three Single values, eAx, eAy and eStich, with no validation, and Clone copies all three
' into a new instance. No constructor is declared, so a new instance starts with all three at 0.
Namespace Types
  Public NotInheritable Class ExportUmriss : Implements ISimpleCloneable(Of ExportUmriss)

#Region " Fields "
    Private m_eAx As Single
    Private m_eAy As Single
    Private m_eStich As Single
#End Region

#Region " Ctor "
#End Region

#Region " Properties "
    Public Property eAx() As Single
      Get
        Return m_eAx
      End Get
      Set(ByVal value As Single)
        m_eAx = value
      End Set
    End Property
    Public Property eAy() As Single
      Get
        Return m_eAy
      End Get
      Set(ByVal value As Single)
        m_eAy = value
      End Set
    End Property
    Public Property eStich() As Single
      Get
        Return m_eStich
      End Get
      Set(ByVal value As Single)
        m_eStich = value
      End Set
    End Property
#End Region

#Region " Methods "
    ''' <summary>
    ''' All three values are Single value types, so the copy shares nothing with the original.
    ''' </summary>
    Public Function Clone() As ExportUmriss Implements ISimpleCloneable(Of ExportUmriss).Clone
      Dim retValue As New ExportUmriss
      retValue.eAx = Me.eAx
      retValue.eAy = Me.eAy
      retValue.eStich = Me.eStich
      Return retValue
    End Function
#End Region

  End Class
End Namespace
