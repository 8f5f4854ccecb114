' Holds a pair of Integer values, iAnzStzW and iPtrStzW, and a String sKbez. The numbers are
' stored unchecked. sKbez starts as String.Empty and its setter refuses Nothing, so it never
' returns Nothing. Clone copies all three into a new instance through the setters.
Imports Telbetra.Construction.Browsable

Namespace Types
  Public NotInheritable Class F1Baugruppenprofil : Implements ISimpleCloneable(Of F1Baugruppenprofil)

#Region " Fields "
    ''' <summary>
    ''' These are Integer, the same type F1KunstDaten uses for its iAnzStzW/iPtrStzW pair.
    ''' </summary>
    Private m_iAnzStzW As Integer
    Private m_iPtrStzW As Integer
    Private m_sKbez As String = String.Empty
#End Region

#Region " Properties "
    Public Property iAnzStzW() As Integer
      Get
        Return m_iAnzStzW
      End Get
      Set(ByVal value As Integer)
        m_iAnzStzW = value
      End Set
    End Property
    Public Property iPtrStzW() As Integer
      Get
        Return m_iPtrStzW
      End Get
      Set(ByVal value As Integer)
        m_iPtrStzW = value
      End Set
    End Property
    Public Property sKbez() As String
      Get
        Return m_sKbez
      End Get
      Set(ByVal value As String)
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        Else
          m_sKbez = value
        End If
      End Set
    End Property
#End Region

#Region " Methods "
    Public Function Clone() As F1Baugruppenprofil Implements ISimpleCloneable(Of F1Baugruppenprofil).Clone
      Dim retValue As New F1Baugruppenprofil

      retValue.iAnzStzW = Me.iAnzStzW
      retValue.iPtrStzW = Me.iPtrStzW
      retValue.sKbez = Me.sKbez

      Return retValue
    End Function
#End Region

  End Class
End Namespace
