' Holds two fixed-width strings and a three-element Short array, keeping each at its declared
' size, and produces independent copies through Clone.
Option Strict On
Option Explicit On
Option Infer Off

Namespace Types
Public NotInheritable Class TEntwaesserungDuebelsystem
    Implements ISimpleCloneable(Of TEntwaesserungDuebelsystem)
    ' Fields
    Private m_sEntwaesserung As Text.FixedString = New Text.FixedString(2)
    ''' <summary>
    ''' Both FixedString fields start at width 2. Their setters rebuild from the caller's value
    ''' using the current Length, so that width carries over and the caller's object is not kept.
    ''' </summary>
    Private m_sDuebel As Text.FixedString = New Text.FixedString(2)
    ''' <summary>
    ''' New Short(3 - 1) gives upper bound 2, so three elements. The iPtr setter accepts only arrays
    ''' of exactly three and copies their values into this array.
    ''' </summary>
    Private m_iPtr As Short() = New Short(3 - 1) {}

    Sub New()
        Initialize(Me.m_iPtr, CShort(0))
    End Sub

    ' Properties
    Public Property sEntwaesserung() As Text.FixedString
        Get
            Return Me.m_sEntwaesserung
        End Get
        Set(value As Text.FixedString)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_sEntwaesserung = New Text.FixedString(Me.m_sEntwaesserung.Length, value)
        End Set
    End Property

    Public Property sDuebel() As Text.FixedString
        Get
            Return Me.m_sDuebel
        End Get
        Set(value As Text.FixedString)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_sDuebel = New Text.FixedString(Me.m_sDuebel.Length, value)
        End Set
    End Property

    Public Property iPtr() As Short()
        Get
            Return Me.m_iPtr
        End Get
        Set(value As Short())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            ElseIf (Me.m_iPtr.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, Me.m_iPtr, value.Length)
        End Set
    End Property

    ' Methods
    Public Function Clone() As TEntwaesserungDuebelsystem Implements ISimpleCloneable(Of TEntwaesserungDuebelsystem).Clone
        ' The new instance already owns a three-element iPtr for Array.Copy to fill. Each
        ' FixedString is cloned here and then rebuilt once more by its setter.
        Dim copy As TEntwaesserungDuebelsystem = New TEntwaesserungDuebelsystem
        copy.sEntwaesserung = Me.sEntwaesserung.Clone
        copy.sDuebel = Me.sDuebel.Clone
        Array.Copy(Me.iPtr, copy.iPtr, Me.iPtr.Length)
        Return copy
    End Function

End Class
End Namespace
