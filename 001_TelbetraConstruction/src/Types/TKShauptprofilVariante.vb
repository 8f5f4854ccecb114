' Keeps one variant record as private fields behind explicit property pairs, plus a two-element
' text array, and can duplicate itself. The constructor prepares the text array, the properties
' read and write the fields, and Clone rebuilds a fresh instance from the current property values.
' Scalar properties accept any value of their type and string properties refuse Nothing. The array
' property keeps one fixed array for the life of the object and only ever changes its contents.
Namespace Types
    Public NotInheritable Class TKShauptprofilVariante
        Implements ISimpleCloneable(Of TKShauptprofilVariante)

        ''' <summary>
        ''' The Short fields include name pairs such as iBpptr/iBpanz, iVbkompptr/iVbkompanz,
        ''' iIxptr/iIxanz, iZptr/iZanz and iTptr/iTanz. Nothing in this class ties the two values of
        ''' a pair together, so any combination can be stored.
        ''' </summary>
        Private m_iVarNr As Integer
        Private m_iPtrEgBl As Short
        Private m_iPtrHP As Short
        Private m_bIstProfilBgrp As Boolean
        Private m_bIstPivotFaehig As Boolean
        Private m_iPtrLiefVar As Short
        Private m_iPtrAusf As Short
        Private m_iPtrDz As Short
        Private m_iBpptr As Short
        Private m_iBpanz As Short
        Private m_iVbkompptr As Short
        Private m_iVbkompanz As Short
        Private m_iIxptr As Short
        Private m_iIxanz As Short
        Private m_iZptr As Short
        Private m_iZanz As Short
        Private m_iTptr As Short
        Private m_iTanz As Short
        Private m_sKbez As String = String.Empty
        Private m_sBez As String = String.Empty
        ''' <summary>
        ''' Declared with bounds 0 To 1, so the array holds exactly two elements, which are Nothing
        ''' until the constructor runs. That length is the fixed size every assignment to sDruckText
        ''' must match.
        ''' </summary>
        Private m_sDruckText(0 To 1) As String
        Private m_sBestellkode As String = String.Empty
        Private m_sEankode As String = String.Empty

        ''' <summary>
        ''' Hands the two-element text array to Initialize with String.Empty as the value. The field
        ''' initialisers have already allocated the array by the time this runs, and Clone relies on
        ''' this constructor to give each copy its own array.
        ''' </summary>
        Sub New()
            Initialize(Me.sDruckText, String.Empty)
        End Sub


        ''' <summary>
        ''' Each scalar property passes straight through to its field with no range check, so
        ''' negative or zero Short values are stored exactly as given.
        ''' </summary>
        Public Property iVarNr() As Integer
            Get
                Return m_iVarNr
            End Get
            Set(ByVal Value As Integer)
                m_iVarNr = Value
            End Set
        End Property

        Public Property iPtrEgBl() As Short
            Get
                Return m_iPtrEgBl
            End Get
            Set(ByVal Value As Short)
                m_iPtrEgBl = Value
            End Set
        End Property

        Public Property iPtrHP() As Short
            Get
                Return m_iPtrHP
            End Get
            Set(ByVal Value As Short)
                m_iPtrHP = Value
            End Set
        End Property

        Public Property bIstProfilBgrp() As Boolean
            Get
                Return m_bIstProfilBgrp
            End Get
            Set(ByVal Value As Boolean)
                m_bIstProfilBgrp = Value
            End Set
        End Property

        Public Property bIstPivotFaehig() As Boolean
            Get
                Return m_bIstPivotFaehig
            End Get
            Set(ByVal Value As Boolean)
                m_bIstPivotFaehig = Value
            End Set
        End Property

        Public Property iPtrLiefVar() As Short
            Get
                Return m_iPtrLiefVar
            End Get
            Set(ByVal Value As Short)
                m_iPtrLiefVar = Value
            End Set
        End Property

        Public Property iPtrAusf() As Short
            Get
                Return m_iPtrAusf
            End Get
            Set(ByVal Value As Short)
                m_iPtrAusf = Value
            End Set
        End Property

        Public Property iPtrDz() As Short
            Get
                Return m_iPtrDz
            End Get
            Set(ByVal Value As Short)
                m_iPtrDz = Value
            End Set
        End Property

        Public Property iBpptr() As Short
            Get
                Return m_iBpptr
            End Get
            Set(ByVal Value As Short)
                m_iBpptr = Value
            End Set
        End Property

        Public Property iBpanz() As Short
            Get
                Return m_iBpanz
            End Get
            Set(ByVal Value As Short)
                m_iBpanz = Value
            End Set
        End Property

        Public Property iVbkompptr() As Short
            Get
                Return m_iVbkompptr
            End Get
            Set(ByVal Value As Short)
                m_iVbkompptr = Value
            End Set
        End Property

        Public Property iVbkompanz() As Short
            Get
                Return m_iVbkompanz
            End Get
            Set(ByVal Value As Short)
                m_iVbkompanz = Value
            End Set
        End Property

        Public Property iIxptr() As Short
            Get
                Return m_iIxptr
            End Get
            Set(ByVal Value As Short)
                m_iIxptr = Value
            End Set
        End Property

        Public Property iIxanz() As Short
            Get
                Return m_iIxanz
            End Get
            Set(ByVal Value As Short)
                m_iIxanz = Value
            End Set
        End Property

        Public Property iZptr() As Short
            Get
                Return m_iZptr
            End Get
            Set(ByVal Value As Short)
                m_iZptr = Value
            End Set
        End Property

        Public Property iZanz() As Short
            Get
                Return m_iZanz
            End Get
            Set(ByVal Value As Short)
                m_iZanz = Value
            End Set
        End Property

        Public Property iTptr() As Short
            Get
                Return m_iTptr
            End Get
            Set(ByVal Value As Short)
                m_iTptr = Value
            End Set
        End Property

        Public Property iTanz() As Short
            Get
                Return m_iTanz
            End Get
            Set(ByVal Value As Short)
                m_iTanz = Value
            End Set
        End Property

        Public Property sKbez() As String
            Get
                Return m_sKbez
            End Get
            Set(ByVal Value As String)
                ' Every string property here refuses Nothing and its field starts as String.Empty,
                ' so none of the four string getters can return Nothing.
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sKbez = Value
            End Set
        End Property

        Public Property sBez() As String
            Get
                Return m_sBez
            End Get
            Set(ByVal Value As String)
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sBez = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter hands out the internal array itself. A caller that writes sDruckText(0)
        ''' therefore changes this object directly, without going through the setter's checks.
        ''' </summary>
        Public Property sDruckText() As String()
            Get
                Return m_sDruckText
            End Get
            Set(ByVal Value As String())
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Only an array of exactly two elements is accepted. For example, assigning a
                ' three-element array throws ArgumentOutOfRangeException before anything is
                ' copied, leaving the old texts intact.
                If (m_sDruckText.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Elements are copied into the existing array instead of storing the caller's
                ' array. Later changes to the caller's array therefore do not reach this object,
                ' and references obtained earlier from the getter stay current.
                Array.Copy(Value, m_sDruckText, Value.Length)
            End Set
        End Property

        Public Property sBestellkode() As String
            Get
                Return m_sBestellkode
            End Get
            Set(ByVal Value As String)
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sBestellkode = Value
            End Set
        End Property

        Public Property sEankode() As String
            Get
                Return m_sEankode
            End Get
            Set(ByVal Value As String)
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sEankode = Value
            End Set
        End Property

        ''' <summary>
        ''' The new instance comes from the parameterless constructor, so it already owns a separate
        ''' two-element text array. The scalar and string values are then copied through the
        ''' setters, where the null guards cannot fire because the source getters never return
        ''' Nothing.
        ''' </summary>
        Public Function Clone() As TKShauptprofilVariante Implements ISimpleCloneable(Of TKShauptprofilVariante).Clone
            Dim rReturn As New TKShauptprofilVariante

            rReturn.iVarNr = Me.iVarNr
            rReturn.iPtrEgBl = Me.iPtrEgBl
            rReturn.iPtrHP = Me.iPtrHP
            rReturn.bIstProfilBgrp = Me.bIstProfilBgrp
            rReturn.bIstPivotFaehig = Me.bIstPivotFaehig
            rReturn.iPtrLiefVar = Me.iPtrLiefVar
            rReturn.iPtrAusf = Me.iPtrAusf
            rReturn.iPtrDz = Me.iPtrDz
            rReturn.iBpptr = Me.iBpptr
            rReturn.iBpanz = Me.iBpanz
            rReturn.iVbkompptr = Me.iVbkompptr
            rReturn.iVbkompanz = Me.iVbkompanz
            rReturn.iIxptr = Me.iIxptr
            rReturn.iIxanz = Me.iIxanz
            rReturn.iZptr = Me.iZptr
            rReturn.iZanz = Me.iZanz
            rReturn.iTptr = Me.iTptr
            rReturn.iTanz = Me.iTanz
            rReturn.sKbez = Me.sKbez
            rReturn.sBez = Me.sBez
            ' The text array is handed to Utility.Clone together with the copy's own array instead
            ' of being assigned through the property. Either way, the copy keeps the array
            ' instance its constructor created, because the setter only copies contents.
            Utility.Clone(Me.sDruckText, rReturn.sDruckText)
            rReturn.sBestellkode = Me.sBestellkode
            rReturn.sEankode = Me.sEankode

            Return rReturn
        End Function

    End Class
End Namespace
