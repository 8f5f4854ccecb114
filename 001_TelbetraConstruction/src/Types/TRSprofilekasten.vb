' Holds a record of a string, two Int16 values, one Single and five Char values, with a Clone that
' copies them into a new instance in one With initializer. sProfNr is the only reference-typed
' member. It starts as Nothing, and its setter refuses Nothing, so the field can go from Nothing
' to a string but never back.
Imports Telbetra.Construction.Text

Namespace Types

    Public NotInheritable Class TRSprofilekasten
        Implements ISimpleCloneable(Of TRSprofilekasten)

        ''' <summary>
        ''' Char members default to Chr(0) and accept any character; no setter in this type checks a
        ''' Char.
        ''' </summary>
        Private m_sProfArt As Char
        Public Property sProfArt As Char
            Get
                Return m_sProfArt
            End Get
            Set(value As Char)
                m_sProfArt = value
            End Set
        End Property

        ''' <summary>
        ''' Has no initializer, unlike the string fields in the other types, so reading sProfNr
        ''' before any assignment returns Nothing.
        ''' </summary>
        Private m_sProfNr As String
        Public Property sProfNr As String
            Get
                Return m_sProfNr
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sProfNr = value
            End Set
        End Property

        ''' <summary>
        ''' iStdPtr is stored as given, with no range check.
        ''' </summary>
        Private m_iStdPtr As Int16
        Public Property iStdPtr As Int16
            Get
                Return m_iStdPtr
            End Get
            Set(value As Int16)
                m_iStdPtr = value
            End Set
        End Property

        ''' <summary>
        ''' iMenge is a signed Int16, so negative values and zero are stored as given.
        ''' </summary>
        Private m_iMenge As Int16
        Public Property iMenge As Int16
            Get
                Return m_iMenge
            End Get
            Set(value As Int16)
                m_iMenge = value
            End Set
        End Property

        ''' <summary>
        ''' eLgKorr accepts any Single, including negatives and NaN.
        ''' </summary>
        Private m_eLgKorr As Single
        Public Property eLgKorr As Single
            Get
                Return m_eLgKorr
            End Get
            Set(value As Single)
                m_eLgKorr = value
            End Set
        End Property

        Private m_sPruefKz As Char
        Public Property sPruefKz As Char
            Get
                Return m_sPruefKz
            End Get
            Set(value As Char)
                m_sPruefKz = value
            End Set
        End Property

        Private m_sBedienKz As Char
        Public Property sBedienKz As Char
            Get
                Return m_sBedienKz
            End Get
            Set(value As Char)
                m_sBedienKz = value
            End Set
        End Property

        Private m_sBedienSeite As Char
        Public Property sBedienSeite As Char
            Get
                Return m_sBedienSeite
            End Get
            Set(value As Char)
                m_sBedienSeite = value
            End Set
        End Property

        Private m_sBedienEnde As Char
        Public Property sBedienEnde As Char
            Get
                Return m_sBedienEnde
            End Get
            Set(value As Char)
                m_sBedienEnde = value
            End Set
        End Property

        ''' <summary>
        ''' The With initializer copies the m_sProfNr field directly, so an sProfNr that was never
        ''' assigned is copied as Nothing. Every other member is a Char,
        ''' Int16 or Single, copied by value.
        ''' </summary>
        Public Function Clone() As TRSprofilekasten Implements ISimpleCloneable(Of TRSprofilekasten).Clone
            ' Going through the sProfNr setter instead would throw ArgumentNullException whenever
            ' the source field is still Nothing.
            Return New TRSprofilekasten With { _
                .sProfArt = sProfArt, _
                .m_sProfNr = m_sProfNr, _
                .iStdPtr = iStdPtr, _
                .iMenge = iMenge, _
                .eLgKorr = eLgKorr, _
                .sPruefKz = sPruefKz, _
                .sBedienKz = sBedienKz, _
                .sBedienSeite = sBedienSeite, _
                .sBedienEnde = sBedienEnde _
            }
        End Function

    End Class

End Namespace
