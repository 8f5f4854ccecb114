' Holds a thickness value, a Short identifier, a read flag and two four-element Short arrays, and
' copies itself through Clone. Both arrays are allocated once and passed to Initialize with zero
' by the constructor. Their getters expose them live, and their setters only refill them,
' demanding exactly four elements.
Namespace Types
    Public NotInheritable Class TKSverglasungProDicke
        Implements ISimpleCloneable(Of TKSverglasungProDicke)

        Public Property eDicke As Single
        Public Property iVerglasungskennung As Short

        Private m_iPtrGlasl(0 To 3) As Short
        Public Property iPtrGlasl As Short()
            Get
                Return m_iPtrGlasl
            End Get
            Set(value As Short())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_iPtrGlasl.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iPtrGlasl, value.Length)
            End Set
        End Property

        Private m_iPtrDicht(0 To 3) As Short
        Public Property iPtrDicht As Short()
            Get
                Return m_iPtrDicht
            End Get
            Set(value As Short())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_iPtrDicht.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iPtrDicht, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' bGelesen starts False on a new instance and is copied by Clone like any other value, so
        ''' a clone keeps the flag state of its source.
        ''' </summary>
        Public Property bGelesen As Boolean

        Sub New()
            Initialize(Me.iPtrGlasl, CShort(0))
            Initialize(Me.iPtrDicht, CShort(0))
        End Sub


        Public Function Clone() As TKSverglasungProDicke Implements ISimpleCloneable(Of TKSverglasungProDicke).Clone
            Dim rReturn As New TKSverglasungProDicke

            rReturn.eDicke = Me.eDicke
            rReturn.iVerglasungskennung = Me.iVerglasungskennung
            ' The clone's arrays come from its own constructor, so after these copies it holds
            ' independent values.
            Array.Copy(Me.iPtrGlasl, rReturn.iPtrGlasl, Me.iPtrGlasl.Length)
            Array.Copy(Me.iPtrDicht, rReturn.iPtrDicht, Me.iPtrDicht.Length)
            rReturn.bGelesen = Me.bGelesen

            Return rReturn
        End Function

    End Class
End Namespace
