' Holds a profile record of two Strings, four FixedStrings of lengths 2, 8, 20 and 2, a Byte, two
' Singles, two Shorts and a two-element String array, with no serialization of its own. Every
' reference-typed setter rejects Nothing, and each FixedString setter rebuilds the value at the
' field's own length, so each field keeps its declared size. Clone creates a fresh instance and
' fills it member by member, cloning the FixedStrings and handing the array to Utility.Clone.
Imports Telbetra.Construction.Text

Namespace Types
''' <summary>
''' Zusatzprofil-Datensatz
''' </summary>
Public NotInheritable Class TRSzusatzprofil
    Implements ISimpleCloneable(Of TRSzusatzprofil)

    Private m_sKbez As String = String.Empty
    Private m_sBez As String = String.Empty
    Private m_sSkizzeBereich As New FixedString(2)
    Private m_sSkizze As New FixedString(8)
    Private m_sEinheit As New FixedString(20)
    Private m_sKzEinheit As New FixedString(2)
    ''' <summary>
    ''' Upper bound 1 gives two elements, and both start as Nothing until the constructor runs.
    ''' </summary>
    Private m_sDruckText(1) As String

    Public Sub New()
        ' The sDruckText getter returns the field array itself, so Utility.Initialize receives
        ' this object's own array.
        Utility.Initialize(sDruckText, String.Empty)
    End Sub

    Public Property sKbez As String
        Get
            Return m_sKbez
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sKbez = value
        End Set
    End Property

    Public Property sBez As String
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

    Public Property sSkizzeBereich As FixedString
        Get
            Return m_sSkizzeBereich
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sSkizzeBereich = New FixedString(m_sSkizzeBereich.Length, value)
        End Set
    End Property

    Public Property sSkizze As FixedString
        Get
            Return m_sSkizze
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sSkizze = New FixedString(m_sSkizze.Length, value)
        End Set
    End Property

    Public Property sEinheit As FixedString
        Get
            Return m_sEinheit
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sEinheit = New FixedString(m_sEinheit.Length, value)
        End Set
    End Property

    Public Property sKzEinheit As FixedString
        Get
            Return m_sKzEinheit
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sKzEinheit = New FixedString(m_sKzEinheit.Length, value)
        End Set
    End Property

    Public Property yFarbKz As Byte
    Public Property eBreite As Single
    Public Property eDicke As Single
    Public Property iTptr As Short
    Public Property iTanz As Short

    Public Property sDruckText As String()
        Get
            Return m_sDruckText
        End Get
        Set(value As String())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Only a two-element array passes; its values are copied into the existing array, so
            ' the reference the getter returns never changes.
            If m_sDruckText.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, m_sDruckText, value.Length)
        End Set
    End Property

    Public Function Clone() As TRSzusatzprofil Implements ISimpleCloneable(Of TRSzusatzprofil).Clone
        Dim cClone As New TRSzusatzprofil()
        ' .NET strings are immutable, so sKbez and sBez can be assigned without cloning.
        cClone.sKbez = Me.sKbez
        cClone.sBez = Me.sBez
        cClone.sSkizzeBereich = Me.sSkizzeBereich.Clone
        cClone.sSkizze = Me.sSkizze.Clone
        cClone.sEinheit = Me.sEinheit.Clone
        cClone.sKzEinheit = Me.sKzEinheit.Clone
        cClone.yFarbKz = Me.yFarbKz
        cClone.eBreite = Me.eBreite
        cClone.eDicke = Me.eDicke
        cClone.iTptr = Me.iTptr
        cClone.iTanz = Me.iTanz
        ' The clone's sDruckText already exists with two elements from its own constructor, so
        ' Utility.Clone receives a ready target array.
        Utility.Clone(Me.sDruckText, cClone.sDruckText)
        Return cClone
    End Function
End Class
End Namespace
