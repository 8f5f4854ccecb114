' Holds a record of Single measurements, Int16 indices, one FuehrungsDaten object and a fixed pair
' of TKKeckverbindung entries, and Clone produces an independent copy of it. The array properties
' keep fixed lengths: eOben has five elements, eUnten four and tEckVb two. Their setters copy
' incoming values into the existing arrays instead of replacing them, so a reference obtained from
' a getter stays tied to this instance. The constructor passes the arrays to Utility.Initialize.
' Clone relies on this by creating a new instance first and then copying into its already
' allocated arrays.
Option Explicit On
Option Strict On
Option Infer Off


Namespace Types
    Public NotInheritable Class DatenFuehrungsleiste
        Implements ISimpleCloneable(Of DatenFuehrungsleiste)

#Region " Constructor "
        ''' <summary>
        ''' The arrays already exist with their lengths from their declarations, so
        ''' Utility.Initialize receives allocated arrays. The Single arrays get 0.0F as their
        ''' starting value.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(eOben, 0.0F)
            Utility.Initialize(eUnten, 0.0F)
            Utility.Initialize(Of TKKeckverbindung)(tEckVb)
        End Sub
#End Region

#Region " ISimpleCloneable "
        Public Function Clone() As DatenFuehrungsleiste Implements ISimpleCloneable(Of DatenFuehrungsleiste).Clone
            ' New runs the constructor, so obj's arrays exist with matching lengths before the
            ' Array.Copy calls below fill them.
            Dim obj As New DatenFuehrungsleiste
            ' Assigned through the setter, which rejects Nothing. The source tFuehrStd is never
            ' Nothing, because the field starts with a new FuehrungsDaten and the setter refuses
            ' Nothing.
            obj.tFuehrStd = tFuehrStd.Clone()
            obj.iIdLR = iIdLR
            obj.iBereichOben = iBereichOben
            obj.iIdxOben = iIdxOben
            ' Copies into obj's own array rather than sharing this one, so changing an element of
            ' the clone's eOben leaves the original untouched. Both arrays come from the same
            ' declaration, so their lengths always match.
            Array.Copy(eOben, obj.eOben, eOben.Length)
            obj.eMassOben = eMassOben
            obj.iBereichUnten = iBereichUnten
            obj.iPtrUnten = iPtrUnten
            obj.iIdxUnten = iIdxUnten
            Array.Copy(eUnten, obj.eUnten, eUnten.Length)
            obj.eMassUnten = eMassUnten
            obj.eGrundlaenge = eGrundlaenge
            obj.eZugabeWinkel = eZugabeWinkel
            obj.eLaenge = eLaenge
            obj.eZugabeZusatz = eZugabeZusatz
            obj.eDickeZusatz = eDickeZusatz
            obj.eEinstZusatz = eEinstZusatz
            obj.eZugabeAufsatz = eZugabeAufsatz
            obj.eAchseFuehrung = eAchseFuehrung
            ' tEckVb is copied through Utility.Clone instead of Array.Copy, unlike the Single
            ' arrays above.
            Utility.Clone(Of TKKeckverbindung)(tEckVb, obj.tEckVb)
            Return obj
        End Function
#End Region


#Region "Properties"
        ''' <summary>
        ''' Starts non-null, and the setter keeps it so. The setter stores the passed object itself,
        ''' so the caller and this instance share it.
        ''' </summary>
        Private m_tFuehrStd As New FuehrungsDaten
        Public Property tFuehrStd() As FuehrungsDaten
            Get
                Return m_tFuehrStd
            End Get
            Set(ByVal value As FuehrungsDaten)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_tFuehrStd = value
            End Set
        End Property

        Private m_iIdLR As Int16
        Public Property iIdLR() As Int16
            Get
                Return m_iIdLR
            End Get

            Set(ByVal value As Int16)
                m_iIdLR = value
            End Set
        End Property

        Private m_iBereichOben As Int16
        Public Property iBereichOben() As Int16
            Get
                Return m_iBereichOben
            End Get

            Set(ByVal value As Int16)
                m_iBereichOben = value
            End Set
        End Property

        Private m_iIdxOben As Int16
        Public Property iIdxOben() As Int16
            Get
                Return m_iIdxOben
            End Get

            Set(ByVal value As Int16)
                m_iIdxOben = value
            End Set
        End Property

        ''' <summary>
        ''' Upper bound 4 gives five elements, indices 0 to 4.
        ''' </summary>
        Private m_eOben(4) As Single
        Public Property eOben() As Single()
            Get
                Return m_eOben
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Only a same-length array is accepted. Assigning a four- or six-element array
                ' throws ArgumentOutOfRangeException, which keeps eOben at five elements.
                If m_eOben.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Copies into the existing array instead of keeping value, so later changes to the
                ' caller's array do not reach this object.
                Array.Copy(value, m_eOben, value.Length)
            End Set
        End Property

        Private m_eMassOben As Single
        Public Property eMassOben() As Single
            Get
                Return m_eMassOben
            End Get

            Set(ByVal value As Single)
                m_eMassOben = value
            End Set
        End Property

        Private m_iBereichUnten As Int16
        Public Property iBereichUnten() As Int16
            Get
                Return m_iBereichUnten
            End Get

            Set(ByVal value As Int16)
                m_iBereichUnten = value
            End Set
        End Property

        Private m_iPtrUnten As Int16
        Public Property iPtrUnten() As Int16
            Get
                Return m_iPtrUnten
            End Get

            Set(ByVal value As Int16)
                m_iPtrUnten = value
            End Set
        End Property

        Private m_iIdxUnten As Int16
        Public Property iIdxUnten() As Int16
            Get
                Return m_iIdxUnten
            End Get

            Set(ByVal value As Int16)
                m_iIdxUnten = value
            End Set
        End Property

        ''' <summary>
        ''' Upper bound 3 gives four elements, one fewer than eOben. The setter enforces that length
        ''' in the same way.
        ''' </summary>
        Private m_eUnten(3) As Single
        Public Property eUnten() As Single()
            Get
                Return m_eUnten
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_eUnten.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_eUnten, value.Length)
            End Set
        End Property

        Private m_eMassUnten As Single
        Public Property eMassUnten() As Single
            Get
                Return m_eMassUnten
            End Get

            Set(ByVal value As Single)
                m_eMassUnten = value
            End Set
        End Property

        Private m_eGrundlaenge As Single
        Public Property eGrundlaenge() As Single
            Get
                Return m_eGrundlaenge
            End Get

            Set(ByVal value As Single)
                m_eGrundlaenge = value
            End Set
        End Property

        Private m_eZugabeWinkel As Single
        Public Property eZugabeWinkel() As Single
            Get
                Return m_eZugabeWinkel
            End Get

            Set(ByVal value As Single)
                m_eZugabeWinkel = value
            End Set
        End Property

        Private m_eLaenge As Single
        Public Property eLaenge() As Single
            Get
                Return m_eLaenge
            End Get

            Set(ByVal value As Single)
                m_eLaenge = value
            End Set
        End Property

        Private m_eZugabeZusatz As Single
        Public Property eZugabeZusatz() As Single
            Get
                Return m_eZugabeZusatz
            End Get

            Set(ByVal value As Single)
                m_eZugabeZusatz = value
            End Set
        End Property

        Private m_eDickeZusatz As Single
        Public Property eDickeZusatz() As Single
            Get
                Return m_eDickeZusatz
            End Get

            Set(ByVal value As Single)
                m_eDickeZusatz = value
            End Set
        End Property

        Private m_eEinstZusatz As Single
        Public Property eEinstZusatz() As Single
            Get
                Return m_eEinstZusatz
            End Get

            Set(ByVal value As Single)
                m_eEinstZusatz = value
            End Set
        End Property

        Private m_eZugabeAufsatz As Single
        Public Property eZugabeAufsatz() As Single
            Get
                Return m_eZugabeAufsatz
            End Get

            Set(ByVal value As Single)
                m_eZugabeAufsatz = value
            End Set
        End Property

        Private m_eAchseFuehrung As Single
        Public Property eAchseFuehrung() As Single
            Get
                Return m_eAchseFuehrung
            End Get

            Set(ByVal value As Single)
                m_eAchseFuehrung = value
            End Set
        End Property

        ''' <summary>
        ''' Upper bound 1 gives exactly two elements.
        ''' </summary>
        Private m_tEckVb(1) As TKKeckverbindung
        Public Property tEckVb() As TKKeckverbindung()
            Get
                Return m_tEckVb
            End Get
            Set(ByVal value As TKKeckverbindung())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_tEckVb.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Copies element by element into the existing two-slot array. Whether the entries
                ' are then shared with the caller depends on whether TKKeckverbindung is a value
                ' or a reference type.
                Array.Copy(value, m_tEckVb, value.Length)
            End Set
        End Property

#End Region


    End Class
End Namespace
