' Holds one list entry: a Short position, a Short count and two strings naming an armour system
' and an armour. The string fields have no initializer and no null check, so they read as Nothing
' until assigned and may be set back to Nothing. Clone copies all four values into a new instance
' through an object initializer.
Namespace Types
    Public NotInheritable Class TRSlisteprofilepanzer
        Implements ISimpleCloneable(Of TRSlisteprofilepanzer)
        '------------------------------------------------------------------------------------------------------------------------
        Private m_iPtr As Short                   ' Artikel-Pointer in Tabelle
        ''' <summary>
        ''' Defaults to 0 like iPtr; neither value is checked or related to the other here.
        ''' </summary>
        Private m_iAnz As Short                   ' Anzahl
        ''' <summary>
        ''' No initializer, so this is Nothing until set, and the setter does not reject Nothing.
        ''' </summary>
        Private m_sPanzersystem As String  ' uvp.Artikelsystem
        Private m_sPanzer As String  ' uvp.Artikel
        '------------------------------------------------------------------------------------------------------------------------
        Public Property iPtr As Short
            Get
                Return Me.m_iPtr
            End Get
            Set(value As Short)
                Me.m_iPtr = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property iAnz As Short
            Get
                Return Me.m_iAnz
            End Get
            Set(value As Short)
                Me.m_iAnz = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sPanzersystem As String
            Get
                Return Me.m_sPanzersystem
            End Get
            Set(value As String)
                ' Stored as given, Nothing and empty strings included, with no validation.
                Me.m_sPanzersystem = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sPanzer As String
            Get
                Return Me.m_sPanzer
            End Get
            Set(value As String)
                Me.m_sPanzer = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Function Clone() As TRSlisteprofilepanzer Implements ISimpleCloneable(Of TRSlisteprofilepanzer).Clone
            ' Runs the setters after construction. Nothing values pass through unchanged because
            ' there is no null check, and the shared string references are harmless since strings
            ' cannot be modified.
            Return New TRSlisteprofilepanzer With
                   {
                       .iPtr = Me.iPtr,
                       .iAnz = Me.iAnz,
                       .sPanzersystem = Me.sPanzersystem,
                       .sPanzer = Me.sPanzer
                   }
        End Function
    End Class
End Namespace
