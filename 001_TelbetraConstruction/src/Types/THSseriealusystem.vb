' Pairs two strings and copies them in Clone. Both start as String.Empty and the setters refuse
' Nothing, so neither property ever returns Nothing.
Namespace Types
  Public NotInheritable Class THSseriealusystem
     Implements ISimpleCloneable(Of THSseriealusystem)
#Region "Fields"
     Private m_sSerie As String = String.Empty
     Private m_sSystem As String = String.Empty
#End Region ' Fields

#Region "Constructors/Destructors/Finalizers"
#End Region ' Constructors/Destructors/Finalizers

#Region "Properties"
     Public Property sSerie() As String
        Get
           Return Me.m_sSerie
        End Get
        Set(ByVal value As String)
           ' Throws before assigning, so the previous value stays in place.
           If value Is Nothing Then
              Throw New ArgumentNullException("value")
           End If ' If value Is Nothing Then

           Me.m_sSerie = value
        End Set
     End Property ' sSerie

     Public Property sSystem() As String
        Get
           Return Me.m_sSystem
        End Get
        Set(ByVal value As String)
           If value Is Nothing Then
              Throw New ArgumentNullException("value")
           End If ' If value Is Nothing Then

           Me.m_sSystem = value
        End Set
     End Property ' sSystem
#End Region ' Properties

#Region "Methods"
     ''' <summary>
     ''' No constructor is declared, so the default one runs and the field initializers supply
     ''' String.Empty before the two values are copied over.
     ''' </summary>
     Public Function Clone() As THSseriealusystem Implements ISimpleCloneable(Of THSseriealusystem).Clone
        Dim clonedVersion As New THSseriealusystem
        clonedVersion.sSerie = Me.sSerie
        clonedVersion.sSystem = Me.sSystem
        Clone = clonedVersion
     End Function ' Clone
#End Region ' Methods
  End Class
End Namespace
