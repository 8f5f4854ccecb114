Namespace Types

    '=======================================================================================
    '	SprossenEingabe
    '=======================================================================================
    Public NotInheritable Class SprossenEingabe
        Inherits Object
        Implements ISimpleCloneable(Of SprossenEingabe)
        Implements IEquatable(Of SprossenEingabe)

        '-----------------------------------------------------------------------------------
        '   Operatoren
        '-----------------------------------------------------------------------------------
        Public Shared Operator =(ByVal left As SprossenEingabe, ByVal right As SprossenEingabe) As Boolean
            ' Two Nothing operands are equal; a Nothing left operand alone gives False.
            Dim result As Boolean = False

            ' The operator delegates to the typed Equals overload of the left operand, so = and
            ' Equals give the same answer whenever left is not Nothing. Example: a left instance
            ' against a Nothing right calls Equals(Nothing), which returns False.
            If (Not ReferenceEquals(left, Nothing)) Then
                result = left.Equals(right)
            Else
                result = ReferenceEquals(right, Nothing)
            End If
            Return result
        End Operator

        Public Shared Operator <>(ByVal left As SprossenEingabe, ByVal right As SprossenEingabe) As Boolean
            ' Always the opposite of =, including when either side is Nothing.
            Dim result As Boolean = False

            If (Not ReferenceEquals(left, Nothing)) Then
                ' This uses the same typed Equals as the = operator, so any change to the field
                ' comparison in Equals changes both operators together.
                result = Not left.Equals(right)
            Else
                result = Not ReferenceEquals(right, Nothing)
            End If
            Return result
        End Operator

        '-----------------------------------------------------------------------------------
        '   Member
        '-----------------------------------------------------------------------------------
        Dim m_jz As Char
        Dim m_kz As Char
        Dim m_bUeberlappend As Boolean
        Dim m_bTeilVerbinden As Boolean
        ''' <summary>
        ''' Like the Char fields around it, this field holds a single value type that Clone copies
        ''' by plain assignment and Equals compares with =.
        ''' </summary>
        Dim m_typeingabe As Int16
        ''' <summary>
        ''' Each array declared with upper bound 2 holds three elements, indices 0 to 2.
        ''' </summary>
        Dim m_anzahl(2) As Int16
        Dim m_variante(2) As Int16
        Dim m_breite(2) As Single
        Dim m_eDicke(2) As Single
        Dim m_qptr(2) As Int16
        ''' <summary>
        ''' Upper bounds 2, 2 and 3 give 3 x 3 x 4 = 36 bytes.
        ''' </summary>
        Dim m_yEckPtr(2, 2, 3) As Byte
        ''' <summary>
        ''' The FixedString setters keep the lengths given here (5, 2 and 5). Replacing a value
        ''' never changes its width.
        ''' </summary>
        Dim m_mitfeld As New Text.FixedString(5)
        ''' <summary>
        ''' Unlike the three FixedString fields, m_mass can be replaced by its setter with a
        ''' caller's collection of any size. Equals loops over this object's Count, not a fixed 3.
        ''' </summary>
        Dim m_mass As New Text.FixedStringCollection(3, 5)
        Dim m_segmanz As New Text.FixedString(2)
        Dim m_segmbreite As New Text.FixedString(5)
        ''' <summary>
        ''' m_ezlage is created here and its setter rejects Nothing, so it is never Nothing. Clone
        ''' and Equals call its members without a null check and rely on that, and the same holds
        ''' for mitfeld, mass, segmanz and segmbreite.
        ''' </summary>
        Dim m_ezlage As New Sprosseneinzellage
        Dim m_sEcke1Nr As Char
        Dim m_sEcke2Nr As Char
        Dim m_sSeite1Nr As Char
        Dim m_sSeite2Nr As Char
        ''' <summary>
        ''' Clone copies each field of this block one by one, and Equals compares each one by one. A
        ''' field added here must be added to both methods, or clones lose it and Equals ignores it.
        ''' </summary>
        Dim m_sVonseiteNr As Char

        '-----------------------------------------------------------------------------------
        '   Konstruktor
        '-----------------------------------------------------------------------------------
        Public Sub New()
            ' Sets every element of the arrays to zero. The Char fields keep their default value
            ' and the flags stay False.
            Utility.Initialize(anzahl, 0S)
            ' Field initializers have already run when this body executes, so the getters used
            ' here return the arrays allocated in the declarations above.
            Utility.Initialize(variante, 0S)
            Utility.Initialize(breite, 0.0!)
            Utility.Initialize(eDicke, 0.0!)
            Utility.Initialize(qptr, 0S)
            Utility.Initialize(yEckPtr, CByte(0))

        End Sub

        '-----------------------------------------------------------------------------------
        '   Eigenschaften
        '-----------------------------------------------------------------------------------

        Public Property jz() As Char
            Get
                Return m_jz
            End Get
            Set(ByVal value As Char)
                m_jz = value
            End Set
        End Property

        Public Property kz() As Char
            Get
                Return m_kz
            End Get
            Set(ByVal value As Char)
                m_kz = value
            End Set
        End Property

        Public Property bUeberlappend() As Boolean
            Get
                Return m_bUeberlappend
            End Get
            Set(ByVal Value As Boolean)
                m_bUeberlappend = Value
            End Set
        End Property

        Public Property bTeilVerbinden() As Boolean
            Get
                Return m_bTeilVerbinden
            End Get
            Set(ByVal Value As Boolean)
                m_bTeilVerbinden = Value
            End Set
        End Property

        Public Property typeingabe() As Int16
            Get
                Return m_typeingabe
            End Get
            Set(ByVal Value As Int16)
                m_typeingabe = Value
            End Set
        End Property

        ''' <summary>
        ''' All five one-dimensional array properties follow one pattern. The getter exposes the
        ''' live array, and the setter copies into it. The array object held by this class is never
        ''' reassigned, so its length stays 3 for the object's whole lifetime.
        ''' </summary>
        Public Property anzahl() As Int16()
            Get
                ' Returns the internal array, so element writes through the getter change this
                ' object directly.
                Return m_anzahl
            End Get
            Set(ByVal value As Int16())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' The length must match exactly. A 3-element array is copied element by element,
                ' while a 2- or 4-element array throws before anything is copied, so m_anzahl
                ' keeps its previous values.
                If (m_anzahl.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Copying rather than storing value keeps the caller's array separate. Later
                ' writes to that array do not reach this object.
                Array.Copy(value, m_anzahl, value.Length)
            End Set
        End Property

        Public Property variante() As Int16()
            Get
                Return m_variante
            End Get
            Set(ByVal value As Int16())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (m_variante.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_variante, value.Length)
            End Set
        End Property

        Public Property breite() As Single()
            Get
                Return m_breite
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (m_breite.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_breite, value.Length)
            End Set
        End Property

        Public Property eDicke() As Single()
            Get
                Return m_eDicke
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (m_eDicke.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eDicke, value.Length)
            End Set
        End Property

        Public Property qptr() As Int16()
            Get
                Return m_qptr
            End Get
            Set(ByVal value As Int16())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (m_qptr.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_qptr, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' The getter hands out the live three-dimensional array, so a write such as yEckPtr(i, j,
        ''' k) = v through the getter changes this object without any check.
        ''' </summary>
        Public Property yEckPtr() As Byte(,,)
            Get
                Return m_yEckPtr
            End Get
            Set(ByVal value As Byte(,,))
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' Only the total element count (36) is checked, not the shape. Array.Copy copies a
                ' multidimensional array in flattened row-major order, so any three-dimensional
                ' byte array with 36 elements is accepted and laid out in that order.
                If (m_yEckPtr.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Example: a value declared as Byte(5, 5, 0) has 6 x 6 x 1 = 36 elements and
                ' passes the check. Its element (0, 1, 0) has flat index 1 and lands in yEckPtr(0,
                ' 0, 1).
                Array.Copy(value, m_yEckPtr, value.Length)
            End Set
        End Property

        Public Property mitfeld() As Text.FixedString
            Get
                Return m_mitfeld
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' A new FixedString of the current length is built, so the caller's instance is
                ' never stored here.
                m_mitfeld = New Text.FixedString(m_mitfeld.Length, value)
            End Set
        End Property


        ''' <summary>
        ''' The getter returns the stored collection itself, so item changes made through it apply
        ''' to this object and to what its Equals compares.
        ''' </summary>
        Public Property mass() As Text.FixedStringCollection
            Get
                Return m_mass
            End Get
            Set(ByVal value As Text.FixedStringCollection)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' The collection is stored as given and shared with the caller. Its dimensions are
                ' not checked against (3, 5).
                m_mass = value
            End Set
        End Property


        Public Property segmanz() As Text.FixedString
            Get
                Return m_segmanz
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_segmanz = New Text.FixedString(m_segmanz.Length, value)
            End Set
        End Property

        Public Property segmbreite() As Text.FixedString
            Get
                Return m_segmbreite
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_segmbreite = New Text.FixedString(m_segmbreite.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the stored instance, so changes made through it alter this object's
        ''' ezlage and therefore its Equals result.
        ''' </summary>
        Public Property ezlage() As Sprosseneinzellage
            Get
                Return m_ezlage
            End Get
            Set(ByVal value As Sprosseneinzellage)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' The instance is stored as given and shared with the caller. Clone of this object
                ' clones it instead.
                m_ezlage = value
            End Set
        End Property


        Public Property sEcke1Nr() As Char
            Get
                Return m_sEcke1Nr
            End Get
            Set(ByVal value As Char)
                m_sEcke1Nr = value
            End Set
        End Property

        Public Property sEcke2Nr() As Char
            Get
                Return m_sEcke2Nr
            End Get
            Set(ByVal value As Char)
                m_sEcke2Nr = value
            End Set
        End Property

        Public Property sSeite1Nr() As Char
            Get
                Return m_sSeite1Nr
            End Get
            Set(ByVal value As Char)
                m_sSeite1Nr = value
            End Set
        End Property

        Public Property sSeite2Nr() As Char
            Get
                Return m_sSeite2Nr
            End Get
            Set(ByVal value As Char)
                m_sSeite2Nr = value
            End Set
        End Property

        Public Property sVonseiteNr() As Char
            Get
                Return m_sVonseiteNr
            End Get
            Set(ByVal value As Char)
                m_sVonseiteNr = value
            End Set
        End Property

        '-----------------------------------------------------------------------------------
        '   Member von ISimpleCloneable
        '-----------------------------------------------------------------------------------
        Public Function Clone() As SprossenEingabe Implements ISimpleCloneable(Of SprossenEingabe).Clone
            ' The new instance's constructor has already zeroed its arrays and created its own
            ' FixedString fields and Sprosseneinzellage. Each assignment below therefore
            ' overwrites a value that already exists.
            Dim data As New SprossenEingabe()

            data.jz = Me.jz
            data.kz = Me.kz
            data.bUeberlappend = Me.bUeberlappend
            data.bTeilVerbinden = Me.bTeilVerbinden
            data.typeingabe = Me.typeingabe
            ' The arrays are written through data's getters into data's own arrays, not through
            ' the setters. The lengths always match because both objects were built from the same
            ' declarations.
            Array.Copy(Me.anzahl, data.anzahl, Me.anzahl.Length)
            Array.Copy(Me.variante, data.variante, Me.variante.Length)
            Array.Copy(Me.breite, data.breite, Me.breite.Length)
            Array.Copy(Me.eDicke, data.eDicke, Me.eDicke.Length)
            Array.Copy(Me.qptr, data.qptr, Me.qptr.Length)
            ' Array.Copy treats the three-dimensional array as flat, so all 36 elements are copied
            ' in one call.
            Array.Copy(Me.yEckPtr, data.yEckPtr, Me.yEckPtr.Length)
            ' Each FixedString clone passes through data's setter, which builds a further
            ' FixedString of data's width. The stored instance is thus neither this object's field
            ' nor the clone itself.
            data.mitfeld = Me.mitfeld.Clone
            ' mass is handled differently: its setter stores the value as given, so the copy keeps
            ' exactly the collection that Me.mass.Clone returned.
            data.mass = Me.mass.Clone
            data.segmanz = Me.segmanz.Clone
            data.segmbreite = Me.segmbreite.Clone
            ' The copy gets its own Sprosseneinzellage, so changing one object's ezlage does not
            ' affect the other.
            data.ezlage = Me.ezlage.Clone
            data.sEcke1Nr = Me.sEcke1Nr
            data.sEcke2Nr = Me.sEcke2Nr
            data.sSeite1Nr = Me.sSeite1Nr
            data.sSeite2Nr = Me.sSeite2Nr
            data.sVonseiteNr = Me.sVonseiteNr

            ' The arrays, the three FixedString fields and ezlage of the returned object were each
            ' copied or cloned above. Writes to them through the clone therefore do not reach this
            ' object.
            Return data
        End Function

        '-----------------------------------------------------------------------------------
        '   Members von System.Object
        '-----------------------------------------------------------------------------------
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim result As Boolean = False

            ' Only an object of exactly this type is compared field by field. Nothing, or any
            ' other type, gives False.
            If (Not ReferenceEquals(obj, Nothing) AndAlso Me.GetType.Equals(obj.GetType)) Then
                ' The cast cannot fail after the type check. With a SprossenEingabe argument, the
                ' call binds to the IEquatable overload below, not back to this method.
                result = Equals(CType(obj, SprossenEingabe))
            End If

            Return result
        End Function

        '-----------------------------------------------------------------------------------
        '   Members von IEquatable(Of SprossenEingabe)
        '-----------------------------------------------------------------------------------
        Public Overloads Function Equals(ByVal other As SprossenEingabe) As Boolean Implements IEquatable(Of SprossenEingabe).Equals
            Dim result As Boolean = False

            ' When other is Nothing, result keeps its initial False and none of the fields are
            ' read.
            If Not ReferenceEquals(other, Nothing) Then
                ' The same instance is equal without comparing fields. Otherwise the terms below
                ' are joined with And, which evaluates every term.
                If (ReferenceEquals(other, Me)) Then
                    result = True
                ElseIf ((other.jz = Me.jz) And
                        (other.kz = Me.kz) And
                        (other.bUeberlappend = Me.bUeberlappend) And
                        (other.bTeilVerbinden = Me.bTeilVerbinden) And
                        (other.typeingabe = Me.typeingabe) And
                        (other.mitfeld = Me.mitfeld) And
                        (other.segmanz = Me.segmanz) And
                        (other.segmbreite = Me.segmbreite) And
                        (other.ezlage.Equals(Me.ezlage)) And
                        (other.sEcke1Nr = Me.sEcke1Nr) And
                        (other.sEcke2Nr = Me.sEcke2Nr) And
                        (other.sSeite1Nr = Me.sSeite1Nr) And
                        (other.sSeite2Nr = Me.sSeite2Nr) And
                        (other.sVonseiteNr = Me.sVonseiteNr)) Then
                    ' True here is provisional. The scalar fields, the FixedString fields and
                    ' ezlage all matched, but the mass items and the arrays still have to match.
                    result = True

                    ' Items of mass are compared pairwise by index, up to this object's item
                    ' count.
                    For i As Int32 = 0 To Me.mass.Count - 1
                        ' mass items are compared with the item type's Equals, whereas mitfeld,
                        ' segmanz and segmbreite above use the = operator of Text.FixedString.
                        If Not (Me.mass.Item(i).Equals(other.mass.Item(i))) Then
                            result = False : Exit For
                        End If
                    Next i
                    ' Each remaining array is checked only while no difference has yet been found.
                    If result = True Then
                        For i As Int32 = 0 To Me.anzahl.Length - 1
                            ' Example: anzahl {1, 2, 3} against {1, 2, 4} matches at indices 0 and
                            ' 1 and fails at 2. result becomes False, so variante, breite, eDicke,
                            ' qptr and yEckPtr are not examined.
                            If (Me.anzahl(i) <> other.anzahl(i)) Then
                                result = False : Exit For
                            End If
                        Next i
                    End If
                    If result = True Then
                        For i As Int32 = 0 To Me.variante.Length - 1
                            If (Me.variante(i) <> other.variante(i)) Then
                                result = False : Exit For
                            End If
                        Next i
                    End If
                    If result = True Then
                        For i As Int32 = 0 To Me.breite.Length - 1
                            ' Single elements use numeric <>, so 0.0 and -0.0 count as equal,
                            ' while a NaN element equals nothing. Two distinct objects holding NaN
                            ' at the same index compare unequal, though an object still equals
                            ' itself through the reference check above.
                            If (Me.breite(i) <> other.breite(i)) Then
                                result = False : Exit For
                            End If
                        Next i
                    End If
                    If result = True Then
                        For i As Int32 = 0 To Me.eDicke.Length - 1
                            If (Me.eDicke(i) <> other.eDicke(i)) Then
                                result = False : Exit For
                            End If
                        Next i
                    End If
                    If result = True Then
                        For i As Int32 = 0 To Me.qptr.Length - 1
                            If (Me.qptr(i) <> other.qptr(i)) Then
                                result = False : Exit For
                            End If
                        Next i
                    End If
                    If result = True Then
                        ' The bounds come from this object's array, which always has the
                        ' dimensions 3, 3 and 4.
                        Dim x As Int32 = Me.yEckPtr.GetLength(0)
                        Dim y As Int32 = Me.yEckPtr.GetLength(1)
                        Dim z As Int32 = Me.yEckPtr.GetLength(2)

                        ' At most 3 x 3 x 4 = 36 element pairs are compared here.
                        For i As Int32 = 0 To x - 1
                            For j As Int32 = 0 To y - 1
                                For k As Int32 = 0 To z - 1
                                    ' The same (i, j, k) index is used on both arrays, so elements
                                    ' are paired by position in all three dimensions.
                                    If (Me.yEckPtr(i, j, k) <> other.yEckPtr(i, j, k)) Then
                                        ' Exit For leaves only the k loop, and the i and j loops
                                        ' keep running. Nothing sets result back to True, so the
                                        ' outcome stays False.
                                        result = False : Exit For
                                    End If
                                Next k
                            Next j
                        Next i
                    End If
                End If
            End If

            ' False is returned for Nothing, for the first differing field or item, and for any
            ' differing array element. True is returned only for the same instance or when every
            ' check above matched.
            Return result
        End Function

    End Class 'SprossenEingabe

End Namespace
