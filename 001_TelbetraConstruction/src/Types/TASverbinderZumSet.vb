' One record holds four Short values and two strings, and its Clone produces a copy in a fresh
' instance. The string properties start as String.Empty and refuse Nothing, so readers never get a
' null string from them.
Namespace Types

    Public NotInheritable Class TASverbinderZumSet
        Implements ISimpleCloneable(Of TASverbinderZumSet)

        Private m_iStdPtr As Short

        Public Property iStdPtr() As Short
            Get
                Return m_iStdPtr
            End Get
            Set(value As Short)
                m_iStdPtr = value
            End Set
        End Property

        Private m_iAnz As Short

        Public Property iAnz() As Short
            Get
                Return m_iAnz
            End Get
            Set(value As Short)
                m_iAnz = value
            End Set
        End Property

        Private m_iSanz As Short

        Public Property iSanz() As Short
            Get
                Return m_iSanz
            End Get
            Set(value As Short)
                m_iSanz = value
            End Set
        End Property

        Private m_iSptr As Short

        Public Property iSptr() As Short
            Get
                Return m_iSptr
            End Get
            Set(value As Short)
                m_iSptr = value
            End Set
        End Property

        Private m_sIdxVbListe As String = String.Empty

        Public Property sIdxVbListe() As String
            Get
                Return m_sIdxVbListe
            End Get
            Set(value As String)
                ' Throws ArgumentNullException for Nothing; an empty string is accepted and is
                ' also the starting value.
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_sIdxVbListe = value
            End Set
        End Property

        Private m_sVerteilt As String = String.Empty

        Public Property sVerteilt() As String
            Get
                Return m_sVerteilt
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_sVerteilt = value
            End Set
        End Property

        ''' <summary>
        ''' Short fields are copied by value and the strings are shared, which is harmless because
        ''' .NET strings are immutable. The initializer goes through the setters again, but their
        ''' null checks cannot fail because the source values are never Nothing.
        ''' </summary>
        Public Function Clone() As TASverbinderZumSet Implements ISimpleCloneable(Of TASverbinderZumSet).Clone
            Return New TASverbinderZumSet() With {.iStdPtr = iStdPtr, .iAnz = iAnz, .iSanz = iSanz, .iSptr = iSptr, .sIdxVbListe = sIdxVbListe, .sVerteilt = sVerteilt}
        End Function
    End Class

End Namespace
