Namespace Types
''' <summary>
''' Finish, price and order-code data for one profile. No string property is ever Nothing, and every
''' array keeps the length it was created with, so Clone copies without checks.
''' </summary>
Public NotInheritable Class AusfDatenAuswProfil
   Implements ISimpleCloneable(Of AusfDatenAuswProfil)

   ''' <summary>
   '''    Gestängepreis
   ''' </summary>
   Public Property ePreis As Single

   ''' <summary>
   '''    Oberflächenpreis
   ''' </summary>
   Public Property ePreisOberfl As Single

   ''' <summary>
   '''    Gestängerabatt
   ''' </summary>
   Public Property eRabatt As Single

   ''' <summary>
   '''    Oberflächenrabatt
   ''' </summary>
   Public Property eRabattOberfl As Single

   ''' <summary>
   ''' These numeric and flag properties are plain auto-properties with no validation. Clone copies
   ''' each one by name, so a property added here must also be added to Clone, or the clone keeps
   ''' the type's default (0 or False).
   ''' </summary>
   Public Property eStange As Single

   Public Property eVerschn As Single


   Public Property eMassLf As Single

   ''' <summary>
   ''' These Short properties hold 16-bit signed values, -32768 to 32767, and a new instance starts
   ''' them at 0. Clone copies them by plain assignment.
   ''' </summary>
   Public Property iIdxVw As Short
   Public Property iLageFarbe As Short
   Public Property iIdxGrdAusf As Short
   Public Property iAusfNr As Short
   Public Property iAusfNrOrig As Short
   Public Property iPtrDV As Short

   Public Property iLageVw As Short
   Public Property iAnzLg As Short
   Public Property iPtrLg As Short
   Public Property iTechKenn As Short
   Public Property iOptiKalk As Short
   Public Property iPtrVgTab As Short

   Public Property iPtrVsTab As Short
   ''' <summary>
   ''' In a new instance these flags start as False, and nothing in this class sets them. Only
   ''' callers and Clone change them.
   ''' </summary>
   Public Property bVerstaerkungNachKammmer As Boolean
   Public Property bPrGrpAusDichtVar As Boolean
   Public Property bPrGrpAusUmleitung As Boolean
   Public Property bGedreht As Boolean
   Public Property iPreisberechnung As Short
   Public Property bMawiHandBeiUmleitung As Boolean

   ''' <summary>
   ''' Upper bound 1 gives two entries.
   ''' </summary>
   Private m_bEloxal() As Boolean = New Boolean(1) {}
   ''' <summary>
   ''' The getter returns the private array itself, not a copy. Writing bEloxal(0) = True changes
   ''' this instance directly and skips the setter's checks. Only assigning a whole new array goes
   ''' through the Nothing and length tests below.
   ''' </summary>
   Public Property bEloxal As Boolean()
      Get
         Return m_bEloxal
      End Get
      Set(value As Boolean())
         ' Nothing is tested before value.Length is read. Reading Length on Nothing would raise a
         ' NullReferenceException instead of the ArgumentNullException callers get here.
         If value Is Nothing Then
            Throw New ArgumentNullException("value")
         Else
            ' All array properties here follow this rule: Nothing or a wrong length throws.
            ' Otherwise the elements are copied into the existing array, so the instance keeps
            ' owning its arrays.
            Dim tLen As Integer = m_bEloxal.Length
            ' Example: assigning New Boolean(2) {} gives three entries against the stored two.
            ' tLen 2 differs from 3, so this throws, and the stored array keeps its old contents.
            If tLen <> value.Length Then
               Throw New ArgumentOutOfRangeException("value")
            Else
               ' Copying into the existing array, rather than storing value, keeps references
               ' obtained earlier from the getter pointing at the live data. It also keeps a
               ' caller's later edits to its own array from reaching this instance.
               Array.Copy(value, m_bEloxal, tLen)
            End If
         End If
      End Set
   End Property

   ''' <summary>
   ''' The two Byte properties below hold 0 to 255. As with the other value properties, Clone copies
   ''' them by assignment.
   ''' </summary>
   Public Property iDoppelteilNr As Short
   Public Property yFarbKz As Byte
   Public Property ySteuerkode As Byte

   ''' <summary>
   ''' Starts as String.Empty, and the setter rejects Nothing, so this text is never Nothing.
   ''' </summary>
   Private m_sAusfZus As String = String.Empty
   ''' <summary>
   ''' The field starts as String.Empty and the setter refuses Nothing, so callers may use the
   ''' returned value, for example its Length, without a Nothing test.
   ''' </summary>
   Public Property sAusfZus As String
      Get
         Return m_sAusfZus
      End Get
      Set(ByVal value As String)
         If value Is Nothing Then
            ' Throwing before the assignment leaves the previous text in place when Nothing is
            ' passed.
            Throw New ArgumentNullException("value")
         Else
            m_sAusfZus = value
         End If
      End Set
   End Property

   ''' <summary>
   ''' This is a separate field from m_sAusfZus, with its own Empty start. Setting one never changes
   ''' the other, and Clone copies both.
   ''' </summary>
   Private m_sAusfZusOrig As String = String.Empty
   Public Property sAusfZusOrig As String
      Get
         Return m_sAusfZusOrig
      End Get
      Set(ByVal value As String)
         If value Is Nothing Then
            Throw New ArgumentNullException("value")
         Else
            m_sAusfZusOrig = value
         End If
      End Set
   End Property

   ''' <summary>
   ''' Upper bound 2 gives three entries.
   ''' </summary>
   Private m_sAusfText(2) As String
   ''' <summary>
   ''' The getter hands out the internal three-entry array, so element assignments through it are
   ''' not checked by the setter.
   ''' </summary>
   Public Property sAusfText As String()
      Get
         Return m_sAusfText
      End Get
      Set(value As String())
         If value Is Nothing Then
            Throw New ArgumentNullException("value")
         Else
            Dim tLen As Integer = m_sAusfText.Length
            ' Example: a two-entry array gives tLen 3 versus 2 and throws. A three-entry array
            ' passes, even one whose elements are Nothing or empty, since only the length is
            ' checked.
            If tLen <> value.Length Then
               Throw New ArgumentOutOfRangeException("value")
            Else
               ' Example: after sAusfText = arr with arr = {"a", "b", "c"}, setting arr(0) = "x"
               ' leaves sAusfText(0) as "a". The elements were copied into this instance's own
               ' array.
               Array.Copy(value, m_sAusfText, tLen)
            End If
         End If
      End Set
   End Property

   ''' <summary>
   ''' Same three-entry length as sAusfText, so one can be passed to the other's setter.
   ''' </summary>
   Private m_sAusfTextOrig(2) As String
   Public Property sAusfTextOrig As String()
      Get
         Return m_sAusfTextOrig
      End Get
      Set(value As String())
         If value Is Nothing Then
            Throw New ArgumentNullException("value")
         Else
            Dim tLen As Integer = m_sAusfTextOrig.Length
            If tLen <> value.Length Then
               Throw New ArgumentOutOfRangeException("value")
            Else
               ' The same copy-in rule applies, so assigning sAusfText's array here still leaves
               ' the two properties with separate arrays.
               Array.Copy(value, m_sAusfTextOrig, tLen)
            End If
         End If
      End Set
   End Property

   Private m_sRabattGrp As String = String.Empty
   Public Property sRabattGrp As String
      Get
         Return m_sRabattGrp
      End Get
      Set(ByVal value As String)
         ' On Nothing the exception comes before the assignment, so the old value stays.
         If value Is Nothing Then Throw New ArgumentNullException("value") Else m_sRabattGrp = value
      End Set
   End Property

   Private m_sRabattGrpOberfl As String = String.Empty
   Public Property sRabattGrpOberfl As String
      Get
         Return m_sRabattGrpOberfl
      End Get
      Set(ByVal value As String)
         If value Is Nothing Then Throw New ArgumentNullException("value") Else m_sRabattGrpOberfl = value
      End Set
   End Property

   Private m_sOnline As String = String.Empty
   Public Property sOnline As String
      Get
         Return m_sOnline
      End Get
      Set(ByVal value As String)
         ' Only Nothing is refused. String.Empty and any other string, including whitespace, is
         ' stored as given.
         If value Is Nothing Then Throw New ArgumentNullException("value") Else m_sOnline = value
      End Set
   End Property

   Private m_sBestellkode As String = String.Empty
   Public Property sBestellkode As String
      Get
         Return m_sBestellkode
      End Get
      Set(ByVal value As String)
         If value Is Nothing Then Throw New ArgumentNullException("value") Else m_sBestellkode = value
      End Set
   End Property

   ''' <summary>
   ''' Three entries, created by the field initializer, like sAusfText. The setter below accepts
   ''' only a three-entry array.
   ''' </summary>
   Private m_sBestellkodeVar(2) As String
   Public Property sBestellkodeVar As String()
      Get
         Return m_sBestellkodeVar
      End Get
      Set(value As String())
         If value Is Nothing Then
            Throw New ArgumentNullException("value")
         Else
            Dim tLen As Integer = m_sBestellkodeVar.Length
            If tLen <> value.Length Then
               Throw New ArgumentOutOfRangeException("value")
            Else
               Array.Copy(value, m_sBestellkodeVar, tLen)
            End If
         End If
      End Set
   End Property

   Private m_sBestellNr As String = String.Empty
   Public Property sBestellNr As String
      Get
         Return m_sBestellNr
      End Get
      Set(ByVal value As String)
         ' Here too only Nothing is refused, so sBestellNr can be set back to String.Empty.
         If value Is Nothing Then Throw New ArgumentNullException("value") Else m_sBestellNr = value
      End Set
   End Property

   Private m_sAusfGrp As String = String.Empty
   Public Property sAusfGrp As String
      Get
         Return m_sAusfGrp
      End Get
      Set(ByVal value As String)
         If value Is Nothing Then Throw New ArgumentNullException("value") Else m_sAusfGrp = value
      End Set
   End Property

   Private m_sTrennKz As String = String.Empty
   Public Property sTrennKz As String
      Get
         Return m_sTrennKz
      End Get
      Set(ByVal value As String)
         ' Like sAusfZus and sAusfZusOrig, this property and sTrennKzOrig are stored separately.
         ' Setting one never changes the other.
         If value Is Nothing Then Throw New ArgumentNullException("value") Else m_sTrennKz = value
      End Set
   End Property

   Private m_sTrennKzOrig As String = String.Empty
   Public Property sTrennKzOrig As String
      Get
         Return m_sTrennKzOrig
      End Get
      Set(ByVal value As String)
         If value Is Nothing Then Throw New ArgumentNullException("value") Else m_sTrennKzOrig = value
      End Set
   End Property

   Private m_sPrGrp As String = String.Empty
   Public Property sPrGrp As String
      Get
         Return m_sPrGrp
      End Get
      Set(ByVal value As String)
         ' Each of the four price-group strings below has its own field, and setting one never
         ' touches the others.
         If value Is Nothing Then Throw New ArgumentNullException("value") Else m_sPrGrp = value
      End Set
   End Property

   Private m_sPrGrpOberfl As String = String.Empty
   Public Property sPrGrpOberfl As String
      Get
         Return m_sPrGrpOberfl
      End Get
      Set(ByVal value As String)
         If value Is Nothing Then Throw New ArgumentNullException("value") Else m_sPrGrpOberfl = value
      End Set
   End Property

   Private m_sPrGrpPrf As String = String.Empty
   Public Property sPrGrpPrf As String
      Get
         Return m_sPrGrpPrf
      End Get
      Set(ByVal value As String)
         If value Is Nothing Then Throw New ArgumentNullException("value") Else m_sPrGrpPrf = value
      End Set
   End Property

   Private m_sPrGrpPrfOberfl As String = String.Empty
   Public Property sPrGrpPrfOberfl As String
      Get
         Return m_sPrGrpPrfOberfl
      End Get
      Set(ByVal value As String)
         If value Is Nothing Then Throw New ArgumentNullException("value") Else m_sPrGrpPrfOberfl = value
      End Set
   End Property

   ''' <summary>
   ''' Only two entries, unlike the three-entry text arrays. A three-entry array fails the length
   ''' check here.
   ''' </summary>
   Private m_sPrGrpPrfBeschichter(1) As String
   Public Property sPrGrpPrfBeschichter As String()
      Get
         Return m_sPrGrpPrfBeschichter
      End Get
      Set(value As String())
         If value Is Nothing Then
            Throw New ArgumentNullException("value")
         Else
            ' tLen is 2 here, so only a two-entry array is accepted.
            Dim tLen As Integer = m_sPrGrpPrfBeschichter.Length
            If tLen <> value.Length Then
               Throw New ArgumentOutOfRangeException("value")
            Else
               Array.Copy(value, m_sPrGrpPrfBeschichter, tLen)
            End If
         End If
      End Set
   End Property

   ''' <summary>
   ''' Three entries, as do sAusfAttr and sRalTon below.
   ''' </summary>
   Private m_sAusfTextStd(2) As String
   Public Property sAusfTextStd As String()
      Get
         Return m_sAusfTextStd
      End Get
      Set(value As String())
         If value Is Nothing Then
            Throw New ArgumentNullException("value")
         Else
            Dim tLen As Integer = m_sAusfTextStd.Length
            If tLen <> value.Length Then
               Throw New ArgumentOutOfRangeException("value")
            Else
               ' Because elements are copied in, the array reference from the getter stays the
               ' same for the life of the instance.
               Array.Copy(value, m_sAusfTextStd, tLen)
            End If
         End If
      End Set
   End Property

   Private m_sAusfAttr(2) As String
   Public Property sAusfAttr As String()
      Get
         Return m_sAusfAttr
      End Get
      Set(value As String())
         If value Is Nothing Then
            Throw New ArgumentNullException("value")
         Else
            Dim tLen As Integer = m_sAusfAttr.Length
            If tLen <> value.Length Then
               Throw New ArgumentOutOfRangeException("value")
            Else
               Array.Copy(value, m_sAusfAttr, tLen)
            End If
         End If
      End Set
   End Property

   Private m_sRalTon(2) As String
   Public Property sRalTon As String()
      Get
         Return m_sRalTon
      End Get
      Set(value As String())
         If value Is Nothing Then
            Throw New ArgumentNullException("value")
         Else
            Dim tLen As Integer = m_sRalTon.Length
            If tLen <> value.Length Then
               Throw New ArgumentOutOfRangeException("value")
            Else
               ' Like every array setter here, a failed check throws before Array.Copy, so no
               ' entries are partly overwritten.
               Array.Copy(value, m_sRalTon, tLen)
            End If
         End If
      End Set
   End Property


   Private m_sGrdKoerper As String = String.Empty
   Public Property sGrdKoerper As String
      Get
         Return m_sGrdKoerper
      End Get
      Set(ByVal value As String)
         ' This property and sGrdKoerperAttr follow the same Nothing rule and start as
         ' String.Empty.
         If value Is Nothing Then Throw New ArgumentNullException("value") Else m_sGrdKoerper = value
      End Set
   End Property

   Private m_sGrdKoerperAttr As String = String.Empty
   Public Property sGrdKoerperAttr As String
      Get
         Return m_sGrdKoerperAttr
      End Get
      Set(ByVal value As String)
         If value Is Nothing Then Throw New ArgumentNullException("value") Else m_sGrdKoerperAttr = value
      End Set
   End Property

   ''' <summary>
   ''' Two entries, the same length as AusfBeschichterDaten.tAusf, so an array from there passes the
   ''' length check here.
   ''' </summary>
   Private m_tAusf(1) As TASfarbe
   ''' <summary>
   ''' The getter returns the internal two-entry TASfarbe array, so changes made through it act on
   ''' this instance directly.
   ''' </summary>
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
               ' Array.Copy copies the TASfarbe elements as they are, element by element. Whether
               ' the caller and this instance then share element contents depends on TASfarbe
               ' itself.
               Array.Copy(value, m_tAusf, tLen)
            End If
         End If
      End Set
   End Property


   ''' <summary>
   ''' Field initializers have already created every array at its fixed length. These calls reach
   ''' the same arrays through the getters.
   ''' </summary>
   Public Sub New()
      ' Each call gets the array the getter returns, which is the private field itself. Initialize
      ' therefore works on this instance's arrays and does not replace them.
      Initialize(Me.bEloxal, False)
      Initialize(Me.sAusfText, String.Empty)
      Initialize(Me.sAusfTextOrig, String.Empty)
      Initialize(Me.sBestellkodeVar, String.Empty)
      Initialize(Me.sPrGrpPrfBeschichter, String.Empty)
      Initialize(Me.sAusfTextStd, String.Empty)
      Initialize(Me.sAusfAttr, String.Empty)
      Initialize(Me.sRalTon, String.Empty)

      ' tAusf is passed without a fill value, unlike the Boolean and String arrays above.
      Initialize(Me.tAusf)
   End Sub


   ''' <summary>
   ''' Numbers, flags and strings are assigned directly. Strings are immutable, so sharing them
   ''' needs no copy. Arrays are copied into the clone's own arrays, so original and copy share no
   ''' array.
   ''' </summary>
   Public Function Clone() As AusfDatenAuswProfil Implements ISimpleCloneable(Of AusfDatenAuswProfil).Clone
      ' The new instance's constructor has already created and initialized all arrays. Clone fills
      ' those arrays and does not assign new ones.
      Dim tResult As New AusfDatenAuswProfil

      ' None of the setters reads another property, so the order of these assignments does not
      ' affect the result.
      tResult.ePreis = Me.ePreis
      tResult.ePreisOberfl = Me.ePreisOberfl
      tResult.eRabatt = Me.eRabatt
      tResult.eRabattOberfl = Me.eRabattOberfl
      tResult.eStange = Me.eStange
      tResult.eVerschn = Me.eVerschn
      tResult.eMassLf = Me.eMassLf
      tResult.iIdxVw = Me.iIdxVw
      tResult.iLageFarbe = Me.iLageFarbe
      tResult.iIdxGrdAusf = Me.iIdxGrdAusf
      tResult.iAusfNr = Me.iAusfNr
      tResult.iAusfNrOrig = Me.iAusfNrOrig
      tResult.iPtrDV = Me.iPtrDV
      tResult.iLageVw = Me.iLageVw
      tResult.iAnzLg = Me.iAnzLg
      tResult.iPtrLg = Me.iPtrLg
      tResult.iTechKenn = Me.iTechKenn
      tResult.iOptiKalk = Me.iOptiKalk
      tResult.iPtrVgTab = Me.iPtrVgTab
      tResult.iPtrVsTab = Me.iPtrVsTab
      tResult.bVerstaerkungNachKammmer = Me.bVerstaerkungNachKammmer
      tResult.bPrGrpAusDichtVar = Me.bPrGrpAusDichtVar
      tResult.bPrGrpAusUmleitung = Me.bPrGrpAusUmleitung
      tResult.bGedreht = Me.bGedreht
      tResult.iPreisberechnung = Me.iPreisberechnung
      tResult.bMawiHandBeiUmleitung = Me.bMawiHandBeiUmleitung
      ' Boolean elements are values, so a plain Array.Copy gives an independent array.
      Array.Copy(Me.bEloxal, tResult.bEloxal, Me.bEloxal.Length)
      tResult.iDoppelteilNr = Me.iDoppelteilNr
      tResult.yFarbKz = Me.yFarbKz
      tResult.ySteuerkode = Me.ySteuerkode
      ' These string setters cannot throw here, because the source values come from properties
      ' that never hold Nothing.
      tResult.sAusfZus = Me.sAusfZus
      tResult.sAusfZusOrig = Me.sAusfZusOrig
      ' The target is the array the clone's constructor created, so its length already matches.
      Utility.Clone(Me.sAusfText, tResult.sAusfText)
      Utility.Clone(Me.sAusfTextOrig, tResult.sAusfTextOrig)
      ' These are plain string assignments. Clone and original then hold the same string objects,
      ' and since strings are immutable, neither can change the other's text.
      tResult.sRabattGrp = Me.sRabattGrp
      tResult.sRabattGrpOberfl = Me.sRabattGrpOberfl
      tResult.sOnline = Me.sOnline
      tResult.sBestellkode = Me.sBestellkode
      ' sBestellkodeVar is copied through Utility.Clone into the clone's own array, like the other
      ' string arrays, and is not assigned by reference.
      Utility.Clone(Me.sBestellkodeVar, tResult.sBestellkodeVar)
      tResult.sBestellNr = Me.sBestellNr
      tResult.sAusfGrp = Me.sAusfGrp
      tResult.sTrennKz = Me.sTrennKz
      tResult.sTrennKzOrig = Me.sTrennKzOrig
      tResult.sPrGrp = Me.sPrGrp
      tResult.sPrGrpOberfl = Me.sPrGrpOberfl
      tResult.sPrGrpPrf = Me.sPrGrpPrf
      tResult.sPrGrpPrfOberfl = Me.sPrGrpPrfOberfl
      ' The target here is the clone's two-entry array, the same length as the source.
      Utility.Clone(Me.sPrGrpPrfBeschichter, tResult.sPrGrpPrfBeschichter)
      Utility.Clone(Me.sAusfTextStd, tResult.sAusfTextStd)
      Utility.Clone(Me.sAusfAttr, tResult.sAusfAttr)
      Utility.Clone(Me.sRalTon, tResult.sRalTon)
      tResult.sGrdKoerper = Me.sGrdKoerper
      tResult.sGrdKoerperAttr = Me.sGrdKoerperAttr
      ' tAusf is copied last, into the two-entry array the clone's constructor created.
      Utility.Clone(Me.tAusf, tResult.tAusf)

      ' The returned instance shares no array with Me, so later changes to either object's arrays
      ' do not reach the other.
      Return tResult
   End Function ' Clone()

End Class

End Namespace
