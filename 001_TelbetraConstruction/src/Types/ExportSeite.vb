Namespace Types
  ''' <summary>
  ''' Side record with yLage and sBearb; sBearb starts as String.Empty and never becomes Nothing,
  ''' because its setter rejects Nothing.
  ''' </summary>
  Public NotInheritable Class ExportSeite : Implements ISimpleCloneable(Of ExportSeite)

#Region " Fields "
    ''' <summary>
    ''' Stored as a Byte, so yLage can only hold values from 0 to 255.
    ''' </summary>
    Private m_yLage As Byte
    Private m_sBearb As String = String.Empty
#End Region

#Region " Ctor "
#End Region

#Region " Properties "
    Public Property yLage() As Byte
      Get
        Return m_yLage
      End Get
      Set(ByVal value As Byte)
        m_yLage = value
      End Set
    End Property
    Public Property sBearb() As String
      Get
        Return m_sBearb
      End Get
      Set(ByVal value As String)
        ' Rejecting Nothing here means Clone and other callers can read sBearb without a null
        ' check, while an empty string is still accepted.
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        Else
          m_sBearb = value
        End If
      End Set
    End Property
#End Region

#Region " Methods "
    ''' <summary>
    ''' Builds a fresh instance through the public setters. Sharing the sBearb reference with the
    ''' copy is harmless because .NET strings are immutable.
    ''' </summary>
    Public Function Clone() As ExportSeite Implements ISimpleCloneable(Of ExportSeite).Clone
      Dim retValue As New ExportSeite
      retValue.yLage = Me.yLage
      retValue.sBearb = Me.sBearb
      Return retValue
    End Function
#End Region

  End Class
End Namespace
