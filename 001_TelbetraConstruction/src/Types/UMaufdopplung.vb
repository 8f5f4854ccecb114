' Holds one fixed-layout record of twenty fields, two of them fixed-length arrays, and converts it
' to and from a byte array through ArchiveStream and the Utility helpers. Deserialize, SizeOf and
' Serialize list the fields in the same order. Any added, removed or reordered field has to be
' changed in all three and in Clone. The parameterless constructor prepares the fbwerte and tNF
' arrays, and both the byte-array constructor and Clone go through it before filling them. The
' array setters copy into the existing arrays instead of replacing them, so the array lengths stay
' fixed.
Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class UMaufdopplung

  Implements ISimpleCloneable(Of UMaufdopplung), ITransformable

#Region " Invariants "

  Private Const s_Version As Integer = 1

#End Region
#Region " Properties "

  Public Property kz() As Byte

  ''' <summary>
  ''' Serien Nr bei auftragsspez. Profilen LibCode im', im UM die Nr.
  ''' </summary>
  Public Property snr() As Byte2
    Get
      Return Me.m_snr
    End Get
    Set(ByVal value As Byte2)
      ' Each object-typed property rejects Nothing the same way; together with the field
      ' initializer, this keeps every backing field non-null for Clone, SizeOf and Serialize.
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_snr = value
    End Set
  End Property
  Private m_snr As Byte2 = New Byte2

  ''' <summary>
  ''' Breite des Aufdopplungsteils
  ''' </summary>
  Public Property breite() As Byte4
    Get
      Return Me.m_breite
    End Get
    Set(ByVal value As Byte4)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_breite = value
    End Set
  End Property
  Private m_breite As Byte4 = New Byte4

  ''' <summary>
  ''' Zukunft Profilname (projektelement.name)
  ''' </summary>
  Public Property profnr() As Byte11
    Get
      Return Me.m_profnr
    End Get
    Set(ByVal value As Byte11)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_profnr = value
    End Set
  End Property
  Private m_profnr As Byte11 = New Byte11

  ''' <summary>
  ''' Profilnummer alt (Startprofil)
  ''' </summary>
  Public Property aprofnr() As Byte11
    Get
      Return Me.m_aprofnr
    End Get
    Set(ByVal value As Byte11)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_aprofnr = value
    End Set
  End Property
  Private m_aprofnr As Byte11 = New Byte11

  ''' <summary>
  ''' Begin Eckwinkel
  ''' </summary>
  Public Property eckvbA() As Byte2S
    Get
      Return Me.m_eckvbA
    End Get
    Set(ByVal value As Byte2S)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_eckvbA = value
    End Set
  End Property
  Private m_eckvbA As Byte2S = New Byte2S

  ''' <summary>
  ''' End Eckwinkel
  ''' </summary>
  Public Property eckvbE() As Byte2S
    Get
      Return Me.m_eckvbE
    End Get
    Set(ByVal value As Byte2S)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_eckvbE = value
    End Set
  End Property
  Private m_eckvbE As Byte2S = New Byte2S

  Public Property text() As Byte20
    Get
      Return Me.m_text
    End Get
    Set(ByVal value As Byte20)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_text = value
    End Set
  End Property
  Private m_text As Byte20 = New Byte20

  Public Property kzfb() As Byte

  Public Property fbwerte() As Byte4()
    Get
      Return Me.m_fbwerte
    End Get
    Set(ByVal value As Byte4())
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      ' Only an array of exactly the current length is accepted; here that is five entries, so
      ' passing four or six throws ArgumentOutOfRangeException.
      If (Me.m_fbwerte.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")

      ' Elements are copied into the existing array, so the field keeps its reference and any
      ' array obtained earlier from the getter sees the new entries. Array.Copy copies the Byte4
      ' references, so the caller's array and this one share those element objects.
      Array.Copy(value, Me.m_fbwerte, value.Length)
    End Set
  End Property
  ''' <summary>
  ''' An upper bound of 4 gives five entries, numbered 0 to 4.
  ''' </summary>
  Private m_fbwerte As Byte4() = New Byte4(4) {}


  Public Property hz() As Byte

  ''' <summary>
  ''' Lage y zum Nullpunkt gemessen bei Lagefaktor 1
  ''' </summary>
  Public Property yLage() As Byte

  ''' <summary>
  ''' Anzahl der Nutfalzbeschreibung für die Ausgabe
  ''' </summary>
  Public Property iAnzNF() As Byte2
    Get
      Return Me.m_iAnzNF
    End Get
    Set(ByVal value As Byte2)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_iAnzNF = value
    End Set
  End Property
  Private m_iAnzNF As Byte2 = New Byte2

  Public Property tNF() As UMnutfalz()
    Get
      Return Me.m_tNF
    End Get
    Set(ByVal value As UMnutfalz())
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      ' This follows the same rule as fbwerte: the value must have exactly four entries.
      If (Me.m_tNF.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")

      Array.Copy(value, Me.m_tNF, value.Length)
    End Set
  End Property
  ''' <summary>
  ''' An upper bound of 3 gives four UMnutfalz entries, independent of the count held in iAnzNF.
  ''' </summary>
  Private m_tNF As UMnutfalz() = New UMnutfalz(3) {}

  ''' <summary>
  ''' variante Nutlage o -größe
  ''' </summary>
  Public Property sVarNF() As Byte11
    Get
      Return Me.m_sVarNF
    End Get
    Set(ByVal value As Byte11)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_sVarNF = value
    End Set
  End Property
  Private m_sVarNF As Byte11 = New Byte11

  ''' <summary>
  ''' Lieferart (Pos.art)
  ''' </summary>
  Public Property iLieferArt() As Byte2
    Get
      Return Me.m_iLieferArt
    End Get
    Set(ByVal value As Byte2)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_iLieferArt = value
    End Set
  End Property
  Private m_iLieferArt As Byte2 = New Byte2

  ''' <summary>
  ''' Dicke des Aufdopplungsteils (Profilerweiterung E)
  ''' </summary>
  Public Property eDicke() As Byte4
    Get
      Return Me.m_eDicke
    End Get
    Set(ByVal value As Byte4)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_eDicke = value
    End Set
  End Property
  Private m_eDicke As Byte4 = New Byte4

  ''' <summary>
  ''' Änderungskennzeichen Teil
  ''' </summary>
  Public Property iChange() As Byte2
    Get
      Return Me.m_iChange
    End Get
    Set(ByVal value As Byte2)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_iChange = value
    End Set
  End Property
  Private m_iChange As Byte2 = New Byte2

  ''' <summary>
  ''' Profilerweiterung (String)
  ''' </summary>
  Public Property sProfilErw() As Byte9
    Get
      Return Me.m_sProfilErw
    End Get
    Set(ByVal value As Byte9)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_sProfilErw = value
    End Set
  End Property
  Private m_sProfilErw As Byte9 = New Byte9

  ''' <summary>
  ''' Variante (Attribute)
  ''' </summary>
  Public Property sProfilVariante() As Byte20
    Get
      Return Me.m_sProfilVariante
    End Get
    Set(ByVal value As Byte20)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_sProfilVariante = value
    End Set
  End Property
  Private m_sProfilVariante As Byte20 = New Byte20

#End Region
#Region " Construction "

  Public Sub New()
    ' -- default --

    Utility.Initialize(Of Byte4)(fbwerte)
    ' Both arrays start with Nothing in every slot; Initialize is called on them here, before
    ' anything reads or clones them.
    Utility.Initialize(Of UMnutfalz)(tNF)
  End Sub

  Public Sub New(ByVal transformation As Byte())
    ' Chaining to Me.New() runs Initialize on fbwerte and tNF before Deserialize reads into them;
    ' without it, Deserialize would receive arrays that never went through Initialize.
    Me.New()
    Deserialize(transformation)
  End Sub

#End Region
#Region " ITransformable Members "

  Public ReadOnly Property Version() As Integer Implements ITransformable.Version
    Get
      Return s_Version
    End Get
  End Property

  Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize

    Dim a As New ArchiveStream(transformation)

    Try
      ' Single Byte properties use the explicit Of Byte form and the rest rely on type inference.
      ' This order is the byte layout and must match Serialize and SizeOf.
      Utility.Deserialize(Of Byte)(a, kz)
      Utility.Deserialize(a, snr)
      Utility.Deserialize(a, breite)
      Utility.Deserialize(a, profnr)
      Utility.Deserialize(a, aprofnr)
      Utility.Deserialize(a, eckvbA)
      Utility.Deserialize(a, eckvbE)
      Utility.Deserialize(a, text)
      Utility.Deserialize(Of Byte)(a, kzfb)
      Utility.Deserialize(a, fbwerte)
      Utility.Deserialize(Of Byte)(a, hz)
      Utility.Deserialize(Of Byte)(a, yLage)
      ' iAnzNF is read as a field of its own; the whole tNF array is read after it, whatever count
      ' iAnzNF holds.
      Utility.Deserialize(a, iAnzNF)
      Utility.Deserialize(a, tNF)
      Utility.Deserialize(a, sVarNF)
      Utility.Deserialize(a, iLieferArt)
      Utility.Deserialize(a, eDicke)
      Utility.Deserialize(a, iChange)
      Utility.Deserialize(a, sProfilErw)
      Utility.Deserialize(a, sProfilVariante)
    Finally
      a.Flush()
      a.Close()
    End Try

  End Sub

#End Region
#Region " ISimpleCloneable<UMaufdopplung> Members "

  Public Function Clone() As UMaufdopplung Implements ISimpleCloneable(Of UMaufdopplung).Clone

    ' New UMaufdopplung runs the parameterless constructor, so r already has initialized fbwerte
    ' and tNF arrays to clone into.
    Dim r As New UMaufdopplung

    ' Byte properties are copied as values, and every object-typed property is cloned, so the copy
    ' shares none of them with the source.
    r.kz = kz
    r.snr = snr.Clone
    r.breite = breite.Clone
    r.profnr = profnr.Clone
    r.aprofnr = aprofnr.Clone
    r.eckvbA = eckvbA.Clone
    r.eckvbE = eckvbE.Clone
    r.text = text.Clone
    r.kzfb = kzfb
    ' The setter would copy only element references and leave both instances sharing them, so the
    ' arrays go through Utility.Clone into r's own arrays instead.
    Utility.Clone(fbwerte, r.fbwerte)
    r.hz = hz
    r.yLage = yLage
    r.iAnzNF = iAnzNF.Clone
    Utility.Clone(tNF, r.tNF)
    r.sVarNF = sVarNF.Clone
    r.iLieferArt = iLieferArt.Clone
    r.eDicke = eDicke.Clone
    r.iChange = iChange.Clone
    r.sProfilErw = sProfilErw.Clone
    r.sProfilVariante = sProfilVariante.Clone

    Return r

  End Function

#End Region
#Region " Overloads "

  Public Function SizeOf() As Integer Implements ITransformable.SizeOf
    ' The total sets the ArchiveStream size in Serialize, so it must cover the same fields in the
    ' same order with the same Of Byte forms.
    Return Utility.SizeOf(Of Byte)(kz) + Utility.SizeOf(snr) + Utility.SizeOf(breite) _
           + Utility.SizeOf(profnr) + Utility.SizeOf(aprofnr) + Utility.SizeOf(eckvbA) + Utility.SizeOf(eckvbE) + Utility.SizeOf(text) _
           + Utility.SizeOf(Of Byte)(kzfb) + Utility.SizeOf(fbwerte) + Utility.SizeOf(Of Byte)(hz) _
           + Utility.SizeOf(Of Byte)(yLage) + Utility.SizeOf(iAnzNF) + Utility.SizeOf(tNF) + Utility.SizeOf(sVarNF) _
           + Utility.SizeOf(iLieferArt) + Utility.SizeOf(eDicke) + Utility.SizeOf(iChange) + Utility.SizeOf(sProfilErw) _
           + Utility.SizeOf(sProfilVariante)
  End Function

  Public Function Serialize() As Byte() Implements ITransformable.Serialize

    Dim a As New ArchiveStream(SizeOf)
    Dim t As Byte() = Nothing

    Try
      a.WriteBytes(Utility.Serialize(Of Byte)(kz))
      a.WriteBytes(Utility.Serialize(snr))
      a.WriteBytes(Utility.Serialize(breite))
      a.WriteBytes(Utility.Serialize(profnr))
      a.WriteBytes(Utility.Serialize(aprofnr))
      a.WriteBytes(Utility.Serialize(eckvbA))
      a.WriteBytes(Utility.Serialize(eckvbE))
      a.WriteBytes(Utility.Serialize(text))
      a.WriteBytes(Utility.Serialize(Of Byte)(kzfb))
      a.WriteBytes(Utility.Serialize(fbwerte))
      a.WriteBytes(Utility.Serialize(Of Byte)(hz))
      a.WriteBytes(Utility.Serialize(Of Byte)(yLage))
      a.WriteBytes(Utility.Serialize(iAnzNF))
      a.WriteBytes(Utility.Serialize(tNF))
      a.WriteBytes(Utility.Serialize(sVarNF))
      a.WriteBytes(Utility.Serialize(iLieferArt))
      a.WriteBytes(Utility.Serialize(eDicke))
      a.WriteBytes(Utility.Serialize(iChange))
      a.WriteBytes(Utility.Serialize(sProfilErw))
      a.WriteBytes(Utility.Serialize(sProfilVariante))

      ' ToArray runs inside Try; if a write throws, Finally still flushes and closes the stream
      ' and the exception propagates to the caller.
      t = a.ToArray
    Finally
      a.Flush()
      a.Close()
    End Try

    Return t

  End Function

#End Region

End Class
End Namespace
