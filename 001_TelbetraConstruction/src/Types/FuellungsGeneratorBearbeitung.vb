' Holds a mutable record of four Single values, one fixed 3-by-2 Short table, five Short codes,
' three flags and one String, and copies it into a new instance through Clone. The scalars are
' plain get/set pairs. The table and the String are guarded so that neither can become Nothing,
' and the table keeps its original six-slot allocation for the object's whole life. Clone builds a
' fresh instance, which prepares its own table, and then copies every value across, so the copy
' shares no array with the source.
Imports Telbetra.Construction.Gateways

Namespace Types

    Public NotInheritable Class FuellungsGeneratorBearbeitung
        Implements ISimpleCloneable(Of FuellungsGeneratorBearbeitung)

        Private m_eBreite As Single
        Private m_eHoehe As Single
        Private m_eGlasBreite As Single
        Private m_eGlasHoehe As Single
        ''' <summary>
        ''' Allocated once here as 3 rows by 2 columns (bounds 0..2 and 0..1, six elements). The
        ''' setter copies into this instance instead of replacing it, so the reference handed out by
        ''' the getter stays current.
        ''' </summary>
        Private m_iBrHoe As Short(,) = New Short(2, 1) {}
        Private m_iFeldNr As Short
        Private m_iMaterialArt As Short
        Private m_iFuellArt As Short
        Private m_iTuerTyp As Short
        Private m_iOeffnungsRichtung As Short
        Private m_bChecked As Boolean
        Private m_bFaehig As Boolean
        Private m_bRechteck As Boolean
        ''' <summary>
        ''' Starts as String.Empty, and the setter rejects Nothing, so sPos never returns Nothing.
        ''' </summary>
        Private m_sPos As String = String.Empty

        Public Sub New()
            ' Runs after the field initializers, so the six-slot table already exists when it is
            ' handed to Utility.Initialize with 0S.
            Utility.Initialize(Of Short)(iBrHoe, 0S)
        End Sub

        Public Property eBreite As Single
            Get
                Return m_eBreite
            End Get
            Set(value As Single)
                m_eBreite = value
            End Set
        End Property

        Public Property eHoehe As Single
            Get
                Return m_eHoehe
            End Get
            Set(value As Single)
                m_eHoehe = value
            End Set
        End Property

        Public Property eGlasBreite As Single
            Get
                Return m_eGlasBreite
            End Get
            Set(value As Single)
                m_eGlasBreite = value
            End Set
        End Property

        Public Property eGlasHoehe As Single
            Get
                Return m_eGlasHoehe
            End Get
            Set(value As Single)
                m_eGlasHoehe = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the live internal array, so a write such as iBrHoe(1, 0) = 5 changes
        ''' this object directly.
        ''' </summary>
        Public Property iBrHoe As Short(,)
            Get
                Return m_iBrHoe
            End Get
            Set(value As Short(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Only the total element count is compared. A 2-by-3 array (6 elements) passes and
                ' fills the table in row-major order, while an array of another rank passes this
                ' test and then makes Array.Copy throw RankException.
                If m_iBrHoe.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Copies values into the existing table, so later changes to the caller's array do
                ' not reach this object.
                Array.Copy(value, m_iBrHoe, value.Length)
            End Set
        End Property

        Public Property iFeldNr As Short
            Get
                Return m_iFeldNr
            End Get
            Set(value As Short)
                m_iFeldNr = value
            End Set
        End Property

        Public Property iMaterialArt As Short
            Get
                Return m_iMaterialArt
            End Get
            Set(value As Short)
                m_iMaterialArt = value
            End Set
        End Property

        Public Property iFuellArt As Short
            Get
                Return m_iFuellArt
            End Get
            Set(value As Short)
                m_iFuellArt = value
            End Set
        End Property

        Public Property iTuerTyp As Short
            Get
                Return m_iTuerTyp
            End Get
            Set(value As Short)
                m_iTuerTyp = value
            End Set
        End Property

        Public Property iOeffnungsRichtung As Short
            Get
                Return m_iOeffnungsRichtung
            End Get
            Set(value As Short)
                m_iOeffnungsRichtung = value
            End Set
        End Property

        Public Property bChecked As Boolean
            Get
                Return m_bChecked
            End Get
            Set(value As Boolean)
                m_bChecked = value
            End Set
        End Property

        Public Property bFaehig As Boolean
            Get
                Return m_bFaehig
            End Get
            Set(value As Boolean)
                m_bFaehig = value
            End Set
        End Property

        Public Property bRechteck As Boolean
            Get
                Return m_bRechteck
            End Get
            Set(value As Boolean)
                m_bRechteck = value
            End Set
        End Property

        Public Property sPos As String
            Get
                Return m_sPos
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sPos = value
            End Set
        End Property

#Region "Implementation of ISimpleCloneable(Of FuellungsGeneratorBearbeitung)"

        Public Function Clone() As FuellungsGeneratorBearbeitung Implements ISimpleCloneable(Of FuellungsGeneratorBearbeitung).Clone

            ' The new instance gets its own freshly allocated and initialized table, which the
            ' copy below then overwrites.
            Dim copy As New FuellungsGeneratorBearbeitung()
            With copy

                .eBreite = eBreite
                .eHoehe = eHoehe
                .eGlasBreite = eGlasBreite
                .eGlasHoehe = eGlasHoehe

                ' Copies element values instead of assigning the property's reference, so editing
                ' the clone's table leaves the source untouched.
                Array.Copy(iBrHoe, .iBrHoe, iBrHoe.Length)

                .iFeldNr = iFeldNr
                .iMaterialArt = iMaterialArt
                .iFuellArt = iFuellArt
                .iTuerTyp = iTuerTyp
                .iOeffnungsRichtung = iOeffnungsRichtung

                .bChecked = bChecked
                .bFaehig = bFaehig
                .bRechteck = bRechteck

                .sPos = sPos

            End With

            Return copy

        End Function

#End Region

    End Class

End Namespace
