' Holds three two-element arrays, of Short, Single and String, copyable through Clone but not
' serialized. The constructor fills every element. The setters copy into the existing arrays, so
' the arrays keep length two and are never replaced.
Namespace Types
Public NotInheritable Class BgrpEckVb
    Implements ISimpleCloneable(Of BgrpEckVb)

#Region " private member "
    ''' <summary>
    ''' An upper bound of 1 means two elements. Each setter below rejects arrays of any other length
    ''' with ArgumentOutOfRangeException.
    ''' </summary>
    Private m_iFormel(1) As Short
    Private m_eStdWert(1) As Single
    Private m_sEckVb(1) As String
#End Region

#Region " public constructor(s) "
    Public Sub New()
        '--- just initialize
        Utility.Initialize(Me.iFormel, 0S)
        Utility.Initialize(Me.eStdWert, 0.0F)
        ' Both strings start as String.Empty, so the sEckVb elements are non-Nothing on a new
        ' instance.
        Utility.Initialize(Me.sEckVb, String.Empty)
    End Sub
#End Region

#Region " Properties "
    Public Property iFormel As Short()
        Get
            Return m_iFormel
        End Get
        Set(value As Short())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_iFormel.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_iFormel, value.Length)
        End Set
    End Property

    Public Property eStdWert As Single()
        Get
            Return m_eStdWert
        End Get
        Set(value As Single())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_eStdWert.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_eStdWert, value.Length)
        End Set
    End Property

    Public Property sEckVb As String()
        Get
            Return m_sEckVb
        End Get
        Set(value As String())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_sEckVb.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_sEckVb, value.Length)
        End Set
    End Property
#End Region

#Region " Clone "
    Public Function Clone() As BgrpEckVb Implements ISimpleCloneable(Of BgrpEckVb).Clone
        ' The parameterless constructor gives the copy its own three arrays, which the copies
        ' below fill in place.
        Dim oRetVal As New BgrpEckVb

        Array.Copy(Me.iFormel, oRetVal.iFormel, Me.iFormel.Length)
        Array.Copy(Me.eStdWert, oRetVal.eStdWert, Me.eStdWert.Length)
        ' The String array is copied through Utility.Clone into the new instance's own array,
        ' unlike the two Array.Copy calls above.
        Utility.Clone(Me.sEckVb, oRetVal.sEckVb)

        Return oRetVal
    End Function
#End Region
End Class
End Namespace
