' Holds two Int16 indexes, a Boolean flag and four Single values. There is no serialization, and
' Clone copies all seven values into a new instance, so the copy is fully independent.
Namespace Types

Public NotInheritable Class ProfilPruefListe
  Implements ISimpleCloneable(Of ProfilPruefListe)

  Property iIdx() As Int16

  Property iIdxA() As Int16

  Property bBasisProfil() As Boolean 'Formerly Integer...

  Property eAbstAussen() As Single 'Added for Avantura1000

  Property eAbstInnen() As Single 'Added for Avantura1000

  Property eBreite() As Single 'Added for Avantura1000

  Property eKoppl() As Single 'Added for Avantura1000

#Region "Methods (1)"

  Public Overloads Function Clone() As ProfilPruefListe Implements ISimpleCloneable(Of ProfilPruefListe).Clone
    Return New ProfilPruefListe() With {.iIdx = Me.iIdx, .iIdxA = Me.iIdxA, .bBasisProfil = Me.bBasisProfil, .eAbstAussen = Me.eAbstAussen, .eAbstInnen = Me.eAbstInnen, .eBreite = Me.eBreite, .eKoppl = Me.eKoppl}
  End Function

#End Region

#Region "Constructors (1)"

  Public Sub New()
  End Sub

#End Region

End Class

End Namespace
