' Holds four Short values of one record and turns them into a byte array and back. Serialize
' creates an ArchiveStream with the size from SizeOf, writes zwnr, bnr, pfnr and unr in that order
' and returns the stream's bytes. Deserialize is also run by the Byte() constructor and reads the
' four values back in the same order. SizeOf, Serialize and Deserialize must therefore list the
' fields identically, or values land in the wrong fields. Clone builds a new instance with the
' same four values, and because Short is a value type the copy shares nothing with its source.
Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types

   '''----------------------------------------------------------------------------------------------------------------------------------
   ''' <summary>
   ''' Zusammenstellungs-Datei (zwmanage), Detaildaten, Sicht Blendrahmen: Daten 'nach BLENDRAHMEN-BAU'
   ''' </summary>
   Public NotInheritable Class Tzwbldnachbld
      Implements ISimpleCloneable(Of Tzwbldnachbld), ITransformable

#Region " Declarations "
      ''' <summary>
      ''' All four Short fields are 0 in a new instance from the parameterless constructor until a
      ''' setter or Deserialize changes them.
      ''' </summary>
      Private m_zwnr As Short
      Private m_bnr As Short
      Private m_pfnr As Short
      Private m_unr As Short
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
      End Sub

      ''' --------------------------------------------------------------------------------
      ''' <summary>
      ''' CTor.
      ''' </summary>
      ''' --------------------------------------------------------------------------------
      Public Sub New(ByVal transformation As Byte())
         MyBase.New()
         ' Any exception raised while reading leaves the constructor, so a caller never gets back
         ' an instance that was only partly filled from the array.
         Deserialize(transformation)
      End Sub
#End Region

#Region " Eigenschaften "
      Public Property zwnr() As Short
         Get
            Return m_zwnr
         End Get
         Set(ByVal value As Short)
            m_zwnr = value
         End Set
      End Property

      Public Property bnr() As Short
         Get
            Return m_bnr
         End Get
         Set(ByVal value As Short)
            m_bnr = value
         End Set
      End Property

      Public Property pfnr() As Short
         Get
            Return m_pfnr
         End Get
         Set(ByVal value As Short)
            m_pfnr = value
         End Set
      End Property

      Public Property unr() As Short
         Get
            Return m_unr
         End Get
         Set(ByVal value As Short)
            m_unr = value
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
            ' Reports the constant 1 whatever the field values are; it labels the field layout
            ' that Serialize writes and Deserialize reads.
            Return s_Version
         End Get
      End Property

      ''' --------------------------------------------------------------------------------
      ''' <summary>
      ''' deserialisiert Objekt
      ''' </summary>
      ''' ----------------------------------------------------------------------------
      Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
         ' Reads zwnr, bnr, pfnr and unr in the order Serialize writes them; swapping two reads
         ' here without doing the same in Serialize would put each value into its neighbour's
         ' field.
         Dim args As New ArchiveStream(transformation)

         Try
            Utility.Deserialize(args, m_zwnr)
            Utility.Deserialize(args, m_bnr)
            Utility.Deserialize(args, m_pfnr)
            Utility.Deserialize(args, m_unr)
         Finally
            ' Finally closes the stream even when a read throws; there is no rollback, so fields
            ' read before a failure keep their new values.
            args.Flush()
            args.Close()
         End Try
      End Sub
#End Region

#Region " Interface 'ISimpleCloneable(Of Tzwbldnachbld)' "
      ''' --------------------------------------------------------------------------------
      ''' <summary>
      ''' Erzeugt eine tiefe Kopie eines Objekts, je nach Anwendungsfall und Anforderung.
      ''' </summary>
      ''' ----------------------------------------------------------------------------
      Public Function Clone() As Tzwbldnachbld Implements ISimpleCloneable(Of Tzwbldnachbld).Clone
         ' The object initializer copies each value through the public setters, which store it
         ' unchanged, so the copy equals this instance field for field.
         Return New Tzwbldnachbld() With {.zwnr = Me.zwnr, _
                                          .bnr = Me.bnr, _
                                          .pfnr = Me.pfnr, _
                                          .unr = Me.unr}
      End Function
#End Region

#Region " Interface 'ISerializable' "
      ''' --------------------------------------------------------------------------------
      ''' <summary>
      ''' Berechnet den Speicherplatzbedarf eines Objekts -beim Serialisieren- in Bytes.
      ''' </summary>
      ''' ----------------------------------------------------------------------------
      Public Function SizeOf() As Integer Implements ITransformable.SizeOf
         ' The total is the sum of the sizes of the four Shorts, taken in the same order Serialize
         ' writes them; a field added to Serialize needs a matching term here.
         Dim size As Integer = 0
         size += Utility.SizeOf(Me.m_zwnr)
         size += Utility.SizeOf(Me.m_bnr)
         size += Utility.SizeOf(Me.m_pfnr)
         size += Utility.SizeOf(Me.m_unr)
         Return size
      End Function

      ''' --------------------------------------------------------------------------------
      ''' <summary>
      ''' Serialisiert Objekt
      ''' </summary>
      ''' ----------------------------------------------------------------------------
      Public Function Serialize() As Byte() Implements ITransformable.Serialize
         ' The stream is created with the size from SizeOf before any write, which is why SizeOf
         ' and Serialize must cover the same fields.
         Dim args As New ArchiveStream(Me.SizeOf)
         Dim result As Byte() = Nothing

         Try
            args.WriteBytes(Utility.Serialize(Me.m_zwnr))
            args.WriteBytes(Utility.Serialize(Me.m_bnr))
            args.WriteBytes(Utility.Serialize(Me.m_pfnr))
            args.WriteBytes(Utility.Serialize(Me.m_unr))
            ' ToArray runs inside Try, before Finally closes the stream; if a write throws, the
            ' exception leaves the method after the stream is closed, so a normal return always
            ' carries the bytes and never Nothing.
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
