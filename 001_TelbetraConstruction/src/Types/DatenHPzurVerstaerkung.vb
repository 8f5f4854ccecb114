' Holds three three-element Single arrays, a three-element Int16 array, a set of Boolean switches,
' several Int16 values and two strings, and Clone yields an independent copy. Array setters
' enforce the fixed length and copy into the existing array. String fields start as String.Empty
' and their setters reject Nothing, so no array or string property is ever Nothing. The
' constructor hands the four arrays to Utility.Initialize. Clone builds a new instance through
' that constructor, then overwrites every field from the source, copying arrays element by
' element.
Option Explicit On
Option Strict On
Option Infer Off

Namespace Types
    Public NotInheritable Class DatenHPzurVerstaerkung
        Implements ISimpleCloneable(Of DatenHPzurVerstaerkung)

#Region " Constructor "
        ''' <summary>
        ''' The arrays are already three elements long from their declarations. Each is passed to
        ''' Utility.Initialize with a zero of its element type; CType makes the last value an Int16
        ''' to match iIdxFalzKz.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(eGF, 0.0F)
            Utility.Initialize(eFF, 0.0F)
            Utility.Initialize(eGP, 0.0F)
            Utility.Initialize(iIdxFalzKz, CType(0, Int16))
        End Sub
#End Region

#Region " ISimpleCloneable "
        Public Function Clone() As DatenHPzurVerstaerkung Implements ISimpleCloneable(Of DatenHPzurVerstaerkung).Clone
            Dim obj As New DatenHPzurVerstaerkung
            ' Element copies into obj's own arrays, which its constructor already sized to three,
            ' so the clone shares no array with this instance.
            Array.Copy(eGF, obj.eGF, eGF.Length)
            Array.Copy(eFF, obj.eFF, eFF.Length)
            Array.Copy(eGP, obj.eGP, eGP.Length)
            ' Single, Int16 and Boolean are value types and strings are immutable, so plain
            ' assignment gives the clone values independent of the source.
            obj.ePruefLgVst = ePruefLgVst
            obj.bSenkrecht = bSenkrecht
            obj.bBldAnKoppl = bBldAnKoppl
            obj.bGenerellVerstaerken = bGenerellVerstaerken
            obj.bVerstaerkenBeiRolladen = bVerstaerkenBeiRolladen
            obj.bVerstaerkenBeiKopplung = bVerstaerkenBeiKopplung
            obj.bRasterAuswerten = bRasterAuswerten
            obj.bZuschnittAbrunden = bZuschnittAbrunden
            obj.bGeruestEntartet = bGeruestEntartet
            obj.iWasBermod = iWasBermod
            obj.iStdPtr = iStdPtr
            Array.Copy(iIdxFalzKz, obj.iIdxFalzKz, iIdxFalzKz.Length)
            obj.iFeldNr = iFeldNr
            obj.bVerbund = bVerbund
            obj.iIdxSeite = iIdxSeite
            ' Goes through the setter, which accepts the value because the source string is never
            ' Nothing.
            obj.sVsTabBes = sVsTabBes
            obj.sVstVar = sVstVar
            Return obj
        End Function
#End Region


#Region "Properties"
        ''' <summary>
        ''' Upper bound 2 gives three elements, indices 0 to 2. eFF, eGP and iIdxFalzKz use the same
        ''' length.
        ''' </summary>
        Private m_eGF(2) As Single
        Public Property eGF() As Single()
            Get
                Return m_eGF
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' A two- or four-element array throws ArgumentOutOfRangeException; only length
                ' three is taken.
                If m_eGF.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Copies the values into the existing array. A reference read earlier from eGF
                ' therefore sees the new values, and the caller's array stays separate.
                Array.Copy(value, m_eGF, value.Length)
            End Set
        End Property

        Private m_eFF(2) As Single
        Public Property eFF() As Single()
            Get
                Return m_eFF
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_eFF.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_eFF, value.Length)
            End Set
        End Property

        Private m_eGP(2) As Single
        Public Property eGP() As Single()
            Get
                Return m_eGP
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_eGP.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_eGP, value.Length)
            End Set
        End Property

        Private m_ePruefLgVst As Single
        Public Property ePruefLgVst() As Single
            Get
                Return m_ePruefLgVst
            End Get

            Set(ByVal value As Single)
                m_ePruefLgVst = value
            End Set
        End Property

        ''' <summary>
        ''' Booleans start as False; the constructor does not touch them.
        ''' </summary>
        Private m_bSenkrecht As Boolean
        Public Property bSenkrecht() As Boolean
            Get
                Return m_bSenkrecht
            End Get

            Set(ByVal value As Boolean)
                m_bSenkrecht = value
            End Set
        End Property

        Private m_bBldAnKoppl As Boolean
        Public Property bBldAnKoppl() As Boolean
            Get
                Return m_bBldAnKoppl
            End Get

            Set(ByVal value As Boolean)
                m_bBldAnKoppl = value
            End Set
        End Property

        Private m_bGenerellVerstaerken As Boolean
        Public Property bGenerellVerstaerken() As Boolean
            Get
                Return m_bGenerellVerstaerken
            End Get

            Set(ByVal value As Boolean)
                m_bGenerellVerstaerken = value
            End Set
        End Property

        Private m_bVerstaerkenBeiRolladen As Boolean
        Public Property bVerstaerkenBeiRolladen() As Boolean
            Get
                Return m_bVerstaerkenBeiRolladen
            End Get

            Set(ByVal value As Boolean)
                m_bVerstaerkenBeiRolladen = value
            End Set
        End Property

        Private m_bVerstaerkenBeiKopplung As Boolean
        Public Property bVerstaerkenBeiKopplung() As Boolean
            Get
                Return m_bVerstaerkenBeiKopplung
            End Get

            Set(ByVal value As Boolean)
                m_bVerstaerkenBeiKopplung = value
            End Set
        End Property

        Private m_bRasterAuswerten As Boolean
        Public Property bRasterAuswerten() As Boolean
            Get
                Return m_bRasterAuswerten
            End Get

            Set(ByVal value As Boolean)
                m_bRasterAuswerten = value
            End Set
        End Property

        Private m_bZuschnittAbrunden As Boolean
        Public Property bZuschnittAbrunden() As Boolean
            Get
                Return m_bZuschnittAbrunden
            End Get

            Set(ByVal value As Boolean)
                m_bZuschnittAbrunden = value
            End Set
        End Property

        Private m_bGeruestEntartet As Boolean
        Public Property bGeruestEntartet() As Boolean
            Get
                Return m_bGeruestEntartet
            End Get

            Set(ByVal value As Boolean)
                m_bGeruestEntartet = value
            End Set
        End Property

        Private m_iWasBermod As Int16
        Public Property iWasBermod() As Int16
            Get
                Return m_iWasBermod
            End Get

            Set(ByVal value As Int16)
                m_iWasBermod = value
            End Set
        End Property

        Private m_iStdPtr As Int16
        Public Property iStdPtr() As Int16
            Get
                Return m_iStdPtr
            End Get

            Set(ByVal value As Int16)
                m_iStdPtr = value
            End Set
        End Property

        ''' <summary>
        ''' Three Int16 entries, the only integer array here. Clone copies it with Array.Copy, like
        ''' the Single arrays.
        ''' </summary>
        Private m_iIdxFalzKz(2) As Int16
        Public Property iIdxFalzKz() As Int16()
            Get
                Return m_iIdxFalzKz
            End Get
            Set(ByVal value As Int16())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_iIdxFalzKz.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iIdxFalzKz, value.Length)
            End Set
        End Property

        Private m_iFeldNr As Int16
        Public Property iFeldNr() As Int16
            Get
                Return m_iFeldNr
            End Get

            Set(ByVal value As Int16)
                m_iFeldNr = value
            End Set
        End Property

        Private m_bVerbund As Boolean
        Public Property bVerbund() As Boolean
            Get
                Return m_bVerbund
            End Get

            Set(ByVal value As Boolean)
                m_bVerbund = value
            End Set
        End Property

        Private m_iIdxSeite As Int16
        Public Property iIdxSeite() As Int16
            Get
                Return m_iIdxSeite
            End Get

            Set(ByVal value As Int16)
                m_iIdxSeite = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as String.Empty and the setter rejects Nothing, so readers need no null check.
        ''' </summary>
        Private m_sVsTabBes As String = String.Empty
        Public Property sVsTabBes() As String
            Get
                Return m_sVsTabBes
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sVsTabBes = value
            End Set
        End Property

        ''' <summary>
        ''' Same non-null rule as sVsTabBes: it starts as String.Empty and Nothing is refused.
        ''' </summary>
        Private m_sVstVar As String = String.Empty
        Public Property sVstVar() As String
            Get
                Return m_sVstVar
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sVstVar = value
            End Set
        End Property

#End Region

    End Class
End Namespace
