' Holds a geometry record of two three-element Single arrays, a pair of Single values, a
' three-element Int16 array and two flags, with a Clone that yields an independent copy. The
' arrays are allocated with the fields and never replaced. The setters copy into them after a
' length check, and Clone copies into the new instance's own arrays. Unlike the transformable
' types, this record has no byte serialization.
Namespace Types

    '=======================================================================================
    '	Sprossendaten
    '=======================================================================================
    Public NotInheritable Class Sprossendaten
        Inherits Object
        Implements ISimpleCloneable(Of Sprossendaten)

        '-----------------------------------------------------------------------------------
        '   Member
        '-----------------------------------------------------------------------------------
        Dim m_ePx(2) As Single
        Dim m_ePy(2) As Single
        Dim m_eKSx As Single
        Dim m_eKSy As Single
        ''' <summary>
        ''' Upper bound 2 gives three elements, matching ePx and ePy; all three array setters
        ''' require that exact length.
        ''' </summary>
        Dim m_iAnsSnr(2) As Int16
        Dim m_bYspr As Boolean
        Dim m_bSprGehrung As Boolean


        '-----------------------------------------------------------------------------------
        '   Konstruktor
        '-----------------------------------------------------------------------------------
        Public Sub New()
            ' Works on the stored arrays through the getters; 0S makes the value an Int16 so it
            ' matches the element type of iAnsSnr.
            Utility.Initialize(ePx, 0.0!)
            Utility.Initialize(ePy, 0.0!)
            Utility.Initialize(iAnsSnr, 0S)
        End Sub

        '-----------------------------------------------------------------------------------
        '   Eigenschaften
        '-----------------------------------------------------------------------------------
        Public Property ePx() As Single()
            Get
                Return m_ePx
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' Example: a four-element array throws ArgumentOutOfRangeException here and leaves
                ' all three stored values as they were.
                If (m_ePx.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' An element copy, so the stored array stays owned by this instance and the
                ' caller's array is not referenced afterwards.
                Array.Copy(value, m_ePx, value.Length)
            End Set
        End Property

        Public Property ePy() As Single()
            Get
                Return m_ePy
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (m_ePy.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_ePy, value.Length)
            End Set
        End Property

        Public Property eKSx() As Single
            Get
                Return m_eKSx
            End Get
            Set(ByVal value As Single)
                m_eKSx = value
            End Set
        End Property

        Public Property eKSy() As Single
            Get
                Return m_eKSy
            End Get
            Set(ByVal value As Single)
                m_eKSy = value
            End Set
        End Property

        Public Property iAnsSnr() As Int16()
            Get
                ' Returns the stored array itself; writing an element through it changes this
                ' record without passing the setter's checks.
                Return m_iAnsSnr
            End Get
            Set(ByVal value As Int16())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (m_iAnsSnr.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Copies all three Int16 values in place, so an array object returned by an
                ' earlier getter call stays valid and sees the new values.
                Array.Copy(value, m_iAnsSnr, value.Length)
            End Set
        End Property

        Public Property bYspr() As Boolean
            Get
                Return m_bYspr
            End Get
            Set(ByVal value As Boolean)
                m_bYspr = value
            End Set
        End Property

        Public Property bSprGehrung() As Boolean
            Get
                Return m_bSprGehrung
            End Get
            Set(ByVal value As Boolean)
                m_bSprGehrung = value
            End Set
        End Property


        '-----------------------------------------------------------------------------------
        '   Member von ISimpleCloneable
        '-----------------------------------------------------------------------------------
        Public Function Clone() As Sprossendaten Implements ISimpleCloneable(Of Sprossendaten).Clone
            Dim data As New Sprossendaten()

            ' Writes into the fresh instance's own arrays rather than assigning through the
            ' setters; the lengths agree, so no check is needed. The scalars and flags are value
            ' types and copy by plain assignment.
            Array.Copy(Me.ePx, data.ePx, Me.ePx.Length)
            Array.Copy(Me.ePy, data.ePy, Me.ePy.Length)
            data.eKSx = Me.eKSx
            data.eKSy = Me.eKSy
            Array.Copy(Me.iAnsSnr, data.iAnsSnr, Me.iAnsSnr.Length)
            data.bYspr = Me.bYspr
            data.bSprGehrung = Me.bSprGehrung

            Return data
        End Function
    End Class 'Sprossendaten

End Namespace
