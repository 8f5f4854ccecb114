' One cloneable record class holds a system variant in the KS_BLD_SYSTEM_VAR layout recorded in
' its field comments: index and count fields, a 7 by 5 byte table of packed corner positions,
' three names and two print texts. Scalars pass straight through their properties, and strings
' refuse Nothing. Both arrays keep their backing storage, with setters copying elements in after
' null and length checks. The constructor hands both arrays to Utility.Initialize, and Clone
' builds a new instance through it before copying every value across.
Imports Telbetra.Construction.Text

Namespace Types
    Public NotInheritable Class TKSbldsystemVariante
        Implements ISimpleCloneable(Of TKSbldsystemVariante)

        ''' <summary>
        ''' Index fields store any Short, negatives included; nothing in this class checks them
        ''' against a system list.
        ''' </summary>
        Private m_iPtrAllg As Short
        '   EX-Box: "Systeme" KS_BLD_SYSTEM_VAR
        '0   SHORT    iPtrAllg            'Systemindex (sortiert)

        Private m_iPtrEgBl As Short
        '1   SHORT    iPtrEgBl            'Systemindex nicht sortiert
        'Marke für ein nicht abgearbeitetes System

        Private m_bSystemGedreht As Boolean
        '2   BOOL     bSystemGedreht      'Bei Kopie das System um 90° gedreht (TRUE/FALSE)

        Private m_iProfV As Short
        '3   SHORT    iProfV              'Profilvorrat im Element
        'Zuweisung aus dem Vorrat

        Private m_iProfB As Short
        '4   SHORT    iProfB
        'Zuweisung aus dem Belegten

        Private m_iZptr As Short
        '5   SHORT    iZptr                    'Zusatzprofil im Element
        'Zuweisung aus dem Vorrat

        Private m_iZanz As Short
        '6   SHORT    iZanz

        Private m_yEckPtrPR(6, 4) As Byte
        '7   BYTE     yEckPtrPR[7,5]      'Die Ecke wo sich ein Profil befindet (gepackt)

        Private m_sKbez As String = String.Empty
        '8   STRING   sKbez[40] LEN 610

        Private m_sBez As String = String.Empty
        '9   STRING   sBez[40]  LEN 610
        'Bezeichnung der Variante

        Private m_sSystem As String = String.Empty
        '10  STRING   sSystem[100] LEN 610

        Private m_sDruckText(1) As String
        ''' <summary>
        ''' Two print-text slots, indices 0 and 1; the getter returns the backing array itself, and
        ''' the setter copies exactly two elements into it, rejecting Nothing or any other length.
        ''' </summary>
        Public Property sDruckText As String()
            Get
                Return m_sDruckText
            End Get
            Set(ByVal Value As String())
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_sDruckText.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(Value, m_sDruckText, Value.Length)
            End Set
        End Property

        Public Property iPtrAllg As Short
            Get
                Return m_iPtrAllg
            End Get
            Set(ByVal Value As Short)
                m_iPtrAllg = Value
            End Set
        End Property

        Public Property iPtrEgBl As Short
            Get
                Return m_iPtrEgBl
            End Get
            Set(ByVal Value As Short)
                m_iPtrEgBl = Value
            End Set
        End Property

        Public Property bSystemGedreht As Boolean
            Get
                Return m_bSystemGedreht
            End Get
            Set(ByVal Value As Boolean)
                m_bSystemGedreht = Value
            End Set
        End Property

        Public Property iProfV As Short
            Get
                Return m_iProfV
            End Get
            Set(ByVal Value As Short)
                m_iProfV = Value
            End Set
        End Property

        Public Property iProfB As Short
            Get
                Return m_iProfB
            End Get
            Set(ByVal Value As Short)
                m_iProfB = Value
            End Set
        End Property

        Public Property iZptr As Short
            Get
                Return m_iZptr
            End Get
            Set(ByVal Value As Short)
                m_iZptr = Value
            End Set
        End Property

        Public Property iZanz As Short
            Get
                Return m_iZanz
            End Get
            Set(ByVal Value As Short)
                m_iZanz = Value
            End Set
        End Property

        ''' <summary>
        ''' 7 by 5 table, 35 bytes; Array.Copy treats 2-D arrays as flat row-major sequences, so any
        ''' 35-element 2-D Byte array passes the Length check, e.g. a Byte(4, 6) is accepted and its
        ''' element (1, 0), flat index 7, lands in m_yEckPtrPR(1, 2).
        ''' </summary>
        Public Property yEckPtrPR As Byte(,)
            Get
                Return m_yEckPtrPR
            End Get
            Set(ByVal Value As Byte(,))
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_yEckPtrPR.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(Value, m_yEckPtrPR, Value.Length)
            End Set
        End Property

        Public Property sKbez As String
            Get
                Return m_sKbez
            End Get
            Set(ByVal Value As String)
                ' The three string setters refuse Nothing and the fields start as String.Empty, so
                ' sKbez, sBez and sSystem never hold Nothing.
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sKbez = Value
            End Set
        End Property

        Public Property sBez As String
            Get
                Return m_sBez
            End Get
            Set(ByVal Value As String)
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sBez = Value
            End Set
        End Property

        Public Property sSystem As String
            Get
                Return m_sSystem
            End Get
            Set(ByVal Value As String)
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sSystem = Value
            End Set
        End Property


        Public Function Clone() As TKSbldsystemVariante Implements ISimpleCloneable(Of TKSbldsystemVariante).Clone
            ' The clone's constructor has already allocated its own table and print-text array, so
            ' the copies below fill those instead of sharing this instance's arrays.
            Dim oClone As New TKSbldsystemVariante()
            oClone.iPtrAllg = Me.iPtrAllg
            oClone.iPtrEgBl = Me.iPtrEgBl
            oClone.bSystemGedreht = Me.bSystemGedreht
            oClone.iProfV = Me.iProfV
            oClone.iProfB = Me.iProfB
            oClone.iZptr = Me.iZptr
            oClone.iZanz = Me.iZanz

            ' Copies all 35 bytes; both tables have the same declared size.
            Array.Copy(Me.yEckPtrPR, oClone.yEckPtrPR, Me.yEckPtrPR.Length)

            oClone.sKbez = Me.sKbez
            oClone.sBez = Me.sBez
            oClone.sSystem = Me.sSystem
            ' Print texts go through Utility.Clone into the clone's array, as in the other record
            ' types, not through the sDruckText setter.
            Utility.Clone(Me.sDruckText, oClone.sDruckText)
            Return oClone
        End Function


        ''' <summary>
        ''' Field initializers run first, so both arrays exist here; the table is given Nothing and
        ''' the print texts String.Empty as start values.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(yEckPtrPR, Nothing)
            Utility.Initialize(sDruckText, String.Empty)
        End Sub
    End Class
End Namespace
