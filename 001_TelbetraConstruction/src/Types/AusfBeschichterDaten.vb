' Holds a small record of Short numbers, a flag and a fixed two-element TASfarbe array, and
' produces copies of it through Clone. The array object is allocated once per instance and never
' replaced: the tAusf setter copies elements into it, so a caller's array is not kept.
Namespace Types
Public NotInheritable Class AusfBeschichterDaten
   Implements ISimpleCloneable(Of AusfBeschichterDaten)

   Public Property iAusfNr As Short
   Public Property iAusfNrDV As Short
   Public Property iLageVw As Short

   Public Property iLageFarbe As Short

   Public Property bGedreht As Boolean

   ''' <summary>
   ''' Upper bound 1 gives two elements, indices 0 and 1, and the setter requires exactly this
   ''' length.
   ''' </summary>
   Private m_tAusf(1) As TASfarbe
   Public Property tAusf As TASfarbe()
      Get
         Return m_tAusf
      End Get
      Set(value As TASfarbe())
         If value Is Nothing Then
            Throw New ArgumentNullException("value")
         Else
            Dim tLen As Integer = m_tAusf.Length
            If tLen <> value.Length Then
               Throw New ArgumentOutOfRangeException("value")
            Else
               Array.Copy(value, m_tAusf, tLen)
            End If
         End If
      End Set
   End Property


   Public Sub New()
      ' Passes the freshly allocated array to Initialize before any caller can read it.
      Initialize(Me.tAusf)
   End Sub


   Public Function Clone() As AusfBeschichterDaten Implements ISimpleCloneable(Of AusfBeschichterDaten).Clone
      Dim tResult As New AusfBeschichterDaten

      tResult.iAusfNr = Me.iAusfNr
      tResult.iAusfNrDV = Me.iAusfNrDV
      tResult.iLageVw = Me.iLageVw

      tResult.iLageFarbe = Me.iLageFarbe

      tResult.bGedreht = Me.bGedreht

      ' Fills the new instance's own array, which its constructor has already allocated and
      ' initialized.
      Utility.Clone(Me.tAusf, tResult.tAusf)

      Return tResult
   End Function ' Clone()

End Class
End Namespace
