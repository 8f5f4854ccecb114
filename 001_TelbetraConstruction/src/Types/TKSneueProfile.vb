' Holds three value-type properties and one string property, and Clone copies all four into a new
' instance. sProfil starts as String.Empty and refuses Nothing, so it never returns Nothing.
Namespace Types
    Public NotInheritable Class TKSneueProfile
        Implements ISimpleCloneable(Of TKSneueProfile)

        Public Property iPtrProf As Short
        Public Property yFarbKz As Byte
        ''' <summary>
        ''' sProfArt is a Char, so on a new instance it holds the null character Chr(0), not a
        ''' space.
        ''' </summary>
        Public Property sProfArt As Char
        Private m_sProfil As String = String.Empty
        Public Property sProfil As String
            Get
                Return m_sProfil
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sProfil = value
            End Set
        End Property

        Public Function Clone() As TKSneueProfile Implements ISimpleCloneable(Of TKSneueProfile).Clone
            Dim rReturn As New TKSneueProfile

            rReturn.iPtrProf = Me.iPtrProf
            rReturn.yFarbKz = Me.yFarbKz
            rReturn.sProfArt = Me.sProfArt
            rReturn.sProfil = Me.sProfil

            Return rReturn
        End Function

    End Class
End Namespace
