' Holds a Short, a Byte and one string, and Clone copies all three into a new, independent
' instance. Because sAusf starts as String.Empty and its setter throws ArgumentNullException on
' Nothing, it never returns Nothing.
Namespace Types
    Public NotInheritable Class TKSsonderfarbe
        Implements ISimpleCloneable(Of TKSsonderfarbe)

        Public Property iSonderFarbe As Short
        Public Property yFarbKz As Byte
        Private m_sAusf As String = String.Empty
        Public Property sAusf As String
            Get
                Return m_sAusf
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sAusf = value
            End Set
        End Property

        Public Function Clone() As TKSsonderfarbe Implements ISimpleCloneable(Of TKSsonderfarbe).Clone
            Dim rReturn As New TKSsonderfarbe

            rReturn.iSonderFarbe = Me.iSonderFarbe
            rReturn.yFarbKz = Me.yFarbKz
            rReturn.sAusf = Me.sAusf

            Return rReturn
        End Function

    End Class
End Namespace
