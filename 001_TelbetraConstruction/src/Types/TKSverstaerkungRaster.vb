' Pairs an Int32 value with a string that may be empty but is never Nothing, and copies both in
' Clone.
Namespace Types

  Public NotInheritable Class TKSverstaerkungRaster
    Implements ISimpleCloneable(Of TKSverstaerkungRaster)

#Region "Member"

    Private m_lRasterWert As Int32
    Private m_sBestellkode As String = String.Empty

#End Region

#Region "Properties"

    Property lRasterWert As Int32
      Get
        Return m_lRasterWert
      End Get
      Set(value As Int32)
        m_lRasterWert = value
      End Set
    End Property

    Property sBestellkode As String
      Get
        Return m_sBestellkode
      End Get
      Set(value As String)
        ' Rejects Nothing so that String.Empty stays the only empty state; Clone assigns through
        ' this same setter, and the source value it passes is never Nothing.
        If value Is Nothing Then Throw New ArgumentNullException("value")
        m_sBestellkode = value
      End Set
    End Property

#End Region

#Region "ISimpleCloneable"

    Public Function Clone() As TKSverstaerkungRaster Implements ISimpleCloneable(Of TKSverstaerkungRaster).Clone
      Return New TKSverstaerkungRaster() With
      {
        .lRasterWert = lRasterWert,
        .sBestellkode = sBestellkode
      }
    End Function

#End Region

  End Class

End Namespace
