' A small record pairs one Short count with a string; the string starts as String.Empty and
' refuses Nothing, and Clone copies both values into a new instance.
Namespace Types

    Public NotInheritable Class TASverbindersetProfile
        Implements ISimpleCloneable(Of TASverbindersetProfile)

        Private m_iAnz As Short

        Public Property iAnz() As Short
            Get
                Return m_iAnz
            End Get
            Set(value As Short)
                m_iAnz = value
            End Set
        End Property

        Private m_sKbez As String = String.Empty

        Public Property sKbez() As String
            Get
                Return m_sKbez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_sKbez = value
            End Set
        End Property

        Public Function Clone() As TASverbindersetProfile Implements ISimpleCloneable(Of TASverbindersetProfile).Clone
            ' The object initializer goes through the sKbez setter, whose null check always passes
            ' because the source value is never Nothing.
            Return New TASverbindersetProfile() With {.iAnz = iAnz, .sKbez = sKbez}
        End Function
    End Class

End Namespace
