' Holds a record of a Char, a Boolean, an Int16, three strings and a two-element sDruckText array,
' and copies it through Clone. Every string setter rejects Nothing, and the sDruckText setter
' writes into the existing array instead of replacing it, so a new instance and its clone share
' the same shape.
Imports Telbetra.Construction.Text

Namespace Types

    Public NotInheritable Class TRSpanzersystem
        Implements ISimpleCloneable(Of TRSpanzersystem)

        ''' <summary>
        ''' The array field is already initialized when this body runs, so Utility.Initialize
        ''' receives the two-element array.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(sDruckText, String.Empty)
        End Sub

        ''' <summary>
        ''' sKz defaults to Chr(0) and bAktiv to False until set; both are copied by value in Clone.
        ''' </summary>
        Private m_sKz As Char
        Public Property sKz As Char
            Get
                Return m_sKz
            End Get
            Set(value As Char)
                m_sKz = value
            End Set
        End Property

        Private m_bAktiv As Boolean
        Public Property bAktiv As Boolean
            Get
                Return m_bAktiv
            End Get
            Set(value As Boolean)
                m_bAktiv = value
            End Set
        End Property

        ''' <summary>
        ''' sProfGrp, sKbez and sBez all start as String.Empty and their setters refuse Nothing, so
        ''' none of them can read back as Nothing.
        ''' </summary>
        Private m_sProfGrp As String = String.Empty
        Public Property sProfGrp As String
            Get
                Return m_sProfGrp
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sProfGrp = value
            End Set
        End Property

        Private m_iMatArtProfil As Int16
        Public Property iMatArtProfil As Int16
            Get
                Return m_iMatArtProfil
            End Get
            Set(value As Int16)
                m_iMatArtProfil = value
            End Set
        End Property

        Private m_sKbez As String = String.Empty
        Public Property sKbez As String
            Get
                Return m_sKbez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sKbez = value
            End Set
        End Property

        Private m_sBez As String = String.Empty
        Public Property sBez As String
            Get
                Return m_sBez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBez = value
            End Set
        End Property

        ''' <summary>
        ''' Two elements; the setter only accepts a two-element array and copies into this one, and
        ''' the getter exposes it directly.
        ''' </summary>
        Private m_sDruckText As String() = New String(1) {}
        Public Property sDruckText As String()
            Get
                Return m_sDruckText
            End Get
            Set(value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If (m_sDruckText.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sDruckText, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Each scalar and string passes through its setter; the array goes to Utility.Clone with
        ''' the copy's own array instead of being reassigned.
        ''' </summary>
        Public Function Clone() As TRSpanzersystem Implements ISimpleCloneable(Of TRSpanzersystem).Clone
            Dim oCloned = New TRSpanzersystem

            oCloned.sKz = sKz
            oCloned.bAktiv = bAktiv
            oCloned.sProfGrp = sProfGrp
            oCloned.iMatArtProfil = iMatArtProfil
            oCloned.sKbez = sKbez
            oCloned.sBez = sBez
            Utility.Clone(sDruckText, oCloned.sDruckText)

            Return oCloned
        End Function

    End Class

End Namespace
