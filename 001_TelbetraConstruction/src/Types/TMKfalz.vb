' Holds one Fälze record as mutable fields with fixed-size Single arrays and fixed-width
' FixedStrings, and offers Clone through ISimpleCloneable. Unlike the other record types here, it
' implements no ITransformable. It therefore has no byte serialization, no SizeOf and no
' constructor taking bytes. The array setters copy into the declared arrays, and the string
' setters rebuild values at the declared widths, so the fields keep their sizes.
Namespace Types

    ''' <summary>
    ''' Fälze
    ''' </summary>
    ''' <remarks></remarks>
    Public NotInheritable Class TMKfalz

        Implements ISimpleCloneable(Of TMKfalz)


        Private m_satzart As Short
        Private m_lgtype As Short
        ''' <summary>
        ''' An upper bound of 3 gives x and vs four Singles each. Assigning an array of any other
        ''' length throws ArgumentOutOfRangeException.
        ''' </summary>
        Private m_x(3) As Single
        Private m_vs(3) As Single
        Private m_eRadius As Single
        Private m_iDrehRichtung As Short
        ''' <summary>
        ''' The widths fixed here are 11 for kbez and 8 for skizze. Their setters reuse the current
        ''' Length of each field instead of the width of the assigned value.
        ''' </summary>
        Private m_kbez As New Text.FixedString(11)
        Private m_skizze As New Text.FixedString(8)

        Private Const s_Version As Integer = 1


        ''' <summary>
        ''' Zero-fills the two four-element arrays. The FixedString fields are already created by
        ''' their initializers.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Me.x, 0.0!)
            Utility.Initialize(Me.vs, 0.0!)
        End Sub


        Public Property satzart() As Short
            Get
                Return m_satzart
            End Get
            Set(ByVal value As Short)
                m_satzart = value
            End Set
        End Property

        Public Property lgtype() As Short
            Get
                Return m_lgtype
            End Get
            Set(ByVal value As Short)
                m_lgtype = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the live array, so element writes bypass the setter. The setter
        ''' copies values only after the null check and the length check against four.
        ''' </summary>
        Public Property x() As Single()
            Get
                Return m_x
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_x.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_x, value.Length)
            End Set
        End Property

        Public Property vs() As Single()
            Get
                Return m_vs
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_vs.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_vs, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Eckradius
        ''' </summary>
        ''' <remarks></remarks>
        Public Property eRadius() As Single
            Get
                Return m_eRadius
            End Get
            Set(ByVal value As Single)
                m_eRadius = value
            End Set
        End Property

        Public Property iDrehRichtung() As Short
            Get
                Return m_iDrehRichtung
            End Get
            Set(ByVal value As Short)
                m_iDrehRichtung = value
            End Set
        End Property

        ''' <summary>
        ''' Klartext
        ''' </summary>
        Public Property kbez() As Text.FixedString
            Get
                Return m_kbez
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Replaces the stored object with a new FixedString at m_kbez.Length, so the
                ' caller's instance is never kept.
                m_kbez = New Text.FixedString(m_kbez.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Skizzenhaus
        ''' </summary>
        Public Property skizze() As Text.FixedString
            Get
                Return m_skizze
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_skizze = New Text.FixedString(m_skizze.Length, value)
            End Set
        End Property


        ''' <summary>
        ''' The name Clone is the return variable, filled field by field. Both arrays are copied
        ''' into the new instance's own arrays, so the two objects share no array storage. Each
        ''' FixedString is cloned and then rebuilt again by the setter. A field added to the class
        ''' must also be copied here, or clones silently keep its default.
        ''' </summary>
        Public Overloads Function Clone() As TMKfalz Implements ISimpleCloneable(Of TMKfalz).Clone

            Clone = New TMKfalz
            Clone.satzart = Me.satzart
            Clone.lgtype = Me.lgtype
            Array.Copy(Me.x, Clone.x, Me.x.Length)
            Array.Copy(Me.vs, Clone.vs, Me.vs.Length)
            Clone.eRadius = Me.eRadius
            Clone.iDrehRichtung = Me.iDrehRichtung
            Clone.kbez = Me.kbez.Clone
            Clone.skizze = Me.skizze.Clone

        End Function

    End Class

End Namespace
