' Stores an iFlgNr, a Single eZeit and an iPlatz as plain unchecked properties that start at zero
' through the implicit constructor. Clone copies the three values into a new instance, which
' shares nothing with the original because all three are value types.
Namespace Types
  Public NotInheritable Class ExportZeiten : Implements ISimpleCloneable(Of ExportZeiten)

#Region " Fields "
    Private m_iFlgNr As Short
    ''' <summary>
    ''' This field is Single, unlike the two Short fields beside it, so fractional values are kept.
    ''' </summary>
    Private m_eZeit As Single
    Private m_iPlatz As Short
#End Region

#Region " Ctor "
#End Region

#Region " Properties "
    Public Property iFlgNr() As Short
      Get
        Return m_iFlgNr
      End Get
      Set(ByVal value As Short)
        m_iFlgNr = value
      End Set
    End Property
    Public Property eZeit() As Single
      Get
        Return m_eZeit
      End Get
      Set(ByVal value As Single)
        m_eZeit = value
      End Set
    End Property
    Public Property iPlatz() As Short
      Get
        Return m_iPlatz
      End Get
      Set(ByVal value As Short)
        m_iPlatz = value
      End Set
    End Property
#End Region

#Region " Methods "
    Public Function Clone() As ExportZeiten Implements ISimpleCloneable(Of ExportZeiten).Clone
      Dim retValue As New ExportZeiten
      retValue.iFlgNr = Me.iFlgNr
      retValue.eZeit = Me.eZeit
      retValue.iPlatz = Me.iPlatz
      Return retValue
    End Function
#End Region

  End Class
End Namespace
