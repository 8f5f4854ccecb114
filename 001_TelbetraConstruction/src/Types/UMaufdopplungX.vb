' Holds a fixed-layout record of fifteen fields with the same leading fields and order as
' UMaufdopplung, converting it to and from a byte array through ArchiveStream and Utility. Several
' field types differ: profnr, aprofnr and sVarNF are Byte11X, text is Byte20X, eckvbA and eckvbE
' are Byte2 rather than Byte2S, and tNF holds UMnutfalzX. The record ends after sVarNF.
' Deserialize, SizeOf, Serialize and Clone list the fields in one order and must be changed
' together. The parameterless constructor prepares the two arrays, and both the byte-array
' constructor and Clone depend on it.
Imports Telbetra.Framework.IO

Namespace Types
''' <summary>
''' Version: 1<br/>
''' Größe: 116 Byte
''' </summary>
Public NotInheritable Class UMaufdopplungX

  Implements ISimpleCloneable(Of UMaufdopplungX), ITransformable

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
  Public Property profnr() As Byte11X
    Get
      Return Me.m_profnr
    End Get
    Set(ByVal value As Byte11X)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_profnr = value
    End Set
  End Property
  Private m_profnr As Byte11X = New Byte11X

  ''' <summary>
  ''' Profilnummer alt (Startprofil)
  ''' </summary>
  Public Property aprofnr() As Byte11X
    Get
      Return Me.m_aprofnr
    End Get
    Set(ByVal value As Byte11X)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_aprofnr = value
    End Set
  End Property
  Private m_aprofnr As Byte11X = New Byte11X

  ''' <summary>
  ''' Begin Eckwinkel
  ''' </summary>
  Public Property eckvbA() As Byte2
    Get
      Return Me.m_eckvbA
    End Get
    Set(ByVal value As Byte2)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_eckvbA = value
    End Set
  End Property
  Private m_eckvbA As Byte2 = New Byte2

  ''' <summary>
  ''' End Eckwinkel
  ''' </summary>
  Public Property eckvbE() As Byte2
    Get
      Return Me.m_eckvbE
    End Get
    Set(ByVal value As Byte2)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_eckvbE = value
    End Set
  End Property
  Private m_eckvbE As Byte2 = New Byte2

  Public Property text() As Byte20X
    Get
      Return Me.m_text
    End Get
    Set(ByVal value As Byte20X)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_text = value
    End Set
  End Property
  Private m_text As Byte20X = New Byte20X

  Public Property kzfb() As Byte

  Public Property fbwerte() As Byte4()
    Get
      Return Me.m_fbwerte
    End Get
    Set(ByVal value As Byte4())
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      ' The new array must match the current length of five. Its elements are copied into the
      ' existing array, so the field reference never changes and the caller's array shares the
      ' Byte4 element objects.
      If (Me.m_fbwerte.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")

      Array.Copy(value, Me.m_fbwerte, value.Length)
    End Set
  End Property
  ''' <summary>
  ''' An upper bound of 4 gives five entries.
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

  Public Property tNF() As UMnutfalzX()
    Get
      Return Me.m_tNF
    End Get
    Set(ByVal value As UMnutfalzX())
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      ' Exactly four UMnutfalzX entries are accepted, and they are copied by reference into the
      ' existing array.
      If (Me.m_tNF.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")

      Array.Copy(value, Me.m_tNF, value.Length)
    End Set
  End Property
  ''' <summary>
  ''' An upper bound of 3 gives four entries, regardless of the count stored in iAnzNF.
  ''' </summary>
  Private m_tNF As UMnutfalzX() = New UMnutfalzX(3) {}

  ''' <summary>
  ''' variante Nutlage o -größe
  ''' </summary>
  Public Property sVarNF() As Byte11X
    Get
      Return Me.m_sVarNF
    End Get
    Set(ByVal value As Byte11X)
      If (value Is Nothing) Then Throw New ArgumentNullException("value")
      Me.m_sVarNF = value
    End Set
  End Property
  Private m_sVarNF As Byte11X = New Byte11X

#End Region
#Region " Construction "

  Public Sub New()
    ' -- default --

    Utility.Initialize(Of Byte4)(fbwerte)
    ' Both arrays are passed to Initialize here, before Deserialize or Clone touches them.
    Utility.Initialize(Of UMnutfalzX)(tNF)
  End Sub

  Public Sub New(ByVal transformation As Byte())
    ' Me.New() runs first, so the arrays that Deserialize reads into have already gone through
    ' Initialize.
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
      ' This order is the byte layout and must match Serialize. Reading stops after sVarNF, so any
      ' bytes after that field are left unread.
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
      Utility.Deserialize(a, iAnzNF)
      Utility.Deserialize(a, tNF)
      Utility.Deserialize(a, sVarNF)
    Finally
      a.Flush()
      ' Finally closes the stream even if a read throws, and the exception still reaches the
      ' caller.
      a.Close()
    End Try

  End Sub

#End Region
#Region " ISimpleCloneable<UMaufdopplungX> Members "

  Public Function Clone() As UMaufdopplungX Implements ISimpleCloneable(Of UMaufdopplungX).Clone

    ' The parameterless constructor gives r initialized arrays, which Utility.Clone then fills
    ' from this instance.
    Dim r As New UMaufdopplungX

    r.kz = kz
    r.snr = snr.Clone
    r.breite = breite.Clone
    r.profnr = profnr.Clone
    r.aprofnr = aprofnr.Clone
    r.eckvbA = eckvbA.Clone
    r.eckvbE = eckvbE.Clone
    r.text = text.Clone
    r.kzfb = kzfb
    Utility.Clone(fbwerte, r.fbwerte)
    r.hz = hz
    r.yLage = yLage
    r.iAnzNF = iAnzNF.Clone
    ' The setter would copy only element references, leaving both instances with the same
    ' UMnutfalzX objects, so the array goes through Utility.Clone instead.
    Utility.Clone(tNF, r.tNF)
    r.sVarNF = sVarNF.Clone

    Return r

  End Function

#End Region
#Region " Overloads "

  Public Function SizeOf() As Integer Implements ITransformable.SizeOf
    ' This sums the same fields in the same order as Serialize, and the result sizes the
    ' ArchiveStream there.
    Return Utility.SizeOf(Of Byte)(kz) + Utility.SizeOf(snr) + Utility.SizeOf(breite) _
           + Utility.SizeOf(profnr) + Utility.SizeOf(aprofnr) + Utility.SizeOf(eckvbA) + Utility.SizeOf(eckvbE) + Utility.SizeOf(text) _
           + Utility.SizeOf(Of Byte)(kzfb) + Utility.SizeOf(fbwerte) + Utility.SizeOf(Of Byte)(hz) _
           + Utility.SizeOf(Of Byte)(yLage) + Utility.SizeOf(iAnzNF) + Utility.SizeOf(tNF) + Utility.SizeOf(sVarNF)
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

      ' The array is taken inside Try, before Finally flushes and closes the stream.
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
