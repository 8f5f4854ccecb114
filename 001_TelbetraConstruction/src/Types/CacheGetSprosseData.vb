' Holds one cached record as typed properties: flags, counters, keys and texts, plus fixed-size
' Single, String and Int16 arrays. The string setters refuse Nothing. The array setters refuse
' Nothing or a different length and copy the contents into the existing array, so each array
' object lasts as long as its instance. The constructor prepares all eight arrays. Clone builds a
' new instance through that constructor and then copies every property into it, so the copy works
' on its own arrays.
Imports Telbetra.Framework

Namespace Types
	Public NotInheritable Class CacheGetSprosseData
		Implements ISimpleCloneable(Of CacheGetSprosseData)

#Region "Konstruktoren/Destruktoren"

        ''' <summary>
        ''' Each array field already exists from its declaration, and its String elements would
        ''' otherwise be Nothing. Each is handed to Utility.Initialize with a value of its element
        ''' type: 0.0F, String.Empty or 0S. Scalar strings are not touched here, so those declared
        ''' without an initializer start as Nothing.
        ''' </summary>
        Public Sub New()

            Utility.Initialize(Me.eSzr, 0.0F)
            Utility.Initialize(Me.eDicken, 0.0F)
            Utility.Initialize(Me.sDruckText, String.Empty)
            Utility.Initialize(Me.sFarbeDruckText, String.Empty)
            Utility.Initialize(Me.sLageDruckText, String.Empty)
            Utility.Initialize(Me.sBestellKode, String.Empty)
            Utility.Initialize(Me.iRGB, 0S)
            Utility.Initialize(Me.sRal, String.Empty)

        End Sub

#End Region 'Konstruktoren/Destruktoren

        ''' <summary>
        ''' Auto-properties like this one start at False or 0, have no checks, and are copied by
        ''' value in Clone.
        ''' </summary>
        Public Property bBelegt() As Boolean
        ''' <summary>
        ''' The bound 2 gives three Singles. The getter returns this array itself, so callers can
        ''' change single elements without going through the length check.
        ''' </summary>
        Private m_eSzr(2) As Single
        Public Property eSzr() As Single()
            Get
                Return m_eSzr
            End Get
            Set(value() As Single)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eSzr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, m_eSzr, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' The field starts at String.Empty, and the setter refuses Nothing, so this property can
        ''' never return Nothing.
        ''' </summary>
        Private m_sLieferant As String = String.Empty
        Public Property sLieferant() As String
            Get
                Return m_sLieferant
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sLieferant = value
            End Set
        End Property
        Private m_sSystemSprKey As String = String.Empty
        Public Property sSystemSprKey() As String
            Get
                Return m_sSystemSprKey
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sSystemSprKey = value
            End Set
        End Property
        Private m_sSystemFarbKey As String = String.Empty
        Public Property sSystemFarbKey() As String
            Get
                Return m_sSystemFarbKey
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sSystemFarbKey = value
            End Set
        End Property
        ''' <summary>
        ''' There is no initializer here, so the getter returns Nothing until the first assignment.
        ''' After that, the setter's check keeps the field from going back to Nothing.
        ''' </summary>
        Private m_sSystemFarbInnenKey As String
        Public Property sSystemFarbInnenKey() As String
            Get
                Return m_sSystemFarbInnenKey
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sSystemFarbInnenKey = value
            End Set
        End Property
        ''' <summary>
        ''' Like the inner key, this field starts as Nothing and can only be set to a non-Nothing
        ''' value.
        ''' </summary>
        Private m_sSystemFarbAussenKey As String
        Public Property sSystemFarbAussenKey() As String
            Get
                Return m_sSystemFarbAussenKey
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sSystemFarbAussenKey = value
            End Set
        End Property
        Private m_sSystemLageKey As String = String.Empty
        Public Property sSystemLageKey() As String
            Get
                Return m_sSystemLageKey
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sSystemLageKey = value
            End Set
        End Property
        Public Property bNehmeAbstHalterFarbe() As Boolean
        ''' <summary>
        ''' This field and the next two, m_sAbstFarbeKey and m_sSystemAbstFarbeKey, have no
        ''' initializer, so each reads Nothing until it is assigned.
        ''' </summary>
        Private m_sAbstHalterKey As String
        Public Property sAbstHalterKey() As String
            Get
                Return m_sAbstHalterKey
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sAbstHalterKey = value
            End Set
        End Property
        Private m_sAbstFarbeKey As String
        Public Property sAbstFarbeKey() As String
            Get
                Return m_sAbstFarbeKey
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sAbstFarbeKey = value
            End Set
        End Property
        Private m_sSystemAbstFarbeKey As String
        Public Property sSystemAbstFarbeKey() As String
            Get
                Return m_sSystemAbstFarbeKey
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sSystemAbstFarbeKey = value
            End Set
        End Property
        Public Property iFarbeChanged() As Int16
        ''' <summary>
        ''' These two flags and sFehlerTexte are independent properties; nothing in this class sets
        ''' one from another.
        ''' </summary>
        Public Property bFehlerVorhanden() As Boolean
        Public Property bFehlerAusgegeben() As Boolean
        Private m_sFehlerTexte As String = String.Empty
        Public Property sFehlerTexte() As String
            Get
                Return m_sFehlerTexte
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sFehlerTexte = value
            End Set
        End Property
        Public Property eBreite() As Single
        ''' <summary>
        ''' Three Singles, guarded the same way as eSzr: only an equal-length array is accepted, and
        ''' its values are copied in.
        ''' </summary>
        Private m_eDicken(2) As Single
        Public Property eDicken() As Single()
            Get
                Return m_eDicken
            End Get
            Set(value() As Single)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eDicken.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, m_eDicken, value.Length)
            End Set
        End Property
        Public Property iLageSprosse() As Integer
        Private m_sKey As String = String.Empty
        Public Property sKey() As String
            Get
                Return m_sKey
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sKey = value
            End Set
        End Property
        Private m_sBez As String = String.Empty
        Public Property sBez() As String
            Get
                Return m_sBez
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sBez = value
            End Set
        End Property
        ''' <summary>
        ''' The bound 1 gives two elements. The setter copies the string references into the
        ''' existing array, so replacing an element later in the source array does not affect this
        ''' one.
        ''' </summary>
        Private m_sDruckText(1) As String
        Public Property sDruckText() As String()
            Get
                Return m_sDruckText
            End Get
            Set(value() As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_sDruckText.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, m_sDruckText, value.Length)
            End Set
        End Property
        Private m_sFarbeKey As String = String.Empty
        Public Property sFarbeKey() As String
            Get
                Return m_sFarbeKey
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sFarbeKey = value
            End Set
        End Property
        Private m_sFarbeBez As String = String.Empty
        Public Property sFarbeBez() As String
            Get
                Return m_sFarbeBez
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sFarbeBez = value
            End Set
        End Property
        Private m_sFarbePreisGrp As String = String.Empty
        Public Property sFarbePreisGrp() As String
            Get
                Return m_sFarbePreisGrp
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sFarbePreisGrp = value
            End Set
        End Property
        Private m_sFarbeDruckText(1) As String
        Public Property sFarbeDruckText() As String()
            Get
                Return m_sFarbeDruckText
            End Get
            Set(value() As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_sFarbeDruckText.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, m_sFarbeDruckText, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Unlike sBez and sFarbeBez, this field starts as Nothing, which is why Clone copies it
        ''' through the field.
        ''' </summary>
        Private m_sLageBez As String
        Public Property sLageBez() As String
            Get
                Return m_sLageBez
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sLageBez = value
            End Set
        End Property
        Private m_sLageDruckText(1) As String
        Public Property sLageDruckText() As String()
            Get
                Return m_sLageDruckText
            End Get
            Set(value() As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_sLageDruckText.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, m_sLageDruckText, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' The bound 2 gives three elements, one more than the other string arrays.
        ''' </summary>
        Private m_sBestellKode(2) As String
        Public Property sBestellKode() As String()
            Get
                Return m_sBestellKode
            End Get
            Set(value() As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_sBestellKode.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, m_sBestellKode, value.Length)
            End Set
        End Property
        Public Property iFarbKz() As Int16
        ''' <summary>
        ''' Bounds (1, 2) give a 2-by-3 array of six values. The setter compares total Length, so
        ''' any two-dimensional Int16 array with six elements passes. Array.Copy then fills it
        ''' element by element in row-major order; for example, a 3-by-2 source's third value lands
        ''' at (0, 2).
        ''' </summary>
        Private m_iRGB(1, 2) As Int16
        Public Property iRGB() As Int16(,)
            Get
                Return m_iRGB
            End Get
            Set(value(,) As Int16)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iRGB.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, m_iRGB, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Two elements, set up by the constructor and copied in Clone like the other string
        ''' arrays.
        ''' </summary>
        Private m_sRal(1) As String
        Public Property sRal() As String()
            Get
                Return m_sRal
            End Get
            Set(value() As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_sRal.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, m_sRal, value.Length)
            End Set
        End Property

#Region "Methoden"

        ''' <summary>
        ''' Deep-Clone
        ''' </summary>
        Public Function Clone() As CacheGetSprosseData Implements ISimpleCloneable(Of CacheGetSprosseData).Clone

            ' New runs the constructor, so every array of result exists at its fixed size before
            ' the copies below overwrite its contents.
            Dim result As New CacheGetSprosseData
            result.bBelegt = Me.bBelegt
            ' The copy goes into result's own array through its getter, so the two instances never
            ' share the Single array.
            System.Array.Copy(Me.eSzr, result.eSzr, Me.eSzr.Length)
            ' Most strings are assigned through the setters, which reject Nothing. Those that start
            ' as Nothing are copied through their fields, so they may still be Nothing here.
            result.sLieferant = Me.sLieferant
            result.sSystemSprKey = Me.sSystemSprKey
            result.sSystemFarbKey = Me.sSystemFarbKey
            result.m_sSystemFarbInnenKey = Me.m_sSystemFarbInnenKey
            result.m_sSystemFarbAussenKey = Me.m_sSystemFarbAussenKey
            result.sSystemLageKey = Me.sSystemLageKey
            result.bNehmeAbstHalterFarbe = Me.bNehmeAbstHalterFarbe
            result.m_sAbstHalterKey = Me.m_sAbstHalterKey
            result.m_sAbstFarbeKey = Me.m_sAbstFarbeKey
            result.m_sSystemAbstFarbeKey = Me.m_sSystemAbstFarbeKey
            result.iFarbeChanged = Me.iFarbeChanged
            result.bFehlerVorhanden = Me.bFehlerVorhanden
            result.bFehlerAusgegeben = Me.bFehlerAusgegeben
            result.sFehlerTexte = Me.sFehlerTexte
            result.eBreite = Me.eBreite
            System.Array.Copy(Me.eDicken, result.eDicken, Me.eDicken.Length)
            result.iLageSprosse = Me.iLageSprosse
            result.sKey = Me.sKey
            result.sBez = Me.sBez
            ' The destination is the new instance's own array from its constructor, so the array
            ' object is never shared. Strings cannot be changed in place, so shared elements
            ' cannot leak changes between instances.
            Utility.Clone(Me.sDruckText, result.sDruckText)
            result.sFarbeKey = Me.sFarbeKey
            result.sFarbeBez = Me.sFarbeBez
            result.sFarbePreisGrp = Me.sFarbePreisGrp
            Utility.Clone(Me.sFarbeDruckText, result.sFarbeDruckText)
            result.m_sLageBez = Me.m_sLageBez
            Utility.Clone(Me.sLageDruckText, result.sLageDruckText)
            Utility.Clone(Me.sBestellKode, result.sBestellKode)
            result.iFarbKz = Me.iFarbKz
            ' Copies all six values of the 2-by-3 array in row-major order into result's own
            ' array.
            System.Array.Copy(Me.iRGB, result.iRGB, Me.iRGB.Length)
            Utility.Clone(Me.sRal, result.sRal)

            Return result

        End Function

#End Region 'Methoden

    End Class

End Namespace
