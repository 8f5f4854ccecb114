' Holds one coordinate entry: Char codes, several Short pointers and numbers, three Single values,
' three echtkoord sub-objects, a 3 by 2 Short grid and a free text. It has no serialization.
' Beyond plain storage, its only behavior is Clone, which copies the scalars, clones each
' echtkoord and copies the grid into the new instance's own array.
Option Strict On
Option Explicit On

Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' This class has no byte-array constructor and no ITransformable members, so it cannot be
    ''' written to or read from an archive on its own.
    ''' </summary>
    Public NotInheritable Class koordinatenfeld
        Implements ISimpleCloneable(Of koordinatenfeld)

#Region "Variablen & Properties"

        Private m_kz As Char
        Property kz() As Char
            Get
                Return Me.m_kz
            End Get
            Set(ByVal value As Char)
                Me.m_kz = value
            End Set
        End Property

        Private m_typ As Char
        Property typ() As Char
            Get
                Return Me.m_typ
            End Get
            Set(ByVal value As Char)
                Me.m_typ = value
            End Set
        End Property

        Private m_kurs As Char
        Property kurs() As Char
            Get
                Return Me.m_kurs
            End Get
            Set(ByVal value As Char)
                Me.m_kurs = value
            End Set
        End Property

        Private m_wptr As Short
        Property wptr() As Short
            Get
                Return Me.m_wptr
            End Get
            Set(ByVal value As Short)
                Me.m_wptr = value
            End Set
        End Property

        Private m_zptr As Short
        Property zptr() As Short
            Get
                Return Me.m_zptr
            End Get
            Set(ByVal value As Short)
                Me.m_zptr = value
            End Set
        End Property

        Private m_ptr As Short
        Property ptr() As Short
            Get
                Return Me.m_ptr
            End Get
            Set(ByVal value As Short)
                Me.m_ptr = value
            End Set
        End Property

        Private m_iKz As Short
        Property iKz() As Short
            Get
                Return Me.m_iKz
            End Get
            Set(ByVal value As Short)
                Me.m_iKz = value
            End Set
        End Property

        Private m_abzug As Single
        Property abzug() As Single
            Get
                Return Me.m_abzug
            End Get
            Set(ByVal value As Single)
                Me.m_abzug = value
            End Set
        End Property

        Private m_eAbzugDaemmProfil As Single
        Property eAbzugDaemmProfil() As Single
            Get
                Return Me.m_eAbzugDaemmProfil
            End Get
            Set(ByVal value As Single)
                Me.m_eAbzugDaemmProfil = value
            End Set
        End Property

        Private m_eGlas As Single
        Property eGlas() As Single
            Get
                Return Me.m_eGlas
            End Get
            Set(ByVal value As Single)
                Me.m_eGlas = value
            End Set
        End Property

        ''' <summary>
        ''' Each of the three echtkoord fields starts with its own new instance, so none of them is
        ''' Nothing on a fresh object.
        ''' </summary>
        Private m_koord As New echtkoord
        Property koord() As echtkoord
            Get
                Return Me.m_koord
            End Get
            Set(ByVal value As echtkoord)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Stores the given reference without copying it, so the caller and this object
                ' then share one echtkoord.
                Me.m_koord = value
            End Set
        End Property

        Private m_berech As New echtkoord
        Property berech() As echtkoord
            Get
                Return Me.m_berech
            End Get
            Set(ByVal value As echtkoord)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_berech = value
            End Set
        End Property

        Private m_tZusatz As New echtkoord
        Property tZusatz() As echtkoord
            Get
                Return Me.m_tZusatz
            End Get
            Set(ByVal value As echtkoord)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_tZusatz = value
            End Set
        End Property

        Private m_snr As Short
        Property snr() As Short
            Get
                Return Me.m_snr
            End Get
            Set(ByVal value As Short)
                Me.m_snr = value
            End Set
        End Property

        Private m_iSnrLSE As Short
        Property iSnrLSE() As Short
            Get
                Return Me.m_iSnrLSE
            End Get
            Set(ByVal value As Short)
                Me.m_iSnrLSE = value
            End Set
        End Property

        Private m_iSnrCAD As Short
        Property iSnrCAD() As Short
            Get
                Return Me.m_iSnrCAD
            End Get
            Set(ByVal value As Short)
                Me.m_iSnrCAD = value
            End Set
        End Property

        ''' <summary>
        ''' Bounds (2, 1) give a 3 by 2 grid, so Length is 6.
        ''' </summary>
        Private m_iRaster(2, 1) As Short
        Property iRaster() As Short(,)
            Get
                Return Me.m_iRaster
            End Get
            Set(ByVal value As Short(,))
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Only the total element count is compared, so any array of 6 Shorts with the same
                ' rank is accepted whatever its shape. Array.Copy then copies the elements in
                ' row-major order.
                If m_iRaster.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(value, Me.m_iRaster, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Starts empty, and the setter refuses Nothing, so sFalz is never Nothing.
        ''' </summary>
        Private m_sFalz As String = String.Empty
        Property sFalz() As String
            Get
                Return Me.m_sFalz
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_sFalz = value
            End Set
        End Property

#End Region

#Region "Konstruktoren"

        Public Sub New()
            Utility.Initialize(iRaster, 0S)
        End Sub

#End Region

#Region "ICloneable"

        Public Function Clone() As koordinatenfeld Implements ISimpleCloneable(Of koordinatenfeld).Clone
            Dim kf As New koordinatenfeld
            kf.kz = Me.kz
            kf.typ = Me.typ
            kf.kurs = Me.kurs
            kf.wptr = Me.wptr
            kf.zptr = Me.zptr
            kf.ptr = Me.ptr
            kf.iKz = Me.iKz
            kf.abzug = Me.abzug
            kf.eAbzugDaemmProfil = Me.eAbzugDaemmProfil
            kf.eGlas = Me.eGlas
            ' Each sub-object is replaced by the result of its own Clone, because the setter
            ' stores whatever reference it receives.
            kf.koord = Me.koord.Clone
            kf.berech = Me.berech.Clone
            kf.tZusatz = Me.tZusatz.Clone
            kf.snr = Me.snr
            kf.iSnrLSE = Me.iSnrLSE
            kf.iSnrCAD = Me.iSnrCAD
            ' Array.Copy walks both dimensions as one sequence of 6 elements and fills the clone's
            ' own grid.
            Array.Copy(Me.iRaster, kf.iRaster, Me.iRaster.Length)
            kf.sFalz = Me.sFalz
            Return kf
        End Function

#End Region

    End Class
End Namespace
