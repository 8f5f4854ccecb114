' Holds a pair of Single values, eLg and eIx, with no checks on either, and Clone returns a new
' instance carrying the same two values.
Namespace Types
    Public NotInheritable Class TKShauptprofilVarianteIx
        Implements ISimpleCloneable(Of TKShauptprofilVarianteIx)

        Public Property eLg As Single
        Public Property eIx As Single


        Public Function Clone() As TKShauptprofilVarianteIx Implements ISimpleCloneable(Of TKShauptprofilVarianteIx).Clone
            Dim rReturn As New TKShauptprofilVarianteIx

            rReturn.eLg = Me.eLg
            rReturn.eIx = Me.eIx

            Return rReturn
        End Function

    End Class
End Namespace
