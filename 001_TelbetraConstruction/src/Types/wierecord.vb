' Holds one flat record of numbers, fixed-width texts, three-element numeric arrays and two string
' collections, and converts it to and from a byte array through ArchiveStream and the Utility
' helpers. Serialize sizes its stream with SizeOf and then writes the values one after another.
' Deserialize reads them back in the same sequence, and the byte-array constructor just calls it.
' SizeOf, Serialize and Deserialize walk the same 42 values in the same order, and that order is
' the byte layout; it is not the order in which the fields are declared. Clone copies every value
' into a new default instance, and the setters keep the fixed widths and array lengths unchanged.
Imports System.Runtime.InteropServices
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO

Namespace Types
''' <summary>
''' Wiener System-Vorlage (entspricht SQL-/T-NF und WKA-Tabelle)
''' </summary>
Public NotInheritable Class wierecord
  Implements ISimpleCloneable(Of wierecord),
             ITransformable

#Region "Liste der in WKA-Tabelle enthaltenen Felder"

  ' T-NF-Felder:
  ' aWienerNr
  Private m_iWienerNr As Int16
  ' aFarbNr
  Private m_iFarbNr As Int16
  ' aMpx
  Private m_eMpx As Single
  ' aMpy
  Private m_eMpy As Single
  ' aLfm
  Private m_eLfm As Single

  ' Bezeichnungen:
  ' aKbezFarbe (SprFie.dbo)
  Private m_sKbezFarbe As New FixedString(20)
  ' aBezFarbe (SprFie.dbo)
  Private m_sBezFarbe As New FixedString(35)

  ' WKA-Felder:
  'TXK?? aRalNr
  Private m_sRalNr As New FixedString(15)
  'TXK?? aLieferant
  Private m_sLieferant As New FixedString(20)
  ' aAxL
  Private m_eAxL As Single
  ' aAyL
  Private m_eAyL As Single
  ' aExL
  Private m_eExL As Single
  ' aEyL
  Private m_eEyL As Single
  ' aRadiusL
  Private m_eRadiusL As Single
  ' aAxR
  Private m_eAxR As Single
  ' aAyR
  Private m_eAyR As Single
  ' aExR
  Private m_eExR As Single
  ' aEyR
  Private m_eEyR As Single
  ' aRadiusR
  Private m_eRadiusR As Single
  ' aBezWiener
  Private m_sBezWiener As New FixedString(20)
  ' aBreite
  Private m_iBreite As Int16
  ' aSzrDicke[3]
  Private m_eSzrDicke(2) As Single
  ' aResultFlag
  Private m_iResultFlag As Int16
  ' Angabe, ob eine Farbe geändert wurde
  ' wg. zusätzlichem Flag aFarbeChanged
  Private m_iFarbeChanged As Int16
  ' 2024/12/16 #coverride
  ' Farbwerte RGB, für die oberste Beschichtung einer Doppelfarben-Kunstofffolie (3-schichtig).
  'TXK aRGBinnen
  Private m_iRGBinnen(2) As Int16

  ' weitere Felder (nicht im T-NF vorhanden):
  ' 2024/12/16 #coverride
  ' Farbwerte RGB, für die unterste (und ggf. mittlere) Beschichtung einer Doppelfarben-Kunstofffolie.
  'TXK aRGBaussen
  Private m_iRGBaussen(2) As Int16
  ' RAL-Nr., TXR
  'TXR aRalNr
  Private m_sSprRal As New FixedStringCollection(1, 20)
  ' aBestellkode, TXR
  ' Bestellkode2 BST
  Private m_sBestellkode As New FixedStringCollection(2, 20)
  ''' <summary>
  ''' Plain flag with no logic in this class. It is the last value that SizeOf counts, Serialize
  ''' writes and Deserialize reads, so it sits at the very end of the byte layout.
  ''' </summary>
  Private m_iNichtAuswerten As Int16

  ' SprFie.Dbo-Felder (=Profildaten):
  ' 2018/04/16 #__diezweite: hier kommen die Namen der Spr-Felder
  ' nach der neuen Namensgebungs-Konvention daher geschrieben. Vorher war es anders!
  ' aKbez
  Private m_sSprSystemKey As New FixedString(20)
  ' aKbezFarbe
  Private m_sSprFarbSystemKey As New FixedString(20)

  ' aKbezLage
  Private m_sSprLageSystemKey As New FixedString(20)
  ' aKey
  Private m_sSprKey As New FixedString(20)

  ' SprFie.Dbo-Felder (f. Anzeige, -TXF-):
  ' aBez
  Private m_sSprBez As New FixedString(100)
  ' aText
  Private m_sSprText As New FixedString(110)
  ' aBem
  Private m_sSprBem As New FixedString(100)
  ' aKey_Farbe
  Private m_sSprFarbKey As New FixedString(20)
  ' aBez_Farbe
  Private m_sSprFarbBez As New FixedString(100)
  ' aText_Farbe
  Private m_sSprFarbText As New FixedString(110)
  ' aPrGrp_Farbe
  Private m_sSprFarbPrGrp As New FixedString(20)
  ' aLage
  Private m_sSprLageBez As New FixedString(100)
  ' aBreite
  Private m_eSprBreite As Single

#End Region

#Region "Konstruktoren"
  ''' <summary>
  ''' This is the constructor Clone uses. The three arrays already exist from their declarations,
  ''' where (2) gives indices 0 to 2, so three elements each. The body sets every element of each
  ''' array to 0.
  ''' </summary>
  Public Sub New()

    ' The Single thickness triple and the two Int16 RGB triples are zeroed one after another. The
    ' order of these three calls does not matter, because each touches only its own array.
    Utility.Initialize(Of Single)(m_eSzrDicke, 0)
    Utility.Initialize(Of Int16)(m_iRGBinnen, 0)
    Utility.Initialize(Of Int16)(m_iRGBaussen, 0)

  End Sub
  ''' <summary>
  ''' Builds the record directly from bytes produced by Serialize. The arrays already exist through
  ''' their field declarations, so Deserialize has arrays of length 3 to fill. The zeroing calls of
  ''' the default constructor are not run on this path.
  ''' </summary>
  Public Sub New(ByVal transformation() As Byte)
    Deserialize(transformation)
  End Sub
#End Region

#Region "Version"
  ''' <summary>
  ''' Reported through ITransformable.Version, so every instance, whatever its contents, returns 1.
  ''' </summary>
  Private Const s_Version As Integer = 1
  Public ReadOnly Property Version() As Integer Implements ITransformable.Version
    Get
      Return s_Version
    End Get
  End Property
#End Region

#Region "Eigenschaften"

  Public Property iWienerNr() As Int16
    Get
      Return m_iWienerNr
    End Get
    Set(ByVal value As Int16)
      m_iWienerNr = value
    End Set
  End Property

  Public Property iFarbNr() As Int16
    Get
      Return m_iFarbNr
    End Get
    Set(ByVal value As Int16)
      m_iFarbNr = value
    End Set
  End Property

  ''' <summary>
  ''' eLfm is declared after eMpx and eMpy, but it is the third value in the byte layout, ahead of
  ''' both. The wire position comes from Serialize and Deserialize, not from declaration order.
  ''' </summary>
  Public Property eLfm() As Single
    Get
      Return m_eLfm
    End Get
    Set(ByVal value As Single)
      m_eLfm = value
    End Set
  End Property

  Public Property eMpx() As Single
    Get
      Return m_eMpx
    End Get
    Set(ByVal value As Single)
      m_eMpx = value
    End Set
  End Property

  Public Property eMpy() As Single
    Get
      Return m_eMpy
    End Get
    Set(ByVal value As Single)
      m_eMpy = value
    End Set
  End Property

  ''' <summary>
  ''' The L and R coordinate groups each hold Ax, Ay, Ex, Ey and a radius. All ten are plain Single
  ''' values with no range checks, written as L group first, then R group.
  ''' </summary>
  Public Property eAxL() As Single
    Get
      Return m_eAxL
    End Get
    Set(ByVal value As Single)
      m_eAxL = value
    End Set
  End Property

  Public Property eAyL() As Single
    Get
      Return m_eAyL
    End Get
    Set(ByVal value As Single)
      m_eAyL = value
    End Set
  End Property

  Public Property eExL() As Single
    Get
      Return m_eExL
    End Get
    Set(ByVal value As Single)
      m_eExL = value
    End Set
  End Property

  Public Property eEyL() As Single
    Get
      Return m_eEyL
    End Get
    Set(ByVal value As Single)
      m_eEyL = value
    End Set
  End Property

  Public Property eRadiusL() As Single
    Get
      Return m_eRadiusL
    End Get
    Set(ByVal value As Single)
      m_eRadiusL = value
    End Set
  End Property

  Public Property eAxR() As Single
    Get
      Return m_eAxR
    End Get
    Set(ByVal value As Single)
      m_eAxR = value
    End Set
  End Property

  Public Property eAyR() As Single
    Get
      Return m_eAyR
    End Get
    Set(ByVal value As Single)
      m_eAyR = value
    End Set
  End Property

  Public Property eExR() As Single
    Get
      Return m_eExR
    End Get
    Set(ByVal value As Single)
      m_eExR = value
    End Set
  End Property

  Public Property eEyR() As Single
    Get
      Return m_eEyR
    End Get
    Set(ByVal value As Single)
      m_eEyR = value
    End Set
  End Property

  Public Property eRadiusR() As Single
    Get
      Return m_eRadiusR
    End Get
    Set(ByVal value As Single)
      m_eRadiusR = value
    End Set
  End Property

  Public Property iBreite() As Int16
    Get
      Return m_iBreite
    End Get
    Set(ByVal value As Int16)
      m_iBreite = value
    End Set
  End Property

  ''' <summary>
  ''' This pattern is shared by every FixedString property. Null is rejected with
  ''' ArgumentNullException. The stored object is then replaced by a new FixedString created with
  ''' the existing field's length, which is 20 here, not with the argument's own length. So the
  ''' width set in the declaration stays fixed for the life of the record.
  ''' </summary>
  Public Property sBezWiener() As FixedString
    Get
      Return m_sBezWiener
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sBezWiener = New FixedString(m_sBezWiener.Length, value)
    End Set
  End Property

  Public Property sKbezFarbe() As FixedString
    Get
      Return m_sKbezFarbe
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sKbezFarbe = New FixedString(m_sKbezFarbe.Length, value)
    End Set
  End Property

  ''' <summary>
  ''' Same guard as the other texts. The width kept here is 35, the only 35-wide text in the record.
  ''' </summary>
  Public Property sBezFarbe() As FixedString
    Get
      Return m_sBezFarbe
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sBezFarbe = New FixedString(m_sBezFarbe.Length, value)
    End Set
  End Property

  Public Property sRalNr() As FixedString
    Get
      Return m_sRalNr
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sRalNr = New FixedString(m_sRalNr.Length, value)
    End Set
  End Property

  Public Property sLieferant() As FixedString
    Get
      Return m_sLieferant
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sLieferant = New FixedString(m_sLieferant.Length, value)
    End Set
  End Property

  ''' <summary>
  ''' The four Spr key texts, this one through sSprKey, are each 20 wide. They are written and read
  ''' as one consecutive run right after sLieferant.
  ''' </summary>
  Public Property sSprSystemKey() As FixedString
    Get
      Return m_sSprSystemKey
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sSprSystemKey = New FixedString(m_sSprSystemKey.Length, value)
    End Set
  End Property

  Public Property sSprFarbSystemKey() As FixedString
    Get
      Return m_sSprFarbSystemKey
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sSprFarbSystemKey = New FixedString(m_sSprFarbSystemKey.Length, value)
    End Set
  End Property

  Public Property sSprLageSystemKey() As FixedString
    Get
      Return m_sSprLageSystemKey
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sSprLageSystemKey = New FixedString(m_sSprLageSystemKey.Length, value)
    End Set
  End Property

  Public Property sSprKey() As FixedString
    Get
      Return m_sSprKey
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sSprKey = New FixedString(m_sSprKey.Length, value)
    End Set
  End Property

  ''' <summary>
  ''' The display texts that follow are wider: 100 for Bez, Bem, FarbBez and LageBez, and 110 for
  ''' Text and FarbText. The width-preserving setter keeps those sizes whatever value is assigned.
  ''' </summary>
  Public Property sSprBez() As FixedString
    Get
      Return m_sSprBez
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sSprBez = New FixedString(m_sSprBez.Length, value)
    End Set
  End Property

  Public Property sSprText() As FixedString
    Get
      Return m_sSprText
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sSprText = New FixedString(m_sSprText.Length, value)
    End Set
  End Property

  Public Property sSprBem() As FixedString
    Get
      Return m_sSprBem
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sSprBem = New FixedString(m_sSprBem.Length, value)
    End Set
  End Property

  Public Property sSprFarbKey() As FixedString
    Get
      Return m_sSprFarbKey
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sSprFarbKey = New FixedString(m_sSprFarbKey.Length, value)
    End Set
  End Property

  Public Property sSprFarbBez() As FixedString
    Get
      Return m_sSprFarbBez
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sSprFarbBez = New FixedString(m_sSprFarbBez.Length, value)
    End Set
  End Property

  Public Property sSprFarbText() As FixedString
    Get
      Return m_sSprFarbText
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sSprFarbText = New FixedString(m_sSprFarbText.Length, value)
    End Set
  End Property

  Public Property sSprFarbPrGrp() As FixedString
    Get
      Return m_sSprFarbPrGrp
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sSprFarbPrGrp = New FixedString(m_sSprFarbPrGrp.Length, value)
    End Set
  End Property
  Public Property sSprLageBez() As FixedString
    Get
      Return m_sSprLageBez
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sSprLageBez = New FixedString(m_sSprLageBez.Length, value)
    End Set
  End Property

  ''' <summary>
  ''' Single value kept separate from the Int16 iBreite. Deserialize fills it through its backing
  ''' field, not through this property.
  ''' </summary>
  Public Property eSprBreite() As Single
    Get
      Return m_eSprBreite
    End Get
    Set(ByVal value As Single)
      m_eSprBreite = value
    End Set
  End Property

  ''' <summary>
  ''' The getter hands out the internal array itself, so element writes by a caller change this
  ''' record directly. The setter never replaces the array. It rejects null, rejects any length
  ''' other than the current one (3), and copies the elements in. For example, passing a two-element
  ''' array throws ArgumentOutOfRangeException and leaves the old three values untouched.
  ''' </summary>
  Public Property eSzrDicke() As Single()
    Get
      Return m_eSzrDicke
    End Get
    Set(ByVal value As Single())
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      If m_eSzrDicke.Length <> value.Length Then
        Throw New ArgumentOutOfRangeException("value")
      End If

      Array.Copy(value, m_eSzrDicke, value.Length)
    End Set
  End Property

  Public Property iResultFlag() As Int16
    Get
      Return m_iResultFlag
    End Get
    Set(ByVal value As Int16)
      m_iResultFlag = value
    End Set
  End Property

  Public Property iFarbeChanged() As Int16
    Get
      Return m_iFarbeChanged
    End Get
    Set(ByVal value As Int16)
      m_iFarbeChanged = value
    End Set
  End Property

  ''' <summary>
  ''' Same rule for the inner RGB triple. The value must be exactly three Int16 values, which are
  ''' copied into the existing array, and the getter exposes that live array.
  ''' </summary>
  Public Property iRGBinnen() As Int16()
    Get
      Return m_iRGBinnen
    End Get
    Set(ByVal value As Int16())
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      If m_iRGBinnen.Length <> value.Length Then
        Throw New ArgumentOutOfRangeException("value")
      End If

      Array.Copy(value, m_iRGBinnen, value.Length)
    End Set
  End Property

  ''' <summary>
  ''' The outer RGB triple follows the identical null check, the length-must-equal-3 check and the
  ''' copy into the existing array.
  ''' </summary>
  Public Property iRGBaussen() As Int16()
    Get
      Return m_iRGBaussen
    End Get
    Set(ByVal value As Int16())
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      If m_iRGBaussen.Length <> value.Length Then
        Throw New ArgumentOutOfRangeException("value")
      End If

      Array.Copy(value, m_iRGBaussen, value.Length)
    End Set
  End Property

  ''' <summary>
  ''' Unlike the FixedString properties, this setter stores the passed collection as given, with
  ''' only a null check. After assignment the caller and the record hold the same object.
  ''' </summary>
  Public Property sSprRal() As FixedStringCollection
    Get
      Return m_sSprRal
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If

      m_sSprRal = value
    End Set
  End Property

  ''' <summary>
  ''' Same as sSprRal: null is rejected, and any other collection is stored by reference without
  ''' copying.
  ''' </summary>
  Public Property sBestellkode() As FixedStringCollection
    Get
      Return m_sBestellkode
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If

      m_sBestellkode = value
    End Set
  End Property

  Public Property iNichtAuswerten() As Int16
    Get
      Return m_iNichtAuswerten
    End Get
    Set(ByVal value As Int16)
      m_iNichtAuswerten = value
    End Set
  End Property


  ' Felder, die aber nicht in die T-NF aufgenommen werden.

  ' aFarbeChanged
  ' Hier in der Klasse absichtlich weggelassen und durch iFarbeChanged ersetzt.

  ' aFolienTyp[2]
  ' Wird derzeit nicht benutzt.

  ' aAusfArt
  ' Wird derzeit nicht benutzt.

  ' kHVersion
  ' Wird derzeit nicht benutzt.
#End Region

#Region "Methoden"
  ''' <summary>
  ''' Reads values in exactly the order Serialize writes them. Inserting, removing or moving one
  ''' value here without the same change in Serialize and SizeOf would make every later value come
  ''' from the wrong bytes. Most values are passed as their public properties. eSprBreite and
  ''' eSzrDicke are passed as their backing fields instead.
  ''' </summary>
  Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
    Dim a As ArchiveStream = New ArchiveStream(transformation)

    ' If a read throws, the Finally block still flushes and closes the stream and the exception
    ' propagates to the caller. Values read before the failure stay in the record.
    Try
      Utility.Deserialize(a, iWienerNr)
      Utility.Deserialize(a, iFarbNr)
      Utility.Deserialize(a, eLfm)
      Utility.Deserialize(a, eMpx)
      Utility.Deserialize(a, eMpy)
      Utility.Deserialize(a, eAxL)
      Utility.Deserialize(a, eAyL)
      Utility.Deserialize(a, eExL)
      Utility.Deserialize(a, eEyL)
      Utility.Deserialize(a, eRadiusL)
      Utility.Deserialize(a, eAxR)
      Utility.Deserialize(a, eAyR)
      Utility.Deserialize(a, eExR)
      Utility.Deserialize(a, eEyR)
      Utility.Deserialize(a, eRadiusR)
      Utility.Deserialize(a, iBreite)
      Utility.Deserialize(a, sBezWiener)
      Utility.Deserialize(a, sKbezFarbe)
      Utility.Deserialize(a, sBezFarbe)
      Utility.Deserialize(a, sRalNr)
      Utility.Deserialize(a, sLieferant)

      ' The three system-key texts come next, followed by the nine Spr display texts. This matches
      ' the write order in Serialize.
      Utility.Deserialize(a, sSprSystemKey)
      Utility.Deserialize(a, sSprFarbSystemKey)
      Utility.Deserialize(a, sSprLageSystemKey)

      Utility.Deserialize(a, sSprKey)
      Utility.Deserialize(a, sSprBez)
      Utility.Deserialize(a, sSprText)
      Utility.Deserialize(a, sSprBem)
      Utility.Deserialize(a, sSprFarbKey)
      Utility.Deserialize(a, sSprFarbBez)
      Utility.Deserialize(a, sSprFarbText)
      Utility.Deserialize(a, sSprFarbPrGrp)
      Utility.Deserialize(a, sSprLageBez)
      Utility.Deserialize(a, m_eSprBreite)
      ' The thickness triple is read straight into the existing array field, which already has
      ' three elements from its declaration.
      Utility.Deserialize(a, m_eSzrDicke)
      Utility.Deserialize(a, iResultFlag)
      Utility.Deserialize(a, iFarbeChanged)

      ' The two RGB triples follow the two Int16 flags and come before the two collections. Inner
      ' comes before outer, as in Serialize.
      Utility.Deserialize(a, iRGBinnen)
      Utility.Deserialize(a, iRGBaussen)

      ' The collections come last before the closing flag, with sSprRal first and then
      ' sBestellkode.
      Utility.Deserialize(a, sSprRal)
      Utility.Deserialize(a, sBestellkode)
      Utility.Deserialize(a, iNichtAuswerten)
    Finally
      a.Flush()
      a.Close()
    End Try
  End Sub
  ''' <summary>
  ''' Starts from a default instance, so the result's arrays exist with three elements each. It then
  ''' copies every value across, so the result never shares an array with this record.
  ''' </summary>
  Public Function Clone() As wierecord Implements ISimpleCloneable(Of wierecord).Clone
    Dim result As wierecord = New wierecord()

    result.iWienerNr = Me.iWienerNr
    result.iFarbNr = Me.iFarbNr
    result.eLfm = Me.eLfm
    result.eMpx = Me.eMpx
    result.eMpy = Me.eMpy
    result.eAxL = Me.eAxL
    result.eAyL = Me.eAyL
    result.eExL = Me.eExL
    result.eEyL = Me.eEyL
    ' Both radii are copied: eRadiusR in this block and eRadiusL in the next. Each assignment
    ' targets its own property, so their position among the other lines has no effect.
    result.eRadiusR = Me.eRadiusR

    result.eAxR = Me.eAxR
    result.eAyR = Me.eAyR
    result.eExR = Me.eExR
    result.eEyR = Me.eEyR
    result.eRadiusL = Me.eRadiusL
    result.iBreite = Me.iBreite
    ' Each FixedString goes through Clone and then through the setter. The setter creates yet
    ' another FixedString of the target field's own width.
    result.sBezWiener = Me.sBezWiener.Clone()

    result.sKbezFarbe = Me.sKbezFarbe.Clone()
    result.sBezFarbe = Me.sBezFarbe.Clone()
    result.sRalNr = Me.sRalNr.Clone()
    result.sLieferant = Me.sLieferant.Clone()

    result.sSprSystemKey = Me.sSprSystemKey.Clone()
    result.sSprFarbSystemKey = Me.sSprFarbSystemKey.Clone()
    result.sSprLageSystemKey = Me.sSprLageSystemKey.Clone()
    result.sSprKey = Me.sSprKey.Clone()
    result.sSprBez = Me.sSprBez.Clone()
    result.sSprText = Me.sSprText.Clone()
    result.sSprBem = Me.sSprBem.Clone()
    result.sSprFarbKey = Me.sSprFarbKey.Clone()
    result.sSprFarbBez = Me.sSprFarbBez.Clone()
    result.sSprFarbText = Me.sSprFarbText.Clone()
    result.sSprFarbPrGrp = Me.sSprFarbPrGrp.Clone()
    result.sSprLageBez = Me.sSprLageBez.Clone()
    result.eSprBreite = Me.eSprBreite

    ' Array.Copy writes into the clone's preallocated arrays. The lengths match because both sides
    ' were declared with three elements.
    Array.Copy(Me.eSzrDicke, result.eSzrDicke, Me.eSzrDicke.Length)
    result.iResultFlag = Me.iResultFlag
    result.iFarbeChanged = Me.iFarbeChanged
    Array.Copy(Me.iRGBinnen, result.iRGBinnen, Me.iRGBinnen.Length)
    Array.Copy(Me.iRGBaussen, result.iRGBaussen, Me.iRGBaussen.Length)
    ' The collection setters store whatever reference they receive. The result therefore holds the
    ' objects returned by Clone, not this record's own collections.
    result.sSprRal = Me.sSprRal.Clone()
    result.sBestellkode = Me.sBestellkode.Clone()
    result.iNichtAuswerten = Me.iNichtAuswerten

    Return result
  End Function
  ''' <summary>
  ''' Sums Utility.SizeOf over the same 42 values, in the same order as Serialize writes them. The
  ''' total is the capacity Serialize gives its ArchiveStream. A value added to Serialize but not
  ''' here would make the two disagree. The leading 0 lets every term share the same plus form.
  ''' </summary>
  Public Function SizeOf() As Integer Implements ITransformable.SizeOf
    Return 0 _
      + Utility.SizeOf(iWienerNr) _
      + Utility.SizeOf(iFarbNr) _
      + Utility.SizeOf(eLfm) _
      + Utility.SizeOf(eMpx) _
      + Utility.SizeOf(eMpy) _
      + Utility.SizeOf(eAxL) _
      + Utility.SizeOf(eAyL) _
      + Utility.SizeOf(eExL) _
      + Utility.SizeOf(eEyL) _
      + Utility.SizeOf(eRadiusL) _
      + Utility.SizeOf(eAxR) _
      + Utility.SizeOf(eAyR) _
      + Utility.SizeOf(eExR) _
      + Utility.SizeOf(eEyR) _
      + Utility.SizeOf(eRadiusR) _
      + Utility.SizeOf(iBreite) _
      + Utility.SizeOf(sBezWiener) _
      + Utility.SizeOf(sKbezFarbe) _
      + Utility.SizeOf(sBezFarbe) _
      + Utility.SizeOf(sRalNr) _
      + Utility.SizeOf(sLieferant) _
      + Utility.SizeOf(sSprSystemKey) _
      + Utility.SizeOf(sSprFarbSystemKey) _
      + Utility.SizeOf(sSprLageSystemKey) _
      + Utility.SizeOf(sSprKey) _
      + Utility.SizeOf(sSprBez) _
      + Utility.SizeOf(sSprText) _
      + Utility.SizeOf(sSprBem) _
      + Utility.SizeOf(sSprFarbKey) _
      + Utility.SizeOf(sSprFarbBez) _
      + Utility.SizeOf(sSprFarbText) _
      + Utility.SizeOf(sSprFarbPrGrp) _
      + Utility.SizeOf(sSprLageBez) _
      + Utility.SizeOf(eSprBreite) _
      + Utility.SizeOf(eSzrDicke) _
      + Utility.SizeOf(iResultFlag) _
      + Utility.SizeOf(iFarbeChanged) _
      + Utility.SizeOf(iRGBinnen) _
      + Utility.SizeOf(iRGBaussen) _
      + Utility.SizeOf(sSprRal) _
      + Utility.SizeOf(sBestellkode) _
      + Utility.SizeOf(iNichtAuswerten)
  End Function

  ''' <summary>
  ''' Pre-sizes the stream with SizeOf, then appends each value's bytes in wire order. It returns
  ''' the stream contents from ToArray.
  ''' </summary>
  Public Function Serialize() As Byte() Implements ITransformable.Serialize
    Dim a As ArchiveStream = New ArchiveStream(Me.SizeOf())
    Dim result() As Byte = Nothing

    Try
      a.WriteBytes(Utility.Serialize(iWienerNr))
      a.WriteBytes(Utility.Serialize(iFarbNr))
      a.WriteBytes(Utility.Serialize(eLfm))
      a.WriteBytes(Utility.Serialize(eMpx))
      a.WriteBytes(Utility.Serialize(eMpy))
      a.WriteBytes(Utility.Serialize(eAxL))
      a.WriteBytes(Utility.Serialize(eAyL))
      a.WriteBytes(Utility.Serialize(eExL))
      a.WriteBytes(Utility.Serialize(eEyL))
      a.WriteBytes(Utility.Serialize(eRadiusL))
      a.WriteBytes(Utility.Serialize(eAxR))
      a.WriteBytes(Utility.Serialize(eAyR))
      a.WriteBytes(Utility.Serialize(eExR))
      a.WriteBytes(Utility.Serialize(eEyR))
      a.WriteBytes(Utility.Serialize(eRadiusR))
      a.WriteBytes(Utility.Serialize(iBreite))
      ' Each FixedString is written at its fixed declared width, as kept by its setter. This keeps
      ' the sizes of these text slots independent of the text they hold.
      a.WriteBytes(Utility.Serialize(sBezWiener))
      a.WriteBytes(Utility.Serialize(sKbezFarbe))
      a.WriteBytes(Utility.Serialize(sBezFarbe))
      a.WriteBytes(Utility.Serialize(sRalNr))
      a.WriteBytes(Utility.Serialize(sLieferant))

      a.WriteBytes(Utility.Serialize(sSprSystemKey))
      a.WriteBytes(Utility.Serialize(sSprFarbSystemKey))
      a.WriteBytes(Utility.Serialize(sSprLageSystemKey))

      a.WriteBytes(Utility.Serialize(sSprKey))
      a.WriteBytes(Utility.Serialize(sSprBez))
      a.WriteBytes(Utility.Serialize(sSprText))
      a.WriteBytes(Utility.Serialize(sSprBem))
      a.WriteBytes(Utility.Serialize(sSprFarbKey))
      a.WriteBytes(Utility.Serialize(sSprFarbBez))
      a.WriteBytes(Utility.Serialize(sSprFarbText))
      a.WriteBytes(Utility.Serialize(sSprFarbPrGrp))
      a.WriteBytes(Utility.Serialize(sSprLageBez))
      a.WriteBytes(Utility.Serialize(eSprBreite))
      ' Written in this order: thickness triple, ResultFlag, FarbeChanged, inner RGB, outer RGB.
      ' Deserialize reads them back in the same order.
      a.WriteBytes(Utility.Serialize(eSzrDicke))
      a.WriteBytes(Utility.Serialize(iResultFlag))
      a.WriteBytes(Utility.Serialize(iFarbeChanged))
      a.WriteBytes(Utility.Serialize(iRGBinnen))
      a.WriteBytes(Utility.Serialize(iRGBaussen))

      a.WriteBytes(Utility.Serialize(sSprRal))
      a.WriteBytes(Utility.Serialize(sBestellkode))
      a.WriteBytes(Utility.Serialize(iNichtAuswerten))

      ' ToArray is taken inside the Try, before Flush and Close. If any write throws, the stream
      ' is still closed, the exception propagates and Return is never reached.
      result = a.ToArray()
    Finally
      a.Flush()
      a.Close()
    End Try

    ' The result holds the bytes that the byte-array constructor and Deserialize expect, in the
    ' layout described above.
    Return result
  End Function
#End Region

End Class
End Namespace
