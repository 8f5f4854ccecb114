' Holds one frame record of mixed types and converts it to and from a byte array. The record has a
' Byte, three Chars, Shorts, two Singles, four echtkoord objects and a three-element Boolean
' array. Serialize writes the 22 fields in declaration order into an ArchiveStream sized by
' SizeOf, and Deserialize, also run by the Byte() constructor, reads them back in that order, so
' the three methods must list the fields identically. The echtkoord fields and the Boolean array
' are reference objects held by the record: their setters reject Nothing, the array keeps its
' length, and Clone gives a copy its own objects and its own array.
Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types

   ''' -------------------------------------------------------------------------------------------------------------
   ''' <summary>
   ''' Struktur der EINZELNEN BLENDRAHMENDATEN (Datei 'HBLIWDAT.DAT')
   ''' </summary>
   Public NotInheritable Class Tzwblendrahmen
      Implements ISimpleCloneable(Of Tzwblendrahmen), ITransformable

#Region " Declarations "
      ''' <summary>
      ''' yLage is the first value written and read, followed by the three Char fields kz, typ and
      ''' kurs.
      ''' </summary>
      Private m_yLage As Byte    '   BCD-Lage
      Private m_kz As Char      '   EINGABE-KENNZEICHEN
      ''' <summary>
      ''' typ is a plain Char; nothing in this class limits it to the letters named in its comment,
      ''' so any character round-trips through Serialize and Deserialize.
      ''' </summary>
      Private m_typ As Char      '   Kz. "H"=Hauptblendrahmen /"F"=Feder-Blendrahmen
      Private m_kurs As Char      '   BLENDRAHMEN-KURS für Kursblendrahmen-Aufbau

      ''' <summary>
      ''' The four echtkoord fields are created with New at declaration, so a fresh instance never
      ''' has them as Nothing, and their setters keep it that way by throwing ArgumentNullException.
      ''' </summary>
      Private m_luft As New echtkoord  '   LUFTMASSE
      Private m_lptr As Short    '   ZEIGER IN ZSFD (ASU-S.25/26)
      Private m_aufdp As New echtkoord  '   AUFDOPPELUNGSMASSE FÜR BREITEN-ERMITTLUNG
      Private m_anzaufd As Short     '   ANZAHL AUFDOP.-MASSE FÜR BREITEN-ERMITTLUNG
      ''' <summary>
      ''' aufdbr and anzaufd are stored as given; no code in this class recomputes them from aufdp
      ''' or from each other.
      ''' </summary>
      Private m_aufdbr As Single  '   SUMME AUFDOP.-MASSE F.BREITE
      Private m_aussen As New echtkoord  '   AUSSENMASSE LINKS/RECHTS
      ''' <summary>
      ''' vptr1 and vptr2 are separate Shorts that are serialized one after the other, with vptr1
      ''' first.
      ''' </summary>
      Private m_vptr1 As Short    '   ZEIGER IN VFD(ASU-S.13)   Rohre/Balken im Eckbereich/kuerz=6
      Private m_vptr2 As Short     '   ZEIGER IN VFD(ASU-S.13)   Rohre/Balken rechts im Eckbereich/kuerz=6
      Private m_wptr As Short    '   ZEIGER AUF WINKELUMLENK. (STD-BL.1)
      Private m_zptr As Short    '   ZEIGERZ.FUER STECKPROF. (STD-BL.7)
      Private m_innen As New echtkoord  '   INNENMASSE LINKS/RECHTS
      Private m_breite As Single '   BEGRENZUNGS- BREITE
      Private m_stdptr As Short    '   ZEIGER IN STD-BL.1 - AFD
      Private m_aptr As Short    '   ZEIGER IN AFD-ZSFD
      Private m_iPtrNF As Short    '   ZEIGER AUF NG-FB-MERKMALE
      Private m_iFbPtr As Short  '   ZEIGER IN FBSTD (STD-BL.5)
      Private m_ptr As Short      '   BL-PTR-STD fuer PREISE AUS STD-BL 24
      ''' <summary>
      ''' Declared without a size; both constructors ReDim it before any other member runs, and its
      ''' length never changes afterwards because the setter copies into it instead of replacing it.
      ''' </summary>
      Private m_bOfwGr180 As Boolean()   '   OBERFLAECHENWIDERST. GROESS. 180 (STD-BL.23)
      ''' <summary>
      ''' ReDim takes an upper bound, hence DIMENSION_OFWGR180 - 1: with the value 3 the bound is 2
      ''' and the array has elements 0, 1 and 2.
      ''' </summary>
      Private Const DIMENSION_OFWGR180 As Integer = 3

      'm_ptr:  groesser als 1 bei mehrfachem REF-Aufbau in A-EK-TU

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
         ' Creates the three-element array, then runs Utility.Initialize with False over it before
         ' any caller can read it.
         ReDim m_bOfwGr180(DIMENSION_OFWGR180 - 1)
         Utility.Initialize(Of Boolean)(Me.m_bOfwGr180, False)
      End Sub

      ''' --------------------------------------------------------------------------------
      ''' <summary>
      ''' CTor.
      ''' </summary>
      ''' --------------------------------------------------------------------------------
      Public Sub New(ByVal transformation As Byte())
         MyBase.New()
         ' The array must already exist with three elements when Deserialize reaches it.
         ' Initialize is not called here, because the values come from the byte array.
         ReDim m_bOfwGr180(DIMENSION_OFWGR180 - 1)

         ' Any exception from the reads leaves the constructor, so no partly filled instance is
         ' returned.
         Deserialize(transformation)
      End Sub
#End Region


#Region " Eigenschaften "
      Public Property yLage() As Byte
         Get
            Return Me.m_yLage
         End Get
         Set(ByVal Value As Byte)
            Me.m_yLage = Value
         End Set
      End Property

      Public Property kz() As Char
         Get
            Return Me.m_kz
         End Get
         Set(ByVal Value As Char)
            Me.m_kz = Value
         End Set
      End Property

      Public Property typ() As Char
         Get
            Return Me.m_typ
         End Get
         Set(ByVal Value As Char)
            Me.m_typ = Value
         End Set
      End Property

      Public Property kurs() As Char
         Get
            Return Me.m_kurs
         End Get
         Set(ByVal Value As Char)
            Me.m_kurs = Value
         End Set
      End Property

      Public Property luft() As echtkoord
         Get
            ' Returns the held object itself, not a copy, so changes made through it alter this
            ' record and what Serialize writes next.
            Return Me.m_luft
         End Get
         Set(ByVal Value As echtkoord)
            ' Nothing is refused because Clone calls luft.Clone() and SizeOf and Serialize pass
            ' the field on without any null test.
            If Value Is Nothing Then Throw New System.ArgumentNullException("value")
            ' The given object is kept by reference, so the caller and this record share it
            ' afterwards.
            Me.m_luft = Value
         End Set
      End Property

      Public Property lptr() As Short
         Get
            Return Me.m_lptr
         End Get
         Set(ByVal Value As Short)
            Me.m_lptr = Value
         End Set
      End Property

      Public Property aufdp() As echtkoord
         Get
            Return m_aufdp
         End Get
         Set(ByVal Value As echtkoord)
            ' Same rule as luft: Clone calls aufdp.Clone() without a null test, so Nothing is
            ' refused here.
            If Value Is Nothing Then Throw New System.ArgumentNullException("value")
            Me.m_aufdp = Value
         End Set
      End Property

      Public Property anzaufd() As Short
         Get
            Return Me.m_anzaufd
         End Get
         Set(ByVal Value As Short)
            Me.m_anzaufd = Value
         End Set
      End Property

      Public Property aufdbr() As Single
         Get
            Return Me.m_aufdbr
         End Get
         Set(ByVal Value As Single)
            Me.m_aufdbr = Value
         End Set
      End Property

      Public Property aussen() As echtkoord
         Get
            Return m_aussen
         End Get
         Set(ByVal Value As echtkoord)
            ' aussen follows the same rule as the other echtkoord fields and must never be
            ' Nothing.
            If Value Is Nothing Then Throw New System.ArgumentNullException("value")
            Me.m_aussen = Value
         End Set
      End Property

      Public Property vptr1() As Short
         Get
            Return Me.m_vptr1
         End Get
         Set(ByVal Value As Short)
            Me.m_vptr1 = Value
         End Set
      End Property

      Public Property vptr2() As Short
         Get
            Return Me.m_vptr2
         End Get
         Set(ByVal Value As Short)
            Me.m_vptr2 = Value
         End Set
      End Property

      Public Property wptr() As Short
         Get
            Return Me.m_wptr
         End Get
         Set(ByVal Value As Short)
            Me.m_wptr = Value
         End Set
      End Property

      Public Property zptr() As Short
         Get
            Return Me.m_zptr
         End Get
         Set(ByVal Value As Short)
            Me.m_zptr = Value
         End Set
      End Property

      Public Property innen() As echtkoord
         Get
            Return m_innen
         End Get
         Set(ByVal Value As echtkoord)
            ' innen follows the same rule as the other echtkoord fields and must never be Nothing.
            If Value Is Nothing Then Throw New System.ArgumentNullException("value")
            Me.m_innen = Value
         End Set
      End Property

      Public Property breite() As Single
         Get
            Return Me.m_breite
         End Get
         Set(ByVal Value As Single)
            Me.m_breite = Value
         End Set
      End Property

      Public Property stdptr() As Short
         Get
            Return Me.m_stdptr
         End Get
         Set(ByVal Value As Short)
            Me.m_stdptr = Value
         End Set
      End Property

      Public Property aptr() As Short   '   ZEIGER IN AFD-ZSFD
         Get
            Return Me.m_aptr
         End Get
         Set(ByVal Value As Short)
            Me.m_aptr = Value
         End Set
      End Property

      Public Property iPtrNF() As Short
         Get
            Return Me.m_iPtrNF
         End Get
         Set(ByVal Value As Short)
            Me.m_iPtrNF = Value
         End Set
      End Property

      Public Property iFbPtr() As Short
         Get
            Return Me.m_iFbPtr
         End Get
         Set(ByVal Value As Short)
            Me.m_iFbPtr = Value
         End Set
      End Property

      Public Property ptr() As Short
         Get
            Return Me.m_ptr
         End Get
         Set(ByVal Value As Short)
            Me.m_ptr = Value
         End Set
      End Property

      Public Property bOfwGr180() As Boolean()
         Get
            ' Returns the internal three-element array; writing to one of its elements changes
            ' this record directly, without going through the setter.
            Return Me.m_bOfwGr180
         End Get
         Set(ByVal Value As Boolean())
            If Value Is Nothing Then Throw New System.ArgumentNullException("value")
            ' The length check keeps the array at three elements. A two- or four-element array
            ' throws ArgumentOutOfRangeException, and the stored flags stay as they were.
            If Me.m_bOfwGr180.Length <> Value.Length Then Throw New System.ArgumentOutOfRangeException("value")
            ' Copies the elements instead of keeping the caller's array, so later changes to the
            ' caller's array do not reach this record.
            System.Array.Copy(Value, Me.m_bOfwGr180, Value.Length)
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
            ' Reports the constant 1 whatever the field values are; it labels the 22-field layout
            ' shared by Serialize and Deserialize.
            Return s_Version
         End Get
      End Property

      ''' --------------------------------------------------------------------------------
      ''' <summary>
      ''' deserialisiert Objekt
      ''' </summary>
      ''' ----------------------------------------------------------------------------
      Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
         ' The reads follow declaration order and match Serialize one for one; any reordering here
         ' must be mirrored there, or every value after the change is misassigned.
         Dim args As New ArchiveStream(transformation)

         Try
            Utility.Deserialize(args, Me.m_yLage)
            Utility.Deserialize(args, Me.m_kz)
            Utility.Deserialize(args, Me.m_typ)
            Utility.Deserialize(args, Me.m_kurs)

            ' luft is the first of the four echtkoord fields read here; they exist before this
            ' call because of their New initializers and the setters' null checks.
            Utility.Deserialize(args, Me.m_luft)
            Utility.Deserialize(args, Me.m_lptr)
            Utility.Deserialize(args, Me.m_aufdp)
            Utility.Deserialize(args, Me.m_anzaufd)
            Utility.Deserialize(args, Me.m_aufdbr)
            Utility.Deserialize(args, Me.m_aussen)
            Utility.Deserialize(args, Me.m_vptr1)
            Utility.Deserialize(args, Me.m_vptr2)
            Utility.Deserialize(args, Me.m_wptr)
            Utility.Deserialize(args, Me.m_zptr)
            Utility.Deserialize(args, Me.m_innen)
            Utility.Deserialize(args, Me.m_breite)
            Utility.Deserialize(args, Me.m_stdptr)
            Utility.Deserialize(args, Me.m_aptr)
            Utility.Deserialize(args, Me.m_iPtrNF)
            Utility.Deserialize(args, Me.m_iFbPtr)
            Utility.Deserialize(args, Me.m_ptr)
            ' The Boolean array is read last, and both constructors have already created it with
            ' three elements.
            Utility.Deserialize(args, Me.m_bOfwGr180)
         Finally
            ' Finally closes the stream whether or not a read throws; fields read before a failure
            ' keep their new values, as nothing is rolled back.
            args.Flush()
            args.Close()
         End Try
      End Sub
#End Region

#Region " Interface 'ISimpleCloneable(Of Tzwblendrahmen)' "
      ''' --------------------------------------------------------------------------------
      ''' <summary>
      ''' Erzeugt eine tiefe Kopie eines Objekts, je nach Anwendungsfall und Anforderung.
      ''' </summary>
      ''' ----------------------------------------------------------------------------
      Public Function Clone() As Tzwblendrahmen Implements ISimpleCloneable(Of Tzwblendrahmen).Clone
         ' The parameterless constructor gives the new instance its own echtkoord objects and a
         ' three-element array; the lines below then overwrite their contents or references.
         Dim result As New Tzwblendrahmen()

         ' Value-type fields are copied through the setters, which store them unchanged.
         result.yLage = Me.yLage
         result.kz = Me.kz
         result.typ = Me.typ
         result.kurs = Me.kurs
         ' Each echtkoord is cloned before assignment so the copy does not share coordinate
         ' objects with this record; assigning Me.luft directly would tie the two together.
         result.luft = Me.luft.Clone()
         result.lptr = Me.lptr

         result.aufdp = Me.aufdp.Clone()
         result.anzaufd = Me.anzaufd
         result.aufdbr = Me.aufdbr

         result.aussen = Me.aussen.Clone()
         result.vptr1 = Me.vptr1
         result.vptr2 = Me.vptr2
         result.wptr = Me.wptr
         result.zptr = Me.zptr

         result.innen = Me.innen.Clone()
         result.breite = Me.breite
         result.stdptr = Me.stdptr
         result.aptr = Me.aptr
         result.iPtrNF = Me.iPtrNF
         result.iFbPtr = Me.iFbPtr
         result.ptr = Me.ptr

         ' The flags are copied element by element into the result's own array, so the copy and
         ' this record keep separate arrays of length three.
         System.Array.Copy(Me.bOfwGr180, result.bOfwGr180, Me.bOfwGr180.Length)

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
         ' Sums the per-field sizes in the same order Serialize writes them; Serialize passes the
         ' total to the ArchiveStream constructor, so a field added there needs a term here too.
         Dim size As Integer = 0
         size += Utility.SizeOf(Me.m_yLage)
         size += Utility.SizeOf(Me.m_kz)
         size += Utility.SizeOf(Me.m_typ)
         size += Utility.SizeOf(Me.m_kurs)

         size += Utility.SizeOf(Me.m_luft)
         size += Utility.SizeOf(Me.m_lptr)
         size += Utility.SizeOf(Me.m_aufdp)
         size += Utility.SizeOf(Me.m_anzaufd)
         size += Utility.SizeOf(Me.m_aufdbr)
         size += Utility.SizeOf(Me.m_aussen)
         size += Utility.SizeOf(Me.m_vptr1)
         size += Utility.SizeOf(Me.m_vptr2)
         size += Utility.SizeOf(Me.m_wptr)
         size += Utility.SizeOf(Me.m_zptr)
         size += Utility.SizeOf(Me.m_innen)
         size += Utility.SizeOf(Me.m_breite)
         size += Utility.SizeOf(Me.m_stdptr)
         size += Utility.SizeOf(Me.m_aptr)
         size += Utility.SizeOf(Me.m_iPtrNF)
         size += Utility.SizeOf(Me.m_iFbPtr)
         size += Utility.SizeOf(Me.m_ptr)
         size += Utility.SizeOf(Me.m_bOfwGr180)
         Return size
      End Function

      ''' --------------------------------------------------------------------------------
      ''' <summary>
      ''' Serialisiert Objekt
      ''' </summary>
      ''' ----------------------------------------------------------------------------
      Public Function Serialize() As Byte() Implements ITransformable.Serialize
         ' The stream is created with the size from SizeOf before any write.
         Dim args As New ArchiveStream(Me.SizeOf)
         Dim result As Byte() = Nothing

         Try
            args.WriteBytes(Utility.Serialize(Me.m_yLage))
            args.WriteBytes(Utility.Serialize(Me.m_kz))
            args.WriteBytes(Utility.Serialize(Me.m_typ))
            args.WriteBytes(Utility.Serialize(Me.m_kurs))

            args.WriteBytes(Utility.Serialize(Me.m_luft))
            args.WriteBytes(Utility.Serialize(Me.m_lptr))
            args.WriteBytes(Utility.Serialize(Me.m_aufdp))
            args.WriteBytes(Utility.Serialize(Me.m_anzaufd))
            args.WriteBytes(Utility.Serialize(Me.m_aufdbr))
            args.WriteBytes(Utility.Serialize(Me.m_aussen))
            args.WriteBytes(Utility.Serialize(Me.m_vptr1))
            args.WriteBytes(Utility.Serialize(Me.m_vptr2))
            args.WriteBytes(Utility.Serialize(Me.m_wptr))
            args.WriteBytes(Utility.Serialize(Me.m_zptr))
            args.WriteBytes(Utility.Serialize(Me.m_innen))
            args.WriteBytes(Utility.Serialize(Me.m_breite))
            args.WriteBytes(Utility.Serialize(Me.m_stdptr))
            args.WriteBytes(Utility.Serialize(Me.m_aptr))
            args.WriteBytes(Utility.Serialize(Me.m_iPtrNF))
            args.WriteBytes(Utility.Serialize(Me.m_iFbPtr))
            args.WriteBytes(Utility.Serialize(Me.m_ptr))
            ' The last write is the Boolean array, which is the position where Deserialize expects
            ' it.
            args.WriteBytes(Utility.Serialize(Me.m_bOfwGr180))

            ' ToArray runs inside Try, before Finally closes the stream; an exception from any
            ' write leaves the method after the stream is closed, so a normal return always
            ' carries the bytes.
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
