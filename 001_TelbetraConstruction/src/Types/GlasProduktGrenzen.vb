' Keeps a flag, two two-element Int16 arrays, a two-element Single array and two scalars, and
' copies them into a new instance on Clone. The arrays are created once with the object and never
' replaced. The constructor hands each array to Utility.Initialize, the setters copy values into
' them, and Clone copies element by element into the new object's own arrays. Callers therefore
' see the same array objects for the whole life of an instance.
Namespace Types

    Public NotInheritable Class GlasProduktGrenzen
        Implements ISimpleCloneable(Of GlasProduktGrenzen)


        ''' <summary>
        ''' 0S is a Short literal and 0.0F a Single literal, so each default passed to
        ''' Utility.Initialize has the element type of its array.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Me.m_iZulBreite, 0S)
            Utility.Initialize(Me.m_iZulHoehe, 0S)
            Utility.Initialize(Me.m_eSverh, 0.0F)
        End Sub


        Private m_bCheckGrenzen As Boolean
        Public Property bCheckGrenzen() As Boolean
            Get
                Return Me.m_bCheckGrenzen
            End Get
            Set(ByVal value As Boolean)
                Me.m_bCheckGrenzen = value
            End Set
        End Property

        ''' <summary>
        ''' New Int16(1) {} makes two elements, indices 0 and 1, because Visual Basic sizes arrays
        ''' by upper bound. ReadOnly only fixes which array the field points to, so anyone holding
        ''' the getter's result can still change its elements.
        ''' </summary>
        Private ReadOnly m_iZulBreite As Int16() = New Int16(1) {}
        Public Property iZulBreite() As Int16()
            Get
                Return Me.m_iZulBreite
            End Get
            Set(ByVal value As Int16())
                ' The setter never swaps the array; it copies into the existing one. An array of
                ' length 3 is rejected with ArgumentOutOfRangeException because the field always
                ' has 2 elements.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                ElseIf (Me.m_iZulBreite.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iZulBreite, value.Length)
            End Set
        End Property

        Private ReadOnly m_iZulHoehe As Int16() = New Int16(1) {}
        Public Property iZulHoehe() As Int16()
            Get
                Return Me.m_iZulHoehe
            End Get
            Set(ByVal value As Int16())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                ElseIf (Me.m_iZulHoehe.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iZulHoehe, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Also two elements, so eSverh(0) and eSverh(1) are the only valid indices.
        ''' </summary>
        Private ReadOnly m_eSverh As Single() = New Single(1) {}
        Public Property eSverh() As Single()
            Get
                Return Me.m_eSverh
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                ElseIf (Me.m_eSverh.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_eSverh, value.Length)
            End Set
        End Property

        Private m_iKante As Int16
        Public Property iKante() As Int16
            Get
                Return Me.m_iKante
            End Get
            Set(ByVal value As Int16)
                Me.m_iKante = value
            End Set
        End Property

        Private m_EOberfl As Single
        Public Property eOberfl() As Single
            Get
                Return Me.m_EOberfl
            End Get
            Set(ByVal value As Single)
                Me.m_EOberfl = value
            End Set
        End Property


        ''' <summary>
        ''' The copy is built with its own constructor first, so it already owns fresh arrays.
        ''' Array.Copy then overwrites their values, and later changes to this instance's array
        ''' elements do not reach the copy. The lengths always agree because both sides are fixed at
        ''' two.
        ''' </summary>
        Public Overloads Function Clone() As GlasProduktGrenzen Implements ISimpleCloneable(Of GlasProduktGrenzen).Clone
            Dim o As GlasProduktGrenzen = New GlasProduktGrenzen()
            o.bCheckGrenzen = Me.bCheckGrenzen
            Array.Copy(Me.iZulBreite, o.iZulBreite, Me.iZulBreite.Length)
            Array.Copy(Me.iZulHoehe, o.iZulHoehe, Me.iZulHoehe.Length)
            Array.Copy(Me.eSverh, o.eSverh, Me.eSverh.Length)
            o.iKante = Me.iKante
            o.eOberfl = Me.eOberfl

            Return o
        End Function

    End Class

End Namespace
