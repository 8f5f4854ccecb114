' Pairs a single Char with a TNutFalzDefinition and copies both in Clone. The definition is never
' Nothing, because it starts as a new instance and its setter rejects Nothing.
Namespace Types
Public NotInheritable Class AusgabeNF
   Implements ISimpleCloneable(Of AusgabeNF)

   Public Property sKz As Char

   Private m_tNF As New TNutFalzDefinition
   Public Property tNF As TNutFalzDefinition
      Get
         Return m_tNF
      End Get
      Set(ByVal value As TNutFalzDefinition)
         If value Is Nothing Then Throw New ArgumentNullException("value")
         m_tNF = value
      End Set
   End Property


   Public Function Clone() As AusgabeNF Implements ISimpleCloneable(Of AusgabeNF).Clone
      Dim tResult As New AusgabeNF

      tResult.sKz = Me.sKz
      ' Clones the definition so the copy does not share that object with the original.
      tResult.tNF = Me.tNF.Clone()

      Return tResult
   End Function ' Clone()

End Class
End Namespace
