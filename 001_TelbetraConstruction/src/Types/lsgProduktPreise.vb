' Holds one set of product price figures (base prices, surcharges, discount rates, gross and net
' material prices) as 27 plain Double values, and turns that set into a flat byte sequence and
' back. Serialize writes each value through Utility.Serialize into an ArchiveStream created from
' SizeOf, Deserialize reads them back in the same sequence, and Clone copies them into a new
' instance. SizeOf, Serialize and Deserialize list the values in one shared order, and that order
' is the byte layout. Any value added, removed or moved has to change all three lists in step, and
' Clone as well.
#Region "Imports"

Imports Telbetra.Framework.IO

#End Region

Namespace Types

#Region "Classes"

   ''' <summary>Stellt die aktuellen Preise für die einzelnen Produkte dar.</summary>
   Public NotInheritable Class lsgProduktPreise
      Implements ISimpleCloneable(Of lsgProduktPreise), ITransformable

#Region "Member"

      ''' <summary>Grundpreis Produkt</summary>
      Private m_GrundpreisProdukt As Double
      ''' <summary>Zuschlag Glas</summary>
      Private m_ZuschlagGlas As Double
      ''' <summary>Zuschlag Fix</summary>
      Private m_ZuschlagFix As Double
      ''' <summary>Grundpreis Glas</summary>
      Private m_GrundpreisGlas As Double
      ''' <summary>Zuschlag Produkt</summary>
      Private m_ZuschlagProdukt As Double
      ''' <summary>Zuschlag Abstandshalter</summary>
      Private m_ZuschlagAbstHalter As Double
      ''' <summary>Zuschlag Sekundärdichtung</summary>
      Private m_ZuschlagSekDicht As Double
      ''' <summary>Zuschlag Gas</summary>
      Private m_ZuschlagGas As Double
      ''' <summary>Zuschlag Druckausgleich</summary>
      Private m_ZuschlagDruckAusgleich As Double
      ''' <summary>Zuschlag Randverbund/Rand Einfaerbung</summary>
      Private m_ZuschlagRandEinfaerb As Double
      ''' <summary>Zuschlag Stufenglas</summary>
      Private m_ZuschlagStufenglas As Double
      ''' <summary>Zuschlag Kantenbearbeitung</summary>
      Private m_ZuschlagKantenBearb As Double
      ''' <summary>Glas Preis</summary>
      Private m_GlasPreis As Double
      ''' <summary>Zuschlag Modell</summary>
      Private m_ZuschlagModell As Double
      ''' <summary>Zuschlag Proz</summary>
      Private m_ZuschlagProz As Double
      ''' <summary>Glaspreis Brutto</summary>
      Private m_GlaspreisBrutto As Double
      ''' <summary>Sprossen Grundpreis</summary>
      Private m_SprossenGrundpreis As Double
      ''' <summary>Sprossen Zuschlag</summary>
      Private m_SprossenZuschlag As Double
      ''' <summary>Sprossen Preis</summary>
      Private m_SprossenPreis As Double
      ''' <summary>Materialpreis Brutto</summary>
      Private m_MaterialpreisBrutto As Double
      ''' <summary>Glas Rabatt</summary>
      Private m_GlasRabatt As Double
      ''' <summary>Rabattsatz Glas</summary>
      Private m_RabattsatzGlas As Double
      ''' <summary>Rabattsatz Sprossen</summary>
      Private m_RabattsatzSprossen As Double
      ''' <summary>Materialpreis Netto</summary>
      Private m_MaterialpreisNetto As Double
      ''' <summary>Zuschlag Maut</summary>
      Private m_ZuschlagMaut As Double
      ''' <summary>Zuschlag Energie</summary>
      Private m_ZuschlagEnergie As Double
      ''' <summary>Zuweisungsvariable Glasspreis in Glaspreisdatei auf Zuschlag Glas im Kunden</summary>
      Private m_GlasMaterialPreis As Double

      ''' <summary>
      ''' Reported through Version, but Serialize doesn't write it into the byte output, so the
      ''' bytes carry no marker telling Deserialize which field order they were written with.
      ''' </summary>
      Private Const s_Version As Integer = 1

#End Region

#Region "  Constructor"

      ''' <summary>
      ''' Every price starts at 0.0, the default of Double, until a setter or Deserialize changes
      ''' it. Clone relies on this constructor and then assigns all 27 values.
      ''' </summary>
      Public Sub New()

         MyBase.New()

      End Sub

      ''' <summary>
      ''' Rebuilds an instance from bytes made by Serialize, so the array must hold the values in
      ''' the order Deserialize reads them. An exception while reading leaves the constructor after
      ''' Deserialize's Finally has run, and then no object reaches the caller.
      ''' </summary>
      Public Sub New(ByVal transformation As Byte())

         Me.Deserialize(transformation)

      End Sub

#End Region

#Region "Public Property"

      ''' <summary>
      ''' The 27 properties below are plain pass-through accessors with no range checks, no rounding
      ''' and no links between values. For example, setting GlasPreis leaves GlaspreisBrutto and
      ''' MaterialpreisNetto as they were, because no price is derived from another in this class.
      ''' </summary>
      Public Property GrundpreisProdukt() As Double
         Set(ByVal value As Double)
            m_GrundpreisProdukt = value
         End Set
         Get
            Return m_GrundpreisProdukt
         End Get
      End Property

      Public Property ZuschlagGlas() As Double
         Set(ByVal value As Double)
            m_ZuschlagGlas = value
         End Set
         Get
            Return m_ZuschlagGlas
         End Get
      End Property

      Public Property ZuschlagFix() As Double
         Set(ByVal value As Double)
            m_ZuschlagFix = value
         End Set
         Get
            Return m_ZuschlagFix
         End Get
      End Property

      Public Property GrundpreisGlas() As Double
         Set(ByVal value As Double)
            m_GrundpreisGlas = value
         End Set
         Get
            Return m_GrundpreisGlas
         End Get
      End Property

      Public Property ZuschlagProdukt() As Double
         Set(ByVal value As Double)
            m_ZuschlagProdukt = value
         End Set
         Get
            Return m_ZuschlagProdukt
         End Get
      End Property

      Public Property ZuschlagAbstHalter() As Double
         Set(ByVal value As Double)
            m_ZuschlagAbstHalter = value
         End Set
         Get
            Return m_ZuschlagAbstHalter
         End Get
      End Property

      Public Property ZuschlagSekDicht() As Double
         Set(ByVal value As Double)
            m_ZuschlagSekDicht = value
         End Set
         Get
            Return m_ZuschlagSekDicht
         End Get
      End Property

      Public Property ZuschlagGas() As Double
         Set(ByVal value As Double)
            m_ZuschlagGas = value
         End Set
         Get
            Return m_ZuschlagGas
         End Get
      End Property

      Public Property ZuschlagDruckAusgleich() As Double
         Set(ByVal value As Double)
            'Set der Infos aus ComPreseCluster in der Member
            m_ZuschlagDruckAusgleich = value
         End Set
         Get
            Return m_ZuschlagDruckAusgleich
         End Get
      End Property

      Public Property ZuschlagRandEinfaerb() As Double
         Set(ByVal value As Double)
            'Set der Infos aus ComPreseCluster in der Member
            m_ZuschlagRandEinfaerb = value
         End Set
         Get
            Return m_ZuschlagRandEinfaerb
         End Get
      End Property

      Public Property ZuschlagStufenglas() As Double
         Set(ByVal value As Double)
            m_ZuschlagStufenglas = value
         End Set
         Get
            Return m_ZuschlagStufenglas
         End Get
      End Property

      Public Property ZuschlagKantenBearb() As Double
         Set(ByVal value As Double)
            m_ZuschlagKantenBearb = value
         End Set
         Get
            Return m_ZuschlagKantenBearb
         End Get
      End Property

      Public Property GlasPreis() As Double
         Set(ByVal value As Double)
            m_GlasPreis = value
         End Set
         Get
            Return m_GlasPreis
         End Get
      End Property

      Public Property ZuschlagModell() As Double
         Set(ByVal value As Double)
            m_ZuschlagModell = value
         End Set
         Get
            Return m_ZuschlagModell
         End Get
      End Property

      Public Property ZuschlagProz() As Double
         Set(ByVal value As Double)
            m_ZuschlagProz = value
         End Set
         Get
            Return m_ZuschlagProz
         End Get
      End Property

      Public Property GlaspreisBrutto() As Double
         Set(ByVal value As Double)
            m_GlaspreisBrutto = value
         End Set
         Get
            Return m_GlaspreisBrutto
         End Get
      End Property

      Public Property SprossenGrundpreis() As Double
         Set(ByVal value As Double)
            m_SprossenGrundpreis = value
         End Set
         Get
            Return m_SprossenGrundpreis
         End Get
      End Property

      Public Property SprossenZuschlag() As Double
         Set(ByVal value As Double)
            m_SprossenZuschlag = value
         End Set
         Get
            Return m_SprossenZuschlag
         End Get
      End Property

      Public Property SprossenPreis() As Double
         Set(ByVal value As Double)
            m_SprossenPreis = value
         End Set
         Get
            Return m_SprossenPreis
         End Get
      End Property

      Public Property MaterialpreisBrutto() As Double
         Set(ByVal value As Double)
            m_MaterialpreisBrutto = value
         End Set
         Get
            Return m_MaterialpreisBrutto
         End Get
      End Property

      Public Property GlasRabatt() As Double
         Set(ByVal value As Double)
            m_GlasRabatt = value
         End Set
         Get
            Return m_GlasRabatt
         End Get
      End Property

      Public Property RabattsatzGlas() As Double
         Set(ByVal value As Double)
            m_RabattsatzGlas = value
         End Set
         Get
            Return m_RabattsatzGlas
         End Get
      End Property

      Public Property RabattsatzSprossen() As Double
         Set(ByVal value As Double)
            m_RabattsatzSprossen = value
         End Set
         Get
            Return m_RabattsatzSprossen
         End Get
      End Property

      Public Property MaterialpreisNetto() As Double
         Set(ByVal value As Double)
            m_MaterialpreisNetto = value
         End Set
         Get
            Return m_MaterialpreisNetto
         End Get
      End Property

      Public Property ZuschlagMaut() As Double
         Set(ByVal value As Double)
            m_ZuschlagMaut = value
         End Set
         Get
            Return m_ZuschlagMaut
         End Get
      End Property

      Public Property ZuschlagEnergie() As Double
         Set(ByVal value As Double)
            m_ZuschlagEnergie = value
         End Set
         Get
            Return m_ZuschlagEnergie
         End Get
      End Property

      ''' <summary>
      ''' Last in every list, so appending a new value after it leaves the byte positions of the
      ''' existing 27 unchanged, while inserting one earlier shifts every later value.
      ''' </summary>
      Public Property GlasMaterialPreis() As Double
         Set(ByVal value As Double)
            m_GlasMaterialPreis = value
         End Set
         Get
            Return m_GlasMaterialPreis
         End Get
      End Property

#End Region

#Region "Serialization"

      ''' <summary>
      ''' Returns the constant 1 for every instance, whatever its contents.
      ''' </summary>
      Public ReadOnly Property Version() As Integer Implements ITransformable.Version
         Get
            Return s_Version
         End Get
      End Property

      ''' <summary>
      ''' Reads the 27 values in the fixed order from GrundpreisProdukt to GlasMaterialPreis, and
      ''' this order must match Serialize value for value. Because every value is a Double, a
      ''' mismatch raises no error: it silently puts numbers into the wrong properties. For example,
      ''' swapping the first two reads here but not in Serialize would bring ZuschlagGlas back
      ''' holding the old ZuschlagFix.
      ''' </summary>
      Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize

         ' One stream is shared by all 27 calls below, so their sequence, not the property names,
         ' decides which value lands where.
         Dim stream As New ArchiveStream(transformation)

         Try

            Utility.Deserialize(stream, Me.GrundpreisProdukt)
            Utility.Deserialize(stream, Me.ZuschlagGlas)
            Utility.Deserialize(stream, Me.ZuschlagFix)
            Utility.Deserialize(stream, Me.GrundpreisGlas)
            Utility.Deserialize(stream, Me.ZuschlagProdukt)
            Utility.Deserialize(stream, Me.ZuschlagAbstHalter)
            Utility.Deserialize(stream, Me.ZuschlagSekDicht)
            ' These three lines pass the backing fields m_ZuschlagGas, m_ZuschlagDruckAusgleich
            ' and m_ZuschlagRandEinfaerb where the other lines pass properties. Their position in
            ' the sequence still matches the writes in Serialize.
            Utility.Deserialize(stream, Me.m_ZuschlagGas)
            Utility.Deserialize(stream, Me.m_ZuschlagDruckAusgleich)
            Utility.Deserialize(stream, Me.m_ZuschlagRandEinfaerb)
            Utility.Deserialize(stream, Me.ZuschlagStufenglas)
            Utility.Deserialize(stream, Me.ZuschlagKantenBearb)
            Utility.Deserialize(stream, Me.GlasPreis)
            Utility.Deserialize(stream, Me.ZuschlagModell)
            Utility.Deserialize(stream, Me.ZuschlagProz)
            Utility.Deserialize(stream, Me.GlaspreisBrutto)
            Utility.Deserialize(stream, Me.SprossenGrundpreis)
            Utility.Deserialize(stream, Me.SprossenZuschlag)
            Utility.Deserialize(stream, Me.SprossenPreis)
            Utility.Deserialize(stream, Me.MaterialpreisBrutto)
            Utility.Deserialize(stream, Me.GlasRabatt)
            Utility.Deserialize(stream, Me.RabattsatzGlas)
            Utility.Deserialize(stream, Me.RabattsatzSprossen)
            Utility.Deserialize(stream, Me.MaterialpreisNetto)
            Utility.Deserialize(stream, Me.ZuschlagMaut)
            Utility.Deserialize(stream, Me.ZuschlagEnergie)
            Utility.Deserialize(stream, Me.GlasMaterialPreis)

         Finally
            ' Runs whether or not a read threw, so the stream is closed on short or damaged input
            ' as well, and the exception itself still reaches the caller.
            stream.Flush()
            stream.Close()
         End Try

      End Sub

      ''' <summary>
      ''' Copies all 27 Doubles into a fresh instance. Double is a value type, so the copy shares
      ''' nothing with the original, and later changes to either one don't show in the other.
      ''' </summary>
      Public Function Clone() As lsgProduktPreise Implements ISimpleCloneable(Of lsgProduktPreise).Clone

         ' The object initializer runs the parameterless constructor first and then each setter in
         ' the order listed. The setters don't depend on one another, so that order has no effect
         ' on the result.
         Return New lsgProduktPreise With {.GrundpreisProdukt = Me.GrundpreisProdukt, _
                                           .ZuschlagGlas = Me.ZuschlagGlas, _
                                           .ZuschlagFix = Me.ZuschlagFix, _
                                           .GrundpreisGlas = Me.GrundpreisGlas, _
                                           .ZuschlagProdukt = Me.ZuschlagProdukt, _
                                           .ZuschlagAbstHalter = Me.ZuschlagAbstHalter, _
                                           .ZuschlagSekDicht = Me.ZuschlagSekDicht, _
                                           .ZuschlagGas = Me.ZuschlagGas, _
                                           .ZuschlagDruckAusgleich = Me.ZuschlagDruckAusgleich, _
                                           .ZuschlagRandEinfaerb = Me.ZuschlagRandEinfaerb, _
                                           .ZuschlagStufenglas = Me.ZuschlagStufenglas, _
                                           .ZuschlagKantenBearb = Me.ZuschlagKantenBearb, _
                                           .GlasPreis = Me.GlasPreis, _
                                           .ZuschlagModell = Me.ZuschlagModell, _
                                           .ZuschlagProz = Me.ZuschlagProz, _
                                           .GlaspreisBrutto = Me.GlaspreisBrutto, _
                                           .SprossenGrundpreis = Me.SprossenGrundpreis, _
                                           .SprossenZuschlag = Me.SprossenZuschlag, _
                                           .SprossenPreis = Me.SprossenPreis, _
                                           .MaterialpreisBrutto = Me.MaterialpreisBrutto, _
                                           .GlasRabatt = Me.GlasRabatt, _
                                           .RabattsatzGlas = Me.RabattsatzGlas, _
                                           .RabattsatzSprossen = Me.RabattsatzSprossen, _
                                           .MaterialpreisNetto = Me.MaterialpreisNetto, _
                                           .ZuschlagMaut = Me.ZuschlagMaut, _
                                           .ZuschlagEnergie = Me.ZuschlagEnergie, _
                                           .GlasMaterialPreis = Me.GlasMaterialPreis}

      End Function

      ''' <summary>
      ''' Sums Utility.SizeOf over the same 27 values in the same order as Serialize, and the
      ''' leading 0 only starts the chain of additions. If Utility.SizeOf gave 8 for each Double,
      ''' the total would be 27 × 8 = 216 whatever the prices are.
      ''' </summary>
      Public Function SizeOf() As Integer Implements ITransformable.SizeOf

         Return 0 + Utility.SizeOf(Me.GrundpreisProdukt) _
                  + Utility.SizeOf(Me.ZuschlagGlas) _
                  + Utility.SizeOf(Me.ZuschlagFix) _
                  + Utility.SizeOf(Me.GrundpreisGlas) _
                  + Utility.SizeOf(Me.ZuschlagProdukt) _
                  + Utility.SizeOf(Me.ZuschlagAbstHalter) _
                  + Utility.SizeOf(Me.ZuschlagSekDicht) _
                  + Utility.SizeOf(Me.ZuschlagGas) _
                  + Utility.SizeOf(Me.ZuschlagDruckAusgleich) _
                  + Utility.SizeOf(Me.ZuschlagRandEinfaerb) _
                  + Utility.SizeOf(Me.ZuschlagStufenglas) _
                  + Utility.SizeOf(Me.ZuschlagKantenBearb) _
                  + Utility.SizeOf(Me.GlasPreis) _
                  + Utility.SizeOf(Me.ZuschlagModell) _
                  + Utility.SizeOf(Me.ZuschlagProz) _
                  + Utility.SizeOf(Me.GlaspreisBrutto) _
                  + Utility.SizeOf(Me.SprossenGrundpreis) _
                  + Utility.SizeOf(Me.SprossenZuschlag) _
                  + Utility.SizeOf(Me.SprossenPreis) _
                  + Utility.SizeOf(Me.MaterialpreisBrutto) _
                  + Utility.SizeOf(Me.GlasRabatt) _
                  + Utility.SizeOf(Me.RabattsatzGlas) _
                  + Utility.SizeOf(Me.RabattsatzSprossen) _
                  + Utility.SizeOf(Me.MaterialpreisNetto) _
                  + Utility.SizeOf(Me.ZuschlagMaut) _
                  + Utility.SizeOf(Me.ZuschlagEnergie) _
                  + Utility.SizeOf(Me.GlasMaterialPreis)

      End Function

      ''' <summary>
      ''' Writes the 27 values in the layout order shared with Deserialize and SizeOf and returns
      ''' the collected bytes. The result can be handed to New(Byte()) or Deserialize to recreate
      ''' the same prices.
      ''' </summary>
      Public Function Serialize() As Byte() Implements ITransformable.Serialize

         ' The stream is created from SizeOf, so SizeOf has to name exactly the values written
         ' below. A value written here but left out of SizeOf makes the two figures differ.
         Dim stream As New ArchiveStream(SizeOf)
         ' Remains Nothing only if a write throws, and then the exception leaves the method before
         ' the Return, so a normal call never returns Nothing.
         Dim transformation() As Byte = Nothing

         Try

            stream.WriteBytes(Utility.Serialize(Me.GrundpreisProdukt))
            stream.WriteBytes(Utility.Serialize(Me.ZuschlagGlas))
            stream.WriteBytes(Utility.Serialize(Me.ZuschlagFix))
            stream.WriteBytes(Utility.Serialize(Me.GrundpreisGlas))
            stream.WriteBytes(Utility.Serialize(Me.ZuschlagProdukt))
            stream.WriteBytes(Utility.Serialize(Me.ZuschlagAbstHalter))
            stream.WriteBytes(Utility.Serialize(Me.ZuschlagSekDicht))
            stream.WriteBytes(Utility.Serialize(Me.ZuschlagGas))
            stream.WriteBytes(Utility.Serialize(Me.ZuschlagDruckAusgleich))
            stream.WriteBytes(Utility.Serialize(Me.ZuschlagRandEinfaerb))
            stream.WriteBytes(Utility.Serialize(Me.ZuschlagStufenglas))
            stream.WriteBytes(Utility.Serialize(Me.ZuschlagKantenBearb))
            stream.WriteBytes(Utility.Serialize(Me.GlasPreis))
            stream.WriteBytes(Utility.Serialize(Me.ZuschlagModell))
            stream.WriteBytes(Utility.Serialize(Me.ZuschlagProz))
            stream.WriteBytes(Utility.Serialize(Me.GlaspreisBrutto))
            stream.WriteBytes(Utility.Serialize(Me.SprossenGrundpreis))
            stream.WriteBytes(Utility.Serialize(Me.SprossenZuschlag))
            stream.WriteBytes(Utility.Serialize(Me.SprossenPreis))
            stream.WriteBytes(Utility.Serialize(Me.MaterialpreisBrutto))
            stream.WriteBytes(Utility.Serialize(Me.GlasRabatt))
            stream.WriteBytes(Utility.Serialize(Me.RabattsatzGlas))
            stream.WriteBytes(Utility.Serialize(Me.RabattsatzSprossen))
            stream.WriteBytes(Utility.Serialize(Me.MaterialpreisNetto))
            stream.WriteBytes(Utility.Serialize(Me.ZuschlagMaut))
            stream.WriteBytes(Utility.Serialize(Me.ZuschlagEnergie))
            stream.WriteBytes(Utility.Serialize(Me.GlasMaterialPreis))

            ' Taken inside Try, before the Finally block closes the stream, so the bytes are
            ' copied out while the stream is still open.
            transformation = stream.ToArray()

         Finally
            stream.Flush()
            stream.Close()
         End Try

         Return transformation

      End Function

#End Region

   End Class

#End Region

End Namespace
