' Pairs an Integer iLg with a Single eIx as plain unchecked properties that start at zero. Clone
' copies both into a new instance that shares nothing with the original.
Namespace Types
  Public NotInheritable Class F1Stuetzweiten : Implements ISimpleCloneable(Of F1Stuetzweiten)

#Region " Fields "
    Private m_iLg As Integer
    ''' <summary>
    ''' This field is Single, so eIx keeps fractional values, unlike the Integer iLg.
    ''' </summary>
    Private m_eIx As Single
#End Region

#Region " Ctor "
#End Region

#Region " Properties "
    Public Property iLg() As Integer
      Get
        Return m_iLg
      End Get
      Set(ByVal value As Integer)
        m_iLg = value
      End Set
    End Property
    Public Property eIx() As Single
      Get
        Return m_eIx
      End Get
      Set(ByVal value As Single)
        m_eIx = value
      End Set
    End Property
#End Region

#Region " Methods "
    Public Function Clone() As F1Stuetzweiten Implements ISimpleCloneable(Of F1Stuetzweiten).Clone
      Dim retValue As New F1Stuetzweiten
      retValue.iLg = Me.iLg
      retValue.eIx = Me.eIx
      Return retValue
    End Function
#End Region

  End Class
End Namespace
