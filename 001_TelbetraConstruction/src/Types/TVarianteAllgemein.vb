' Holds one general variant record for use in TVarianteNt: small fixed-size arrays of
' groove/rebate data per field, a set of Short codes, Boolean switches, and variant numbers and
' names. Every array is created with the instance and is never replaced. Array setters copy
' element by element into the existing array, and array getters hand out the live array, so a
' caller writing to an element changes this object directly. Clone builds a fresh instance through
' the constructor and then copies every value into it, so the copy works on its own arrays.
Option Explicit On
Option Infer Off
Option Strict On

Imports Telbetra.Construction.Text

Namespace Types

    ''' <summary>
    ''' Typ zum Verwendung innerhalb von TVarianteNt Klasse
    ''' </summary>
    Public NotInheritable Class TVarianteAllgemein
        Implements ISimpleCloneable(Of TVarianteAllgemein)

        ''' <summary>
        ''' Die Start Nutnummer für das entsprechende Feld (1 = Fa, 2 = Fi, 3 = Bi)
        ''' </summary>
        Private m_iPtrNF(4) As Short
        ''' <summary>
        ''' Upper bound 4 in both dimensions gives a 5 x 5 array of 25 entries, which is the total
        ''' the tNF setter checks against.
        ''' </summary>
        Private m_tNF(4, 4) As TNutFalzDefinition
        ''' <summary>
        ''' Five entries, indices 0 to 4, the same size as m_iPtrNF, so the two arrays can be
        ''' indexed in parallel.
        ''' </summary>
        Private m_iAnzNF(4) As Short
        Private m_iZulSysFa As Short
        Private m_iZulSysFi As Short
        Private m_iZulSysBi As Short
        Private m_iFlgA As Short
        Private m_iFlgABldI As Short
        Private m_iFlgABldIFw As Short
        Private m_iBldI As Short
        Private m_iBldIFw As Short
        Private m_iBldEinl As Short
        Private m_iBldEinlFw As Short
        Private m_iFlgI As Short
        Private m_iEinlI As Short
        '/ Austauschnut/falz
        Private m_bNutFalzAustausch(4) As Boolean
        Private m_bKeinePruefung As Boolean
        Private m_bVarianteAktiv As Boolean
        Private m_bMitBeschlagFa As Boolean
        Private m_bMitBeschlagBi As Boolean
        Private m_bMitGlasDicke As Boolean
        Private m_bProfilWechsel As Boolean
        '/ 0 = nein / Profil
        '/ x/1J = ja
        '/ 1 = Variantentyp
        Private m_yNeuBerechnung As Byte
        Private m_yIdxGlas As Byte
        ''' <summary>
        ''' Built with the arguments 3 and 11 when the instance is created. Unlike the arrays, this
        ''' object can be replaced as a whole through the sVarNr setter, so it is not fixed for the
        ''' life of the instance.
        ''' </summary>
        Private m_sVarNr As New FixedStringCollection(3, 11)
        ''' <summary>
        ''' Upper bound 3 gives four entries, indices 0 to 3, so sVarBez accepts only four-element
        ''' arrays.
        ''' </summary>
        Private m_sVarBez(3) As String

        ''' <summary>
        ''' The getters used here return the backing arrays themselves, so Utility.Initialize works
        ''' on this instance's own arrays. Clone depends on this constructor having run before it
        ''' copies values in.
        ''' </summary>
        Public Sub New()
            Call Utility.Initialize(iPtrNF, 0S)
            ' tNF is the only array passed without a starting value.
            Call Utility.Initialize(tNF)
            Call Utility.Initialize(iAnzNF, 0S)
            Call Utility.Initialize(bNutFalzAustausch, False)
            Call Utility.Initialize(sVarBez, String.Empty)
        End Sub

        ''' <summary>
        ''' The getter returns the array itself, not a copy. The setter keeps that array and
        ''' overwrites all five entries, so a reference taken earlier from the getter also sees the
        ''' new values. Nothing throws ArgumentNullException, and a length other than 5 throws
        ''' ArgumentOutOfRangeException; in both cases nothing is copied.
        ''' </summary>
        Public Property iPtrNF As Short()
            Get
                Return m_iPtrNF
            End Get
            Set(value As Short())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_iPtrNF.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iPtrNF, value.Length)
            End Set
        End Property

        Public Property tNF As TNutFalzDefinition(,)
            Get
                Return m_tNF
            End Get
            Set(value As TNutFalzDefinition(,))
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Length of a two-dimensional array counts all of its elements, so this compares
                ' totals: a 5 x 5 value (25) passes and a 4 x 4 value (16) is rejected.
                If (m_tNF.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Array.Copy walks multi-dimensional arrays in row-major order, so with matching 5
                ' x 5 shapes every entry lands at the same (row, column) position.
                Array.Copy(value, m_tNF, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Follows the same contract as iPtrNF: the live array comes out, and only a five-entry
        ''' array is accepted, which is then copied in.
        ''' </summary>
        Public Property iAnzNF As Short()
            Get
                Return m_iAnzNF
            End Get
            Set(value As Short())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_iAnzNF.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iAnzNF, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' This and the other Short and Byte properties store any value as given, with no range
        ''' check.
        ''' </summary>
        Public Property iZulSysFa As Short
            Get
                Return m_iZulSysFa
            End Get
            Set(value As Short)
                m_iZulSysFa = value
            End Set
        End Property

        Public Property iZulSysFi As Short
            Get
                Return m_iZulSysFi
            End Get
            Set(value As Short)
                m_iZulSysFi = value
            End Set
        End Property

        Public Property iZulSysBi As Short
            Get
                Return m_iZulSysBi
            End Get
            Set(value As Short)
                m_iZulSysBi = value
            End Set
        End Property

        Public Property iFlgA As Short
            Get
                Return m_iFlgA
            End Get
            Set(value As Short)
                m_iFlgA = value
            End Set
        End Property

        Public Property iFlgABldI As Short
            Get
                Return m_iFlgABldI
            End Get
            Set(value As Short)
                m_iFlgABldI = value
            End Set
        End Property

        Public Property iFlgABldIFw As Short
            Get
                Return m_iFlgABldIFw
            End Get
            Set(value As Short)
                m_iFlgABldIFw = value
            End Set
        End Property

        Public Property iBldI As Short
            Get
                Return m_iBldI
            End Get
            Set(value As Short)
                m_iBldI = value
            End Set
        End Property

        Public Property iBldIFw As Short
            Get
                Return m_iBldIFw
            End Get
            Set(value As Short)
                m_iBldIFw = value
            End Set
        End Property

        Public Property iBldEinl As Short
            Get
                Return m_iBldEinl
            End Get
            Set(value As Short)
                m_iBldEinl = value
            End Set
        End Property

        Public Property iBldEinlFw As Short
            Get
                Return m_iBldEinlFw
            End Get
            Set(value As Short)
                m_iBldEinlFw = value
            End Set
        End Property

        Public Property iFlgI As Short
            Get
                Return m_iFlgI
            End Get
            Set(value As Short)
                m_iFlgI = value
            End Set
        End Property

        Public Property iEinlI As Short
            Get
                Return m_iEinlI
            End Get
            Set(value As Short)
                m_iEinlI = value
            End Set
        End Property

        ''' <summary>
        ''' Follows the same five-entry copy-in contract as iPtrNF.
        ''' </summary>
        Public Property bNutFalzAustausch As Boolean()
            Get
                Return m_bNutFalzAustausch
            End Get
            Set(value As Boolean())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_bNutFalzAustausch.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_bNutFalzAustausch, value.Length)
            End Set
        End Property

        Public Property bKeinePruefung As Boolean
            Get
                Return m_bKeinePruefung
            End Get
            Set(value As Boolean)
                m_bKeinePruefung = value
            End Set
        End Property

        Public Property bVarianteAktiv As Boolean
            Get
                Return m_bVarianteAktiv
            End Get
            Set(value As Boolean)
                m_bVarianteAktiv = value
            End Set
        End Property

        Public Property bMitBeschlagFa As Boolean
            Get
                Return m_bMitBeschlagFa
            End Get
            Set(value As Boolean)
                m_bMitBeschlagFa = value
            End Set
        End Property

        Public Property bMitBeschlagBi As Boolean
            Get
                Return m_bMitBeschlagBi
            End Get
            Set(value As Boolean)
                m_bMitBeschlagBi = value
            End Set
        End Property

        Public Property bMitGlasDicke As Boolean
            Get
                Return m_bMitGlasDicke
            End Get
            Set(value As Boolean)
                m_bMitGlasDicke = value
            End Set
        End Property

        Public Property bProfilWechsel As Boolean
            Get
                Return m_bProfilWechsel
            End Get
            Set(value As Boolean)
                m_bProfilWechsel = value
            End Set
        End Property

        Public Property yNeuBerechnung As Byte
            Get
                Return m_yNeuBerechnung
            End Get
            Set(value As Byte)
                m_yNeuBerechnung = value
            End Set
        End Property

        Public Property yIdxGlas As Byte
            Get
                Return m_yIdxGlas
            End Get
            Set(value As Byte)
                m_yIdxGlas = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the array properties, this setter stores the given object itself instead of
        ''' copying into the existing one. Later changes made through the caller's reference
        ''' therefore show up here. Only Nothing is rejected.
        ''' </summary>
        Public Property sVarNr As FixedStringCollection
            Get
                Return m_sVarNr
            End Get
            Set(value As FixedStringCollection)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sVarNr = value
            End Set
        End Property

        ''' <summary>
        ''' Requires exactly four entries. The individual strings are not checked, so Nothing
        ''' entries inside the array are copied in as they are.
        ''' </summary>
        Public Property sVarBez As String()
            Get
                Return m_sVarBez
            End Get
            Set(value As String())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_sVarBez.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sVarBez, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Makes a copy field by field. A new instance comes from the constructor, arrays are
        ''' copied into the clone's own arrays, and scalars are assigned. A field added to the class
        ''' must also be added here, because nothing copies members automatically.
        ''' </summary>
        Public Function Clone() As TVarianteAllgemein Implements ISimpleCloneable(Of TVarianteAllgemein).Clone
            Dim r As New TVarianteAllgemein()

            ' Writing into r.iPtrNF works because the getter returns r's own backing array. The
            ' length check is not needed, since both arrays hold five entries.
            Array.Copy(iPtrNF, r.iPtrNF, iPtrNF.Length)
            ' The two-dimensional array and, further down, the string array go through
            ' Utility.Clone rather than Array.Copy.
            Utility.Clone(tNF, r.tNF)
            Array.Copy(iAnzNF, r.iAnzNF, iAnzNF.Length)
            r.iZulSysFa = Me.iZulSysFa
            r.iZulSysFi = Me.iZulSysFi
            r.iZulSysBi = Me.iZulSysBi
            r.iFlgA = Me.iFlgA
            r.iFlgABldI = Me.iFlgABldI
            r.iFlgABldIFw = Me.iFlgABldIFw
            r.iBldI = Me.iBldI
            r.iBldIFw = Me.iBldIFw
            r.iBldEinl = Me.iBldEinl
            r.iBldEinlFw = Me.iBldEinlFw
            r.iFlgI = Me.iFlgI
            r.iEinlI = Me.iEinlI
            Array.Copy(bNutFalzAustausch, r.bNutFalzAustausch, bNutFalzAustausch.Length)
            r.bKeinePruefung = Me.bKeinePruefung
            r.bVarianteAktiv = Me.bVarianteAktiv
            r.bMitBeschlagFa = Me.bMitBeschlagFa
            r.bMitBeschlagBi = Me.bMitBeschlagBi
            r.bMitGlasDicke = Me.bMitGlasDicke
            r.bProfilWechsel = Me.bProfilWechsel
            r.yNeuBerechnung = Me.yNeuBerechnung
            r.yIdxGlas = Me.yIdxGlas
            ' Assigns the result of the collection's own Clone rather than the original object,
            ' which the setter would otherwise store by reference in both instances.
            r.sVarNr = Me.sVarNr.Clone()
            Utility.Clone(sVarBez, r.sVarBez)

            Return r
        End Function

    End Class

End Namespace
