' Holds three Char values, Single coordinates and a width, a nested echtkoord, a three-element
' Short array and several Short values, and can copy itself. It has no byte-array conversion.
' Clone copies the value fields directly, clones tNorm and copies vbptr element-wise, so the copy
' does not share the source's vbptr array. tNorm is never Nothing, because it is created by its
' initializer and the setter refuses Nothing.
Imports Telbetra.Construction.IO
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class Tvorsatzrahmenseite : Implements ISimpleCloneable(Of Tvorsatzrahmenseite)

#Region " m_kz As Char "

        ''' <summary>
        ''' kz, typ and kurs are single Char values with no checks on which characters they hold.
        ''' </summary>
        Private m_kz As Char

        Public Property kz() As Char
            Get
                Return m_kz
            End Get
            Set(ByVal value As Char)
                m_kz = value
            End Set
        End Property

#End Region

#Region " m_typ As Char "

        Private m_typ As Char

        Public Property typ() As Char
            Get
                Return m_typ
            End Get
            Set(ByVal value As Char)
                m_typ = value
            End Set
        End Property

#End Region

#Region " m_kurs As Char "

        Private m_kurs As Char

        Public Property kurs() As Char
            Get
                Return m_kurs
            End Get
            Set(ByVal value As Char)
                m_kurs = value
            End Set
        End Property

#End Region

#Region " m_ax As Single "

        Private m_ax As Single

        Public Property ax() As Single
            Get
                Return m_ax
            End Get
            Set(ByVal value As Single)
                m_ax = value
            End Set
        End Property

#End Region

#Region " m_ay As Single "

        Private m_ay As Single

        Public Property ay() As Single
            Get
                Return m_ay
            End Get
            Set(ByVal value As Single)
                m_ay = value
            End Set
        End Property

#End Region

#Region " m_tNorm As echtkoord "

        ''' <summary>
        ''' Starts with its own echtkoord, so tNorm is never Nothing, and the setter keeps that
        ''' rule.
        ''' </summary>
        Private m_tNorm As New echtkoord

        Public Property tNorm() As echtkoord
            Get
                Return m_tNorm
            End Get
            Set(ByVal value As echtkoord)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Stores the caller's object, not a copy, so later changes to it show up here;
                ' Clone, by contrast, calls tNorm.Clone.
                m_tNorm = value
            End Set
        End Property

#End Region

#Region " m_vbptr As Short() "

        ''' <summary>
        ''' Three slots, indices 0 to 2. The length is fixed for the life of the instance, because
        ''' the setter copies into this array.
        ''' </summary>
        Private m_vbptr As Short() = New Short(2) {}

        Public Property vbptr() As Short()
            Get
                ' Returns the internal array, so element writes by callers skip the setter's
                ' checks.
                Return m_vbptr
            End Get
            Set(ByVal value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Any array whose length is not three throws ArgumentOutOfRangeException; for
                ' example, New Short(3) {} has four elements and is refused.
                If m_vbptr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Copies the values into the existing array, so the caller's array is not kept.
                Array.Copy(value, m_vbptr, value.Length)
            End Set
        End Property

#End Region

#Region " m_wptr As Short "

        Private m_wptr As Short

        Public Property wptr() As Short
            Get
                Return m_wptr
            End Get
            Set(ByVal value As Short)
                m_wptr = value
            End Set
        End Property

#End Region

#Region " m_breite As Single "

        Private m_breite As Single

        Public Property breite() As Single
            Get
                Return m_breite
            End Get
            Set(ByVal value As Single)
                m_breite = value
            End Set
        End Property

#End Region

#Region " m_ix As Single "

        Private m_ix As Single

        Public Property ix() As Single
            Get
                Return m_ix
            End Get
            Set(ByVal value As Single)
                m_ix = value
            End Set
        End Property

#End Region

#Region " m_iy As Single "

        Private m_iy As Single

        Public Property iy() As Single
            Get
                Return m_iy
            End Get
            Set(ByVal value As Single)
                m_iy = value
            End Set
        End Property

#End Region

#Region " m_stdptr As Short "

        Private m_stdptr As Short

        Public Property stdptr() As Short
            Get
                Return m_stdptr
            End Get
            Set(ByVal value As Short)
                m_stdptr = value
            End Set
        End Property

#End Region

#Region " m_ptr As Short "

        Private m_ptr As Short

        Public Property ptr() As Short
            Get
                Return m_ptr
            End Get
            Set(ByVal value As Short)
                m_ptr = value
            End Set
        End Property

#End Region

#Region " m_iPtrZP As Short "

        Private m_iPtrZP As Short

        Public Property iPtrZP() As Short
            Get
                Return m_iPtrZP
            End Get
            Set(ByVal value As Short)
                m_iPtrZP = value
            End Set
        End Property

#End Region

#Region " m_iSnr As Short "

        Private m_iSnr As Short

        Public Property iSnr() As Short
            Get
                Return m_iSnr
            End Get
            Set(ByVal value As Short)
                m_iSnr = value
            End Set
        End Property

#End Region

#Region " Constructors "

        Public Sub New()
            ' Passes the internal array, obtained through the getter, together with 0S.
            Utility.Initialize(vbptr, 0S)
        End Sub

#End Region

#Region " ISimpleCloneable(Of Tvorsatzrahmenseite) Members "

        Public Function Clone() As Tvorsatzrahmenseite Implements ISimpleCloneable(Of Tvorsatzrahmenseite).Clone
            ' The new instance gets its own echtkoord and vbptr array from its initializers, and
            ' the lines below overwrite or fill them.
            Dim retv As New Tvorsatzrahmenseite

            retv.kz = kz
            retv.typ = typ
            retv.kurs = kurs
            retv.ax = ax
            retv.ay = ay
            ' tNorm on the source is never Nothing, so the Clone call always has an object, and
            ' the copy receives the cloned echtkoord rather than the source's.
            retv.tNorm = tNorm.Clone
            ' Copies element by element into the copy's own array; both arrays have three
            ' elements, so no length check is needed.
            Array.Copy(vbptr, retv.vbptr, vbptr.Length)
            retv.wptr = wptr
            retv.breite = breite
            retv.ix = ix
            retv.iy = iy
            retv.stdptr = stdptr
            retv.ptr = ptr
            retv.iPtrZP = iPtrZP
            retv.iSnr = iSnr

            Return retv
        End Function

#End Region

    End Class
End Namespace
