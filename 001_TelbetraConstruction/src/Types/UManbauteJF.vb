' Holds one record made of fixed-size pieces and converts it to and from a byte array. The pieces
' are a four-element Byte2 array, a two-element Byte4 array, and single Byte2 and Byte50 objects.
' Serialize writes the eight fields in declaration order into an ArchiveStream sized by SizeOf,
' and Deserialize, also run by the Byte() constructor, reads them back in that order. Every field
' holds a reference type: the single-value setters reject Nothing and keep the given object, the
' array setters copy elements into arrays whose length the constructors fix, and Clone gives the
' copy its own objects and arrays.
Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types

   ''' -------------------------------------------------------------------------------------------------------------
   ''' <summary>
   '''     Zwischendatei Jahresfortschreibung (TTMANJF)
   ''' </summary>
   Public NotInheritable Class UManbauteJF
      Implements ISimpleCloneable(Of UManbauteJF), ITransformable
#Region "Declarations"
      '   Felder AZUBED - AUTOBA und FADEN - SCHUETZER :   Idnr+AV unveraendert uebernehmen
      Private m_iIdNr As Byte2()
      ''' <summary>
      ''' The single-value fields are created with New at declaration, so they are never Nothing in
      ''' a fresh instance, and their setters refuse Nothing.
      ''' </summary>
      Private m_sSysAusf As New Byte50
      '   Felder FABRIKAT - ZUL-ANGABEN :                          Massbasis auf NEUTRAL
      Private m_iMassBasis As New Byte2
      Private m_sBedArt As New Byte50
      'Felder BEDARF-ART, Anbausweise, Offset-Werte: Felder werden nicht korrigiert
      Private m_iBedSeite As New Byte2 'Attribute Bedarfs-Anbauläche von bisher 0 (undefiniert) oder +/- 1,2,3,4 
      ''' <summary>
      ''' Declared without a size; both constructors ReDim this array and m_iIdNr before anything
      ''' else touches them.
      ''' </summary>
      Private m_eKorrBrHo As Byte4()
      Private m_iDefault As New Byte2
      Private m_iLieferArt As New Byte2 'Lieferart  siehe TAB-BEDARFSART
      '''''' Current version of persistent file format of this class
      '''''' - as belongs to AppSettings.FILE_FORMAT_VERSION -
      Private Const s_Version As Integer = 1

#End Region
#Region " Ctor. / Dtor. "
      ''' --------------------------------------------------------------------------------
      ''' <summary>
      ''' CTor.
      ''' </summary>
      ''' --------------------------------------------------------------------------------
      Public Sub New()
         MyBase.New()
         ' ReDim takes the upper bound: 3 gives m_iIdNr four elements (indexes 0 to 3), and 1
         ' gives m_eKorrBrHo two.
         ReDim m_iIdNr(3)
         ReDim m_eKorrBrHo(1)

         ' After ReDim the elements are Nothing, because Byte2 and Byte4 are reference types
         ' (their setters test Is Nothing), so Utility.Initialize is run over both arrays. The
         ' calls go through the getters, which return these same arrays.
         Utility.Initialize(Of Byte2)(iIdNr)
         Utility.Initialize(Of Byte4)(eKorrBrHo)
      End Sub

      ''' --------------------------------------------------------------------------------
      ''' <summary>
      ''' CTor.
      ''' </summary>
      ''' --------------------------------------------------------------------------------
      Public Sub New(ByVal transformation() As Byte)
         MyBase.New()
         ' The arrays are sized before Deserialize, which fixes their lengths at four and two, the
         ' lengths the setters later enforce. Initialize is skipped because the values come from
         ' the byte array.
         ReDim m_iIdNr(3)
         ReDim m_eKorrBrHo(1)

         Deserialize(transformation)
      End Sub

#End Region
#Region " Eigenschaften "
      Public Property iIdNr() As Byte2()
         Get
            ' Returns the internal array, so a caller can change single elements without the
            ' length check the setter applies.
            Return Me.m_iIdNr
         End Get
         Set(ByVal value As Byte2())
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            ' Only a four-element array is accepted; any other length throws
            ' ArgumentOutOfRangeException before anything is copied.
            If Me.m_iIdNr.Length <> value.Length Then Throw New System.ArgumentOutOfRangeException("value")
            ' Array.Copy copies element references, not the Byte2 objects, so afterwards this
            ' record and the caller share those element objects.
            System.Array.Copy(value, Me.m_iIdNr, value.Length)
         End Set
      End Property


      Public Property sSysAusf() As Byte50
         Get
            Return Me.m_sSysAusf
         End Get
         Set(ByVal value As Byte50)
            ' Nothing is refused because Clone calls m_sSysAusf.Clone and SizeOf and Serialize
            ' pass the field on without a null test. The given object is kept by reference, not
            ' copied.
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            Me.m_sSysAusf = value
         End Set
      End Property

      Public Property iMassBasis() As Byte2
         Get
            Return Me.m_iMassBasis
         End Get
         Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            Me.m_iMassBasis = value
         End Set
      End Property

      Public Property sBedArt() As Byte50
         Get
            Return Me.m_sBedArt
         End Get
         Set(ByVal value As Byte50)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            Me.m_sBedArt = value
         End Set
      End Property

      Public Property iBedSeite() As Byte2
         Get
            Return Me.m_iBedSeite
         End Get
         Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            Me.m_iBedSeite = value
         End Set
      End Property

      Public Property eKorrBrHo() As Byte4()
         Get
            Return Me.m_eKorrBrHo
         End Get
         Set(ByVal value As Byte4())
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            ' Only a two-element array is accepted, and its elements are copied as references into
            ' the existing array.
            If Me.m_eKorrBrHo.Length <> value.Length Then Throw New System.ArgumentOutOfRangeException("value")
            System.Array.Copy(value, Me.m_eKorrBrHo, value.Length)
         End Set
      End Property

      Public Property iDefault() As Byte2
         Get
            Return Me.m_iDefault
         End Get
         Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            Me.m_iDefault = value
         End Set
      End Property

      Public Property iLieferArt() As Byte2
         Get
            Return Me.m_iLieferArt
         End Get
         Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            Me.m_iLieferArt = value
         End Set
      End Property

#End Region
#Region " Interface 'ITransformable' "
      ''' --------------------------------------------------------------------------------
      ''' <summary>
      ''' Liefert die AVERON-interne Version der serialisierten Struktur dieses Typs.
      ''' </summary>
      ''' ----------------------------------------------------------------------------
      Public ReadOnly Property Version() As Integer Implements ITransformable.Version
         Get
            Return s_Version
         End Get
      End Property

      ''' --------------------------------------------------------------------------------
      ''' <summary>
      ''' deserialisiert Objekt
      ''' </summary>
      ''' ----------------------------------------------------------------------------
      ''' <remarks>Unterschied zu Winword-Version: MCL-Nr durch System-/Ausf-Bez ersetzt <br />
      ''' vorher: TYP TMANJF     =  MAXLEN  2+2*3+2*MLZ+FKZ+73; <br />
      ''' iIdNr=+1 m_sSysAusf=+20 m_iMassBasis=+1 m_sBedArt=+20 m_iBedSeite + m_iLieferArt=since V1.5a</remarks>
      Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
         ' Reads the eight fields in the order Serialize writes them. iIdNr is passed through its
         ' property while the others use their backing fields, but the read order alone decides
         ' which bytes go to which field.
         Dim args As New ArchiveStream(transformation)

         Try
            Utility.Deserialize(args, iIdNr)
            Utility.Deserialize(args, m_sSysAusf)
            Utility.Deserialize(args, m_iMassBasis)
            Utility.Deserialize(args, m_sBedArt)
            Utility.Deserialize(args, m_iBedSeite)
            Utility.Deserialize(args, m_eKorrBrHo)
            Utility.Deserialize(args, m_iDefault)
            Utility.Deserialize(args, m_iLieferArt)
         Finally
            ' Finally closes the stream even when a read throws; fields read before the failure
            ' keep their new values.
            args.Flush()
            args.Close()
         End Try
      End Sub

#End Region
#Region " Interface 'ISimpleCloneable(Of UManbauteJF)' "
      ''' --------------------------------------------------------------------------------
      ''' <summary>
      ''' Erzeugt eine tiefe Kopie eines Objekts, je nach Anwendungsfall und Anforderung.
      ''' </summary>
      ''' ----------------------------------------------------------------------------
      Public Function Clone() As UManbauteJF Implements ISimpleCloneable(Of UManbauteJF).Clone
         ' The new instance already has arrays of four and two elements from the parameterless
         ' constructor, so Utility.Clone has arrays of matching length to fill.
         Dim result As New UManbauteJF()

         Utility.Clone(Of Byte2)(Me.m_iIdNr, result.iIdNr)
         ' Each single value is cloned before assignment so the copy does not share Byte2 or
         ' Byte50 objects with this record; the setters then only check for Nothing.
         result.sSysAusf = Me.m_sSysAusf.Clone
         result.iMassBasis = Me.m_iMassBasis.Clone
         result.sBedArt = Me.m_sBedArt.Clone
         result.iBedSeite = Me.m_iBedSeite.Clone
         Utility.Clone(Of Byte4)(Me.m_eKorrBrHo, result.eKorrBrHo)
         result.iDefault = Me.m_iDefault.Clone
         result.iLieferArt = Me.m_iLieferArt.Clone

         Return result
      End Function

#End Region
#Region " Interface 'ISerializable' "
      ''' --------------------------------------------------------------------------------
      ''' <summary>
      ''' Berechnet den Speicherplatzbedarf eines Objekts -beim Serialisieren- in Bytes.
      ''' </summary>
      ''' ----------------------------------------------------------------------------
      Public Function SizeOf() As Integer Implements ITransformable.SizeOf
         Dim size As Integer = 0

         ' Sums the per-field sizes in the same order Serialize writes them; the total becomes the
         ' size given to ArchiveStream there.
         size += Utility.SizeOf(Me.m_iIdNr)
         size += Utility.SizeOf(Me.m_sSysAusf)
         size += Utility.SizeOf(Me.m_iMassBasis)
         size += Utility.SizeOf(Me.m_sBedArt)
         size += Utility.SizeOf(Me.m_iBedSeite)
         size += Utility.SizeOf(Me.m_eKorrBrHo)
         size += Utility.SizeOf(Me.m_iDefault)
         size += Utility.SizeOf(Me.m_iLieferArt)
         Return size
      End Function

      ''' --------------------------------------------------------------------------------
      ''' <summary>
      ''' Serialisiert Objekt
      ''' </summary>
      ''' ----------------------------------------------------------------------------
      Public Function Serialize() As Byte() Implements ITransformable.Serialize
         Dim args As New ArchiveStream(Me.SizeOf)
         Dim result As Byte() = Nothing

         Try
            args.WriteBytes(Utility.Serialize(Me.m_iIdNr))
            args.WriteBytes(Utility.Serialize(Me.m_sSysAusf))
            args.WriteBytes(Utility.Serialize(Me.m_iMassBasis))
            args.WriteBytes(Utility.Serialize(Me.m_sBedArt))
            args.WriteBytes(Utility.Serialize(Me.m_iBedSeite))
            args.WriteBytes(Utility.Serialize(Me.m_eKorrBrHo))
            args.WriteBytes(Utility.Serialize(Me.m_iDefault))
            args.WriteBytes(Utility.Serialize(Me.m_iLieferArt))
            ' ToArray is taken before Finally closes the stream; if a write throws, the exception
            ' leaves the method after closing instead of the method returning Nothing.
            result = args.ToArray
         Finally
            args.Flush()
            args.Close()
         End Try

         Return result
      End Function
#End Region

   End Class

End Namespace
