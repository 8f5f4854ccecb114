' Holds the Randverbund data of a product (key, Bez, Text and, where present, PreisGruppe of the
' Abstandshalter, its Farbe, the Sekundärdichtung and the Dichtungsart) as 14 FixedString fields
' of fixed widths, plus two Short values, and converts them to and from bytes. Each FixedString
' setter refuses Nothing and stores a new FixedString built with the width of the field it
' replaces, never the caller's own object. Serialize, Deserialize and SizeOf walk the same 16
' values in one order, which forms the byte layout. Clone copies everything through the setters.
#Region "Imports"

Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Text

#End Region

Namespace Types

#Region "Classes"

   ''' <summary>Stellt die Informationen zum Rand Verbund bereit.</summary>
   Public NotInheritable Class lsgProduktRandVerbund
      Implements ISimpleCloneable(Of lsgProduktRandVerbund), ITransformable

#Region "Member"

      ''' <summary>Abstandshalter Key</summary>
      Private m_sAbstHalterKey As New FixedString(20)
      ''' <summary>Abstandshalter Bezeichnung</summary>
      Private m_sAbstHalterBez As New FixedString(100)
      ''' <summary>Abstandshalter Text</summary>
      Private m_sAbstHalterText As New FixedString(150)
      ''' <summary>Abstandshalter Preisgruppe</summary>
      Private m_sAbstHalterPreisGruppe As New FixedString(20)
      ''' <summary>Abstandshalter Farbe Key</summary>
      Private m_sAbstFarbeKey As New FixedString(20)
      ''' <summary>Abstandshalter Farbe Bezeichung</summary>
      Private m_sAbstFarbeBez As New FixedString(100)
      ''' <summary>Abstandshalter Farbe Text</summary>
      Private m_sAbstFarbeText As New FixedString(150)
      ''' <summary>Sekundärdichtung Key</summary>
      Private m_sSekDichtKey As New FixedString(20)
      ''' <summary>Sekundärdichtung Bezeichnung</summary>
      Private m_sSekDichtBez As New FixedString(100)
      ''' <summary>Sekundärdichtung Text</summary>
      Private m_sSekDichtText As New FixedString(150)
      ''' <summary>Sekundärdichtung Preisgruppe</summary>
      Private m_sSekDichtPreisGruppe As New FixedString(20)
      ''' <summary>Dichtungsart Key</summary>
      Private m_sDichtArtKey As New FixedString(20)
      ''' <summary>Dichtungsart Bezeichnung</summary>
      Private m_sDichtArtBez As New FixedString(100)
      ''' <summary>Dichtungsart Text</summary>
      Private m_sDichtArtText As New FixedString(150)
      ''' <summary>Neue Preise notwendig
      ''' True: Es wurden Parameter geändert, die eine Neuberechnung der Preise erfordern
      ''' False: Es wurden Daten geändert, die keine Neuberechung des Preises erfordern (Kd-Position)
      ''' </summary>
      Private m_iChanged As Short
      ''' <summary>Druckausgleich</summary>
      Private m_bDruckAusgleich As Short

      ''' <summary>
      ''' Reported through Version only. Serialize writes no version number into the bytes, so
      ''' stored data doesn't say which field order produced it.
      ''' </summary>
      Private Const s_Version As Integer = 1

#End Region

#Region "  Constructor"

      ''' <summary>
      ''' Field initializers have already run when this body starts, so a new instance holds 14
      ''' FixedStrings of widths 20, 100 or 150, and both Shorts are 0.
      ''' </summary>
      Public Sub New()

         MyBase.New()

      End Sub

      ''' <summary>
      ''' VB runs the field initializers before this body, so the fixed-width FixedStrings exist
      ''' before Deserialize reaches them through the properties. An exception from reading
      ''' propagates out of the constructor after the stream is closed.
      ''' </summary>
      Public Sub New(ByVal transformation As Byte())

         Me.Deserialize(transformation)

      End Sub

#End Region

#Region "Public Property"

      ''' <summary>
      ''' Rejects Nothing with ArgumentNullException, then builds a new FixedString from this
      ''' field's current Length and the given value instead of storing the caller's object. The
      ''' caller can therefore keep changing their instance without affecting this one, and the
      ''' width stays 20. For example, assigning a FixedString created with width 100 still leaves a
      ''' field built with Length 20.
      ''' </summary>
      Public Property sAbstHalterKey() As Text.FixedString
         Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sAbstHalterKey = New FixedString(Me.m_sAbstHalterKey.Length, value)
         End Set
         Get
            Return m_sAbstHalterKey
         End Get
      End Property

      ''' <summary>
      ''' Follows the same pattern as sAbstHalterKey, at width 100. Every FixedString setter below
      ''' does the same, so each replacement keeps the width of the field it replaces: 20 for keys
      ''' and price groups, 100 for Bez, 150 for Text.
      ''' </summary>
      Public Property sAbstHalterBez() As Text.FixedString
         Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sAbstHalterBez = New FixedString(Me.m_sAbstHalterBez.Length, value)
         End Set
         Get
            Return m_sAbstHalterBez
         End Get
      End Property

      Public Property sAbstHalterText() As Text.FixedString
         Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sAbstHalterText = New FixedString(Me.m_sAbstHalterText.Length, value)
         End Set
         Get
            Return m_sAbstHalterText
         End Get
      End Property

      Public Property sAbstHalterPreisGruppe() As Text.FixedString
         Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sAbstHalterPreisGruppe = New FixedString(Me.m_sAbstHalterPreisGruppe.Length, value)
         End Set
         Get
            Return m_sAbstHalterPreisGruppe
         End Get
      End Property

      Public Property sAbstFarbeKey() As Text.FixedString
         Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sAbstFarbeKey = New FixedString(Me.m_sAbstFarbeKey.Length, value)
         End Set
         Get
            Return m_sAbstFarbeKey
         End Get
      End Property

      Public Property sAbstFarbeBez() As Text.FixedString
         Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sAbstFarbeBez = New FixedString(Me.m_sAbstFarbeBez.Length, value)
         End Set
         Get
            Return m_sAbstFarbeBez
         End Get
      End Property

      Public Property sAbstFarbeText() As Text.FixedString
         Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sAbstFarbeText = New FixedString(Me.m_sAbstFarbeText.Length, value)
         End Set
         Get
            Return m_sAbstFarbeText
         End Get
      End Property

      Public Property sSekDichtKey() As Text.FixedString
         Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSekDichtKey = New FixedString(Me.m_sSekDichtKey.Length, value)
         End Set
         Get
            Return m_sSekDichtKey
         End Get
      End Property

      Public Property sSekDichtBez() As Text.FixedString
         Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSekDichtBez = New FixedString(Me.m_sSekDichtBez.Length, value)
         End Set
         Get
            Return m_sSekDichtBez
         End Get
      End Property

      Public Property sSekDichtText() As Text.FixedString
         Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSekDichtText = New FixedString(Me.m_sSekDichtText.Length, value)
         End Set
         Get
            Return m_sSekDichtText
         End Get
      End Property

      Public Property sSekDichtPreisGruppe() As Text.FixedString
         Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSekDichtPreisGruppe = New FixedString(Me.m_sSekDichtPreisGruppe.Length, value)
         End Set
         Get
            Return m_sSekDichtPreisGruppe
         End Get
      End Property

      Public Property sDichtArtKey() As Text.FixedString
         Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sDichtArtKey = New FixedString(Me.m_sDichtArtKey.Length, value)
         End Set
         Get
            Return m_sDichtArtKey
         End Get
      End Property

      Public Property sDichtArtBez() As Text.FixedString
         Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sDichtArtBez = New FixedString(Me.m_sDichtArtBez.Length, value)
         End Set
         Get
            Return m_sDichtArtBez
         End Get
      End Property

      Public Property sDichtArtText() As Text.FixedString
         Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sDichtArtText = New FixedString(Me.m_sDichtArtText.Length, value)
         End Set
         Get
            Return m_sDichtArtText
         End Get
      End Property

      ''' <summary>
      ''' The setter stores any Short without checking it against the two states described in the
      ''' field comment. No other setter in this class touches it, so changing a key or text leaves
      ''' iChanged as it was.
      ''' </summary>
      Public Property iChanged() As Short
         Set(ByVal value As Short)
            'neue preise notwendig
            m_iChanged = value
         End Set
         Get
            Return m_iChanged
         End Get
      End Property

      ''' <summary>
      ''' Kept as a Short like iChanged rather than as a Boolean, so Utility receives a Short for it
      ''' in Serialize, Deserialize and SizeOf, and any nonzero number is stored as given.
      ''' </summary>
      Public Property bDruckAusgleich() As Short
         Set(ByVal value As Short)
            'set der infos aus ComPreseCluster in der member
            m_bDruckAusgleich = value
         End Set
         Get
            Return m_bDruckAusgleich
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
      ''' Reads the 14 FixedStrings and then the two Shorts in the same order Serialize writes them.
      ''' Reordering lines here without the same change in Serialize would put one field's text into
      ''' another, since all 14 share one type.
      ''' </summary>
      Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize

         Dim stream As New ArchiveStream(transformation)

         Try

            Utility.Deserialize(stream, Me.sAbstHalterKey)
            Utility.Deserialize(stream, Me.sAbstHalterBez)
            Utility.Deserialize(stream, Me.sAbstHalterText)
            Utility.Deserialize(stream, Me.sAbstHalterPreisGruppe)
            Utility.Deserialize(stream, Me.sAbstFarbeKey)
            Utility.Deserialize(stream, Me.sAbstFarbeBez)
            Utility.Deserialize(stream, Me.sAbstFarbeText)
            Utility.Deserialize(stream, Me.sSekDichtKey)
            Utility.Deserialize(stream, Me.sSekDichtBez)
            Utility.Deserialize(stream, Me.sSekDichtText)
            Utility.Deserialize(stream, Me.sSekDichtPreisGruppe)
            Utility.Deserialize(stream, Me.sDichtArtKey)
            Utility.Deserialize(stream, Me.sDichtArtBez)
            Utility.Deserialize(stream, Me.sDichtArtText)
            Utility.Deserialize(stream, Me.iChanged)
            Utility.Deserialize(stream, Me.bDruckAusgleich)

         Finally
            ' Runs even when a read throws, so the stream is closed on short or damaged input, and
            ' the exception still reaches the caller.
            stream.Flush()
            stream.Close()
         End Try

      End Sub

      ''' <summary>
      ''' Clones each FixedString and passes it to the setter, which then builds another FixedString
      ''' at the new instance's own width. No string object is shared between the original and the
      ''' copy, and the two Shorts are copied by value.
      ''' </summary>
      Public Function Clone() As lsgProduktRandVerbund Implements ISimpleCloneable(Of lsgProduktRandVerbund).Clone

         Return New lsgProduktRandVerbund() With {.sAbstHalterKey = Me.sAbstHalterKey.Clone, _
                                                  .sAbstHalterBez = Me.sAbstHalterBez.Clone, _
                                                  .sAbstHalterText = Me.sAbstHalterText.Clone, _
                                                  .sAbstHalterPreisGruppe = Me.sAbstHalterPreisGruppe.Clone, _
                                                  .sAbstFarbeKey = Me.sAbstFarbeKey.Clone, _
                                                  .sAbstFarbeBez = Me.sAbstFarbeBez.Clone, _
                                                  .sAbstFarbeText = Me.sAbstFarbeText.Clone, _
                                                  .sSekDichtKey = Me.sSekDichtKey.Clone, _
                                                  .sSekDichtBez = Me.sSekDichtBez.Clone, _
                                                  .sSekDichtText = Me.sSekDichtText.Clone, _
                                                  .sSekDichtPreisGruppe = Me.sSekDichtPreisGruppe.Clone, _
                                                  .sDichtArtKey = Me.sDichtArtKey.Clone, _
                                                  .sDichtArtBez = Me.sDichtArtBez.Clone, _
                                                  .sDichtArtText = Me.sDichtArtText.Clone, _
                                                  .iChanged = Me.iChanged, _
                                                  .bDruckAusgleich = Me.bDruckAusgleich}

      End Function

      ''' <summary>
      ''' Adds Utility.SizeOf for the 16 values in layout order. Serialize passes this sum to
      ''' ArchiveStream, so both lists must name the same values.
      ''' </summary>
      Public Function SizeOf() As Integer Implements ITransformable.SizeOf

         Return 0 + Utility.SizeOf(Me.sAbstHalterKey) _
                  + Utility.SizeOf(Me.sAbstHalterBez) _
                  + Utility.SizeOf(Me.sAbstHalterText) _
                  + Utility.SizeOf(Me.sAbstHalterPreisGruppe) _
                  + Utility.SizeOf(Me.sAbstFarbeKey) _
                  + Utility.SizeOf(Me.sAbstFarbeBez) _
                  + Utility.SizeOf(Me.sAbstFarbeText) _
                  + Utility.SizeOf(Me.sSekDichtKey) _
                  + Utility.SizeOf(Me.sSekDichtBez) _
                  + Utility.SizeOf(Me.sSekDichtText) _
                  + Utility.SizeOf(Me.sSekDichtPreisGruppe) _
                  + Utility.SizeOf(Me.sDichtArtKey) _
                  + Utility.SizeOf(Me.sDichtArtBez) _
                  + Utility.SizeOf(Me.sDichtArtText) _
                  + Utility.SizeOf(Me.iChanged) _
                  + Utility.SizeOf(Me.bDruckAusgleich)

      End Function

      ''' <summary>
      ''' Writes the 14 FixedStrings and then iChanged and bDruckAusgleich in the layout shared with
      ''' Deserialize and SizeOf. The returned bytes can be passed to New(Byte()) to rebuild the
      ''' data.
      ''' </summary>
      Public Function Serialize() As Byte() Implements ITransformable.Serialize

         Dim stream As New ArchiveStream(SizeOf)
         ' Remains Nothing only if a write throws, and in that case the exception leaves the
         ' method before the Return.
         Dim transformation() As Byte = Nothing

         Try

            stream.WriteBytes(Utility.Serialize(Me.sAbstHalterKey))
            stream.WriteBytes(Utility.Serialize(Me.sAbstHalterBez))
            stream.WriteBytes(Utility.Serialize(Me.sAbstHalterText))
            stream.WriteBytes(Utility.Serialize(Me.sAbstHalterPreisGruppe))
            stream.WriteBytes(Utility.Serialize(Me.sAbstFarbeKey))
            stream.WriteBytes(Utility.Serialize(Me.sAbstFarbeBez))
            stream.WriteBytes(Utility.Serialize(Me.sAbstFarbeText))
            stream.WriteBytes(Utility.Serialize(Me.sSekDichtKey))
            stream.WriteBytes(Utility.Serialize(Me.sSekDichtBez))
            stream.WriteBytes(Utility.Serialize(Me.sSekDichtText))
            stream.WriteBytes(Utility.Serialize(Me.sSekDichtPreisGruppe))
            stream.WriteBytes(Utility.Serialize(Me.sDichtArtKey))
            stream.WriteBytes(Utility.Serialize(Me.sDichtArtBez))
            stream.WriteBytes(Utility.Serialize(Me.sDichtArtText))
            stream.WriteBytes(Utility.Serialize(Me.iChanged))
            stream.WriteBytes(Utility.Serialize(Me.bDruckAusgleich))

            ' Copied out inside Try, before the Finally block closes the stream.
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
