' Holds a record of a Char, two Int16 values, a Single and two strings, with a Clone that copies
' them into a new instance. The two strings differ: sProfNr's setter refuses Nothing while
' sFormel's accepts it, and both start as Nothing.
Imports Telbetra.Construction.Text

Namespace Types

    Public NotInheritable Class TRSprofilepanzer
        Implements ISimpleCloneable(Of TRSprofilepanzer)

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
        ''' Reads as Nothing until first set; after that it can only be replaced by another string
        ''' that is not Nothing.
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

        Private m_iStdPtr As Int16
        Public Property iStdPtr As Int16
            Get
                Return m_iStdPtr
            End Get
            Set(value As Int16)
                m_iStdPtr = value
            End Set
        End Property

        Private m_iVerwendung As Int16
        Public Property iVerwendung As Int16
            Get
                Return m_iVerwendung
            End Get
            Set(value As Int16)
                m_iVerwendung = value
            End Set
        End Property

        ''' <summary>
        ''' eLgKorr takes any Single, negatives included, unchecked.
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

        ''' <summary>
        ''' Has no Nothing check, so Clone can copy it through the property even when it is Nothing.
        ''' </summary>
        Private m_sFormel As String
        Public Property sFormel As String
            Get
                Return m_sFormel
            End Get
            Set(value As String)
                m_sFormel = value
            End Set
        End Property

        ''' <summary>
        ''' The With initializer copies the m_sProfNr field directly, so an sProfNr that was never
        ''' assigned is copied as Nothing.
        ''' </summary>
        Public Function Clone() As TRSprofilepanzer Implements ISimpleCloneable(Of TRSprofilepanzer).Clone
            ' sFormel goes through its setter because that setter cannot throw; only sProfNr needs
            ' the direct field copy.
            Return New TRSprofilepanzer With { _
                .sProfArt = sProfArt, _
                .m_sProfNr = m_sProfNr, _
                .iStdPtr = iStdPtr, _
                .iVerwendung = iVerwendung, _
                .eLgKorr = eLgKorr, _
                .sFormel = sFormel _
            }
        End Function

    End Class

End Namespace
