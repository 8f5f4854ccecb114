' Two record classes hold the same eleven angle-input members and differ only in the type of
' eingabe, Byte5 in UMwinkeleingabe and Byte5X in UMwinkeleingabeX. Each record can be carried two
' ways: the DataContract and DataMember attributes expose the private fields to a data contract
' serializer, and the ITransformable methods turn the same fields into a flat byte array and back.
' Serialize asks SizeOf for the buffer size and then writes the members in a fixed sequence, and
' Deserialize reads them back in that same sequence. The byte-array constructor simply runs
' Deserialize, and Clone builds a new record through the property setters.
Imports System.Runtime.Serialization
Imports Telbetra.Framework.IO

Namespace Types

   ''' <summary>
   ''' <quote>MENÜ:2, Substruktur von UMableas.winkel</quote>
   ''' </summary>
   <DataContract(Name:="UMwinkeleingabe", [Namespace]:=GatewayServices.Namespace)> _
   Public NotInheritable Class UMwinkeleingabe
      Implements ISimpleCloneable(Of UMwinkeleingabe)
      Implements ITransformable

#Region "Members"

      ''' <summary>
      ''' <para>Blattnummer (<see cref="Byte2"></see>)</para>
      ''' <remarks>
      '''   <para>eax/eay bedeuten bei jedem Eingabeschritt (z.B. S022), daß der Eingabeweg komplett gegangen werden muss!
      '''   </para>
      '''   <para>Sobald bldrnr in winkeleingabe gefüllt und größer 0 ist, wird die Zeichnung immer neu aufgebaut (DrawBlatt)!
      '''   </para>
      ''' </remarks>
      ''' </summary>
      <DataMember()> _
      Private m_bldrnr As New Byte2
      ''' <summary>
      ''' <para>Berechtigungsstufe (<see cref="Byte"></see>)</para>
      ''' </summary>
      <DataMember()> _
      Private m_berechtyp As Byte
      ''' <summary>
      ''' <para>Absolute x-Komponente (<see cref="Byte2"></see>)</para>
      ''' </summary>
      <DataMember()> _
      Private m_eax As New Byte2
      ''' <summary>
      ''' <para>Absolute y-Komponente (<see cref="Byte2"></see>)</para>
      ''' </summary>
      <DataMember()> _
      Private m_eay As New Byte2
      ''' <summary>
      ''' <quote>Enth. den zuletzt eingegebenen Eingabetext</quote>
      ''' </summary>
      <DataMember()> _
      Private m_eingabe As New Byte5
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      <DataMember()> _
      Private m_sperre As Byte
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      <DataMember()> _
      Private m_plwink As New Byte4
      ''' <summary>
      ''' <para>Relative x-Komponente (<see cref="Byte2"></see>)</para>
      ''' </summary>
      <DataMember()> _
      Private m_mpx As New Byte2
      ''' <summary>
      ''' <para>Relative y-Komponente (<see cref="Byte2"></see>)</para>
      ''' </summary>
      <DataMember()> _
      Private m_mpy As New Byte2
      ''' <summary>
      ''' <para>Anfangs-Winkelgrade (<see cref="Byte2"></see>)</para>
      ''' </summary>
      <DataMember()> _
      Private m_awi As New Byte2
      ''' <summary>
      ''' <para>End-Winkelgrade (<see cref="Byte2"></see>)</para>
      ''' </summary>
      <DataMember()> _
      Private m_ewi As New Byte2

#End Region

#Region "Construction"

      ''' <summary>
      ''' The field initializers do all the work here, so every reference member starts as its own
      ''' new instance and berechtyp and sperre start at 0.
      ''' </summary>
      Public Sub New()

      End Sub

      ''' <summary>
      ''' Field initializers run before this body, so Deserialize is handed members that already
      ''' exist and never meets a null field.
      ''' </summary>
      Public Sub New(transformation As Byte())

         ' The array is expected in the layout Serialize produces; this constructor does not check
         ' its length or content itself.
         Deserialize(transformation)
      End Sub

#End Region

#Region "Properties"

      ''' <summary>
      ''' <para>Blattnummer (<see cref="Byte2"></see>)</para>
      ''' <remarks>
      '''   <para>eax/eay bedeuten bei jedem Eingabeschritt (z.B. S022), daß der Eingabeweg komplett gegangen werden muss!
      '''   </para>
      '''   <para>Sobald bldrnr in winkeleingabe gefüllt und größer 0 ist, wird die Zeichnung immer neu aufgebaut (DrawBlatt)!
      '''   </para>
      ''' </remarks>
      ''' </summary>
      Public Property bldrnr() As Byte2
         Get
            ' Returns the stored reference itself, so changing the returned Byte2 also changes
            ' this record; Clone is the way to get a record whose members were each cloned.
            Return Me.m_bldrnr
         End Get
         Set(value As Byte2)
            ' Null is refused so that no reference member ever becomes Nothing; Clone calls Clone
            ' on every member without a null check of its own.
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            ' The reference is stored, not copied, so after this the caller and this record share
            ' the same Byte2.
            Me.m_bldrnr = value
         End Set
      End Property
      ''' <summary>
      ''' <para>Berechtigungsstufe (<see cref="Byte"></see>)</para>
      ''' </summary>
      Public Property berechtyp() As Byte
         Get
            Return Me.m_berechtyp
         End Get
         Set(value As Byte)
            ' A plain Byte needs no null check and accepts the full range 0 to 255.
            Me.m_berechtyp = value
         End Set
      End Property
      ''' <summary>
      ''' <para>Absolute x-Komponente (<see cref="Byte2"></see>)</para>
      ''' </summary>
      Public Property eax() As Byte2
         Get
            Return Me.m_eax
         End Get
         Set(value As Byte2)
            ' The same rule as bldrnr: null is refused and the given Byte2 is shared, not copied.
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_eax = value
         End Set
      End Property
      ''' <summary>
      ''' <para>Absolute y-Komponente (<see cref="Byte2"></see>)</para>
      ''' </summary>
      Public Property eay() As Byte2
         Get
            Return Me.m_eay
         End Get
         Set(value As Byte2)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            ' eax and eay are separate instances, so setting one never changes the other unless
            ' the caller passes the same Byte2 to both.
            Me.m_eay = value
         End Set
      End Property
      ''' <summary>
      ''' <quote>Enth. den zuletzt eingegebenen Eingabetext</quote>
      ''' </summary>
      Public Property eingabe() As Byte5
         Get
            Return Me.m_eingabe
         End Get
         Set(value As Byte5)
            ' eingabe is the one member whose type, Byte5, differs from the matching member of
            ' UMwinkeleingabeX.
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_eingabe = value
         End Set
      End Property
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      Public Property sperre() As Byte
         Get
            Return Me.m_sperre
         End Get
         Set(value As Byte)
            ' Like berechtyp, sperre is a plain Byte with no range check, so any value 0 to 255 is
            ' kept and serialized as is.
            Me.m_sperre = value
         End Set
      End Property
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      Public Property plwink() As Byte4
         Get
            Return Me.m_plwink
         End Get
         Set(value As Byte4)
            ' plwink is the only Byte4 member; it follows the same null and sharing rules as the
            ' Byte2 members.
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_plwink = value
         End Set
      End Property
      ''' <summary>
      ''' <para>Relative x-Komponente (<see cref="Byte2"></see>)</para>
      ''' </summary>
      Public Property mpx() As Byte2
         Get
            Return Me.m_mpx
         End Get
         Set(value As Byte2)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            ' mpx and mpy follow the same null and sharing rules as eax and eay.
            Me.m_mpx = value
         End Set
      End Property
      ''' <summary>
      ''' <para>Relative y-Komponente (<see cref="Byte2"></see>)</para>
      ''' </summary>
      Public Property mpy() As Byte2
         Get
            Return Me.m_mpy
         End Get
         Set(value As Byte2)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_mpy = value
         End Set
      End Property
      ''' <summary>
      ''' <para>Anfangs-Winkelgrade (<see cref="Byte2"></see>)</para>
      ''' </summary>
      Public Property awi() As Byte2
         Get
            Return Me.m_awi
         End Get
         Set(value As Byte2)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            ' awi and ewi are stored independently; nothing here checks how the two values relate
            ' to each other.
            Me.m_awi = value
         End Set
      End Property
      ''' <summary>
      ''' <para>End-Winkelgrade (<see cref="Byte2"></see>)</para>
      ''' </summary>
      Public Property ewi() As Byte2
         Get
            Return Me.m_ewi
         End Get
         Set(value As Byte2)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_ewi = value
         End Set
      End Property

#End Region

#Region "Version info"

      ''' <summary>
      ''' Current version of this type
      ''' </summary>
      Private Const s_Version As Integer = 1

      Public ReadOnly Property Version() As Integer Implements ITransformable.Version
         Get
            ' Serialize writes no version marker into the bytes, so this number is available only
            ' through the property, not from a stored array.
            Return s_Version
         End Get
      End Property

#End Region

#Region "Serialization / Deserialization"

      ''' <summary>
      ''' Wraps the given array in an ArchiveStream and reads the eleven members one after another;
      ''' each call takes the next part of the stream, so moving one line here without the same move
      ''' in Serialize shifts every later member.
      ''' </summary>
      Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
         Dim archiveStream As New ArchiveStream(transformation)
         Try
            Utility.Deserialize(archiveStream, Me.bldrnr)
            Utility.Deserialize(archiveStream, Me.berechtyp)
            Utility.Deserialize(archiveStream, Me.eax)
            Utility.Deserialize(archiveStream, Me.eay)
            ' How this member is read follows the declared type of the property, which is the only
            ' point where this method differs from the one in UMwinkeleingabeX.
            Utility.Deserialize(archiveStream, Me.eingabe)
            Utility.Deserialize(archiveStream, Me.sperre)
            Utility.Deserialize(archiveStream, Me.plwink)
            Utility.Deserialize(archiveStream, Me.mpx)
            Utility.Deserialize(archiveStream, Me.mpy)
            Utility.Deserialize(archiveStream, Me.awi)
            Utility.Deserialize(archiveStream, Me.ewi)
         Finally
            ' Flush and Close sit in Finally so the stream is closed whether all reads succeed or
            ' one throws; the exception still propagates, and members processed before it are not
            ' rolled back.
            archiveStream.Flush()
            archiveStream.Close()
         End Try
      End Sub

      ''' <summary>
      ''' The object initializer assigns through the property setters, so each cloned member passes
      ''' the null check; a member whose Clone returned Nothing would make the new record throw
      ''' ArgumentNullException.
      ''' </summary>
      Public Function Clone() As UMwinkeleingabe Implements ISimpleCloneable(Of UMwinkeleingabe).Clone
         Return New UMwinkeleingabe With {
            .bldrnr = Me.bldrnr.Clone,
            .berechtyp = Me.berechtyp,
            .eax = Me.eax.Clone,
            .eay = Me.eay.Clone,
            .eingabe = Me.eingabe.Clone,
            .sperre = Me.sperre,
            .plwink = Me.plwink.Clone,
            .mpx = Me.mpx.Clone,
            .mpy = Me.mpy.Clone,
            .awi = Me.awi.Clone,
            .ewi = Me.ewi.Clone
         }
      End Function

      Public Function SizeOf() As Integer Implements ITransformable.SizeOf
         ' Sums Utility.SizeOf over the same eleven members Serialize writes, with the leading 0
         ' only starting the sum; Serialize uses the total as the size of its ArchiveStream, so a
         ' member added to Serialize has to be added here too.
         Return 0 + Utility.SizeOf(Me.bldrnr) + Utility.SizeOf(Me.berechtyp) + Utility.SizeOf(Me.eax) + Utility.SizeOf(Me.eay) + Utility.SizeOf(Me.eingabe) + Utility.SizeOf(Me.sperre) + Utility.SizeOf(Me.plwink) + Utility.SizeOf(Me.mpx) + Utility.SizeOf(Me.mpy) + Utility.SizeOf(Me.awi) + Utility.SizeOf(Me.ewi)
      End Function

      Public Function Serialize() As Byte() Implements ITransformable.Serialize
         Dim archiveStream As New ArchiveStream(Me.SizeOf())
         ' Stays Nothing until ToArray succeeds; if a write throws, the exception leaves the
         ' method and no array is returned.
         Dim transformation() As Byte = Nothing
         Try
            ' The write order must match the read order in Deserialize exactly, because the bytes
            ' carry only the values and no field names.
            archiveStream.WriteBytes(Utility.Serialize(Me.bldrnr))
            archiveStream.WriteBytes(Utility.Serialize(Me.berechtyp))
            archiveStream.WriteBytes(Utility.Serialize(Me.eax))
            archiveStream.WriteBytes(Utility.Serialize(Me.eay))
            archiveStream.WriteBytes(Utility.Serialize(Me.eingabe))
            archiveStream.WriteBytes(Utility.Serialize(Me.sperre))
            archiveStream.WriteBytes(Utility.Serialize(Me.plwink))
            archiveStream.WriteBytes(Utility.Serialize(Me.mpx))
            archiveStream.WriteBytes(Utility.Serialize(Me.mpy))
            archiveStream.WriteBytes(Utility.Serialize(Me.awi))
            archiveStream.WriteBytes(Utility.Serialize(Me.ewi))

            ' The array is taken inside Try, before the Finally closes the stream.
            transformation = archiveStream.ToArray()
         Finally
            archiveStream.Flush()
            archiveStream.Close()
         End Try

         ' Reached only when every write and ToArray succeeded.
         Return transformation
      End Function

#End Region

   End Class

   ''' <summary>
   ''' <quote>MENÜ:2, Substruktur von UMableas.winkel</quote>
   ''' </summary>
   <DataContract(Name:="UMwinkeleingabeX", [Namespace]:=GatewayServices.Namespace)> _
   Public NotInheritable Class UMwinkeleingabeX
      Implements ISimpleCloneable(Of UMwinkeleingabeX)
      Implements ITransformable

#Region "Members"

      ''' <summary>
      ''' <para>Blattnummer (<see cref="Byte2"></see>)</para>
      ''' <remarks>
      '''   <para>eax/eay bedeuten bei jedem Eingabeschritt (z.B. S022), daß der Eingabeweg komplett gegangen werden muss!
      '''   </para>
      '''   <para>Sobald bldrnr in winkeleingabe gefüllt und größer 0 ist, wird die Zeichnung immer neu aufgebaut (DrawBlatt)!
      '''   </para>
      ''' </remarks>
      ''' </summary>
      <DataMember()> _
      Private m_bldrnr As New Byte2
      ''' <summary>
      ''' <para>Berechtigungsstufe (<see cref="Byte"></see>)</para>
      ''' </summary>
      <DataMember()> _
      Private m_berechtyp As Byte
      ''' <summary>
      ''' <para>Absolute x-Komponente (<see cref="Byte2"></see>)</para>
      ''' </summary>
      <DataMember()> _
      Private m_eax As New Byte2
      ''' <summary>
      ''' <para>Absolute y-Komponente (<see cref="Byte2"></see>)</para>
      ''' </summary>
      <DataMember()> _
      Private m_eay As New Byte2
      ''' <summary>
      ''' <quote>Enth. den zuletzt eingegebenen Eingabetext</quote>
      ''' </summary>
      <DataMember()> _
      Private m_eingabe As New Byte5X
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      <DataMember()> _
      Private m_sperre As Byte
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      <DataMember()> _
      Private m_plwink As New Byte4
      ''' <summary>
      ''' <para>Relative x-Komponente (<see cref="Byte2"></see>)</para>
      ''' </summary>
      <DataMember()> _
      Private m_mpx As New Byte2
      ''' <summary>
      ''' <para>Relative y-Komponente (<see cref="Byte2"></see>)</para>
      ''' </summary>
      <DataMember()> _
      Private m_mpy As New Byte2
      ''' <summary>
      ''' <para>Anfangs-Winkelgrade (<see cref="Byte2"></see>)</para>
      ''' </summary>
      <DataMember()> _
      Private m_awi As New Byte2
      ''' <summary>
      ''' <para>End-Winkelgrade (<see cref="Byte2"></see>)</para>
      ''' </summary>
      <DataMember()> _
      Private m_ewi As New Byte2

#End Region

#Region "Construction"

      ''' <summary>
      ''' Same starting state as UMwinkeleingabe, except that eingabe starts as a new Byte5X.
      ''' </summary>
      Public Sub New()

      End Sub

      Public Sub New(transformation As Byte())

         ' As in UMwinkeleingabe, the field initializers have already run, so Deserialize works on
         ' existing members.
         Deserialize(transformation)
      End Sub

#End Region

#Region "Properties"

      ''' <summary>
      ''' <para>Blattnummer (<see cref="Byte2"></see>)</para>
      ''' <remarks>
      '''   <para>eax/eay bedeuten bei jedem Eingabeschritt (z.B. S022), daß der Eingabeweg komplett gegangen werden muss!
      '''   </para>
      '''   <para>Sobald bldrnr in winkeleingabe gefüllt und größer 0 ist, wird die Zeichnung immer neu aufgebaut (DrawBlatt)!
      '''   </para>
      ''' </remarks>
      ''' </summary>
      Public Property bldrnr() As Byte2
         Get
            Return Me.m_bldrnr
         End Get
         Set(value As Byte2)
            ' Null is refused here as in UMwinkeleingabe, keeping every reference member non-null
            ' for Clone, SizeOf and Serialize.
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_bldrnr = value
         End Set
      End Property
      ''' <summary>
      ''' <para>Berechtigungsstufe (<see cref="Byte"></see>)</para>
      ''' </summary>
      Public Property berechtyp() As Byte
         Get
            Return Me.m_berechtyp
         End Get
         Set(value As Byte)
            Me.m_berechtyp = value
         End Set
      End Property
      ''' <summary>
      ''' <para>Absolute x-Komponente (<see cref="Byte2"></see>)</para>
      ''' </summary>
      Public Property eax() As Byte2
         Get
            Return Me.m_eax
         End Get
         Set(value As Byte2)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_eax = value
         End Set
      End Property
      ''' <summary>
      ''' <para>Absolute y-Komponente (<see cref="Byte2"></see>)</para>
      ''' </summary>
      Public Property eay() As Byte2
         Get
            Return Me.m_eay
         End Get
         Set(value As Byte2)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_eay = value
         End Set
      End Property
      ''' <summary>
      ''' <quote>Enth. den zuletzt eingegebenen Eingabetext</quote>
      ''' </summary>
      Public Property eingabe() As Byte5X
         Get
            Return Me.m_eingabe
         End Get
         Set(value As Byte5X)
            ' eingabe is Byte5X here; the Utility calls made for this member are the only ones
            ' whose argument type differs from UMwinkeleingabe.
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_eingabe = value
         End Set
      End Property
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      Public Property sperre() As Byte
         Get
            Return Me.m_sperre
         End Get
         Set(value As Byte)
            Me.m_sperre = value
         End Set
      End Property
      ''' <summary>
      ''' <para></para>
      ''' </summary>
      Public Property plwink() As Byte4
         Get
            Return Me.m_plwink
         End Get
         Set(value As Byte4)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_plwink = value
         End Set
      End Property
      ''' <summary>
      ''' <para>Relative x-Komponente (<see cref="Byte2"></see>)</para>
      ''' </summary>
      Public Property mpx() As Byte2
         Get
            Return Me.m_mpx
         End Get
         Set(value As Byte2)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_mpx = value
         End Set
      End Property
      ''' <summary>
      ''' <para>Relative y-Komponente (<see cref="Byte2"></see>)</para>
      ''' </summary>
      Public Property mpy() As Byte2
         Get
            Return Me.m_mpy
         End Get
         Set(value As Byte2)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_mpy = value
         End Set
      End Property
      ''' <summary>
      ''' <para>Anfangs-Winkelgrade (<see cref="Byte2"></see>)</para>
      ''' </summary>
      Public Property awi() As Byte2
         Get
            Return Me.m_awi
         End Get
         Set(value As Byte2)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_awi = value
         End Set
      End Property
      ''' <summary>
      ''' <para>End-Winkelgrade (<see cref="Byte2"></see>)</para>
      ''' </summary>
      Public Property ewi() As Byte2
         Get
            Return Me.m_ewi
         End Get
         Set(value As Byte2)
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            Me.m_ewi = value
         End Set
      End Property

#End Region

#Region "Version info"

      ''' <summary>
      ''' Current version of this type
      ''' </summary>
      Private Const s_Version As Integer = 1

      Public ReadOnly Property Version() As Integer Implements ITransformable.Version
         Get
            ' Also 1, so the version number does not tell the byte arrays of the two classes
            ' apart.
            Return s_Version
         End Get
      End Property

#End Region

#Region "Serialization / Deserialization"

      ''' <summary>
      ''' Reads the members in the same order as UMwinkeleingabe, and in the order Serialize below
      ''' writes them.
      ''' </summary>
      Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
         Dim archiveStream As New ArchiveStream(transformation)
         Try
            Utility.Deserialize(archiveStream, Me.bldrnr)
            Utility.Deserialize(archiveStream, Me.berechtyp)
            Utility.Deserialize(archiveStream, Me.eax)
            Utility.Deserialize(archiveStream, Me.eay)
            ' Read through the Byte5X type of the property.
            Utility.Deserialize(archiveStream, Me.eingabe)
            Utility.Deserialize(archiveStream, Me.sperre)
            Utility.Deserialize(archiveStream, Me.plwink)
            Utility.Deserialize(archiveStream, Me.mpx)
            Utility.Deserialize(archiveStream, Me.mpy)
            Utility.Deserialize(archiveStream, Me.awi)
            Utility.Deserialize(archiveStream, Me.ewi)
         Finally
            ' Closed in Finally whether the reads succeed or throw.
            archiveStream.Flush()
            archiveStream.Close()
         End Try
      End Sub

      ''' <summary>
      ''' Clones each reference member through its own Clone and copies berechtyp and sperre as
      ''' values, all through the setters.
      ''' </summary>
      Public Function Clone() As UMwinkeleingabeX Implements ISimpleCloneable(Of UMwinkeleingabeX).Clone
         Return New UMwinkeleingabeX With {
            .bldrnr = Me.bldrnr.Clone,
            .berechtyp = Me.berechtyp,
            .eax = Me.eax.Clone,
            .eay = Me.eay.Clone,
            .eingabe = Me.eingabe.Clone,
            .sperre = Me.sperre,
            .plwink = Me.plwink.Clone,
            .mpx = Me.mpx.Clone,
            .mpy = Me.mpy.Clone,
            .awi = Me.awi.Clone,
            .ewi = Me.ewi.Clone
         }
      End Function

      Public Function SizeOf() As Integer Implements ITransformable.SizeOf
         ' Same eleven members as Serialize; a member written there but left out here makes the
         ' ArchiveStream start smaller than the total written.
         Return 0 + Utility.SizeOf(Me.bldrnr) + Utility.SizeOf(Me.berechtyp) + Utility.SizeOf(Me.eax) + Utility.SizeOf(Me.eay) + Utility.SizeOf(Me.eingabe) + Utility.SizeOf(Me.sperre) + Utility.SizeOf(Me.plwink) + Utility.SizeOf(Me.mpx) + Utility.SizeOf(Me.mpy) + Utility.SizeOf(Me.awi) + Utility.SizeOf(Me.ewi)
      End Function

      Public Function Serialize() As Byte() Implements ITransformable.Serialize
         Dim archiveStream As New ArchiveStream(Me.SizeOf())
         Dim transformation() As Byte = Nothing
         Try
            archiveStream.WriteBytes(Utility.Serialize(Me.bldrnr))
            archiveStream.WriteBytes(Utility.Serialize(Me.berechtyp))
            archiveStream.WriteBytes(Utility.Serialize(Me.eax))
            archiveStream.WriteBytes(Utility.Serialize(Me.eay))
            ' Written through the Byte5X type, matching the read in Deserialize.
            archiveStream.WriteBytes(Utility.Serialize(Me.eingabe))
            archiveStream.WriteBytes(Utility.Serialize(Me.sperre))
            archiveStream.WriteBytes(Utility.Serialize(Me.plwink))
            archiveStream.WriteBytes(Utility.Serialize(Me.mpx))
            archiveStream.WriteBytes(Utility.Serialize(Me.mpy))
            archiveStream.WriteBytes(Utility.Serialize(Me.awi))
            archiveStream.WriteBytes(Utility.Serialize(Me.ewi))

            ' Taken before the Finally closes the stream.
            transformation = archiveStream.ToArray()
         Finally
            archiveStream.Flush()
            archiveStream.Close()
         End Try

         ' Returned only when every write and ToArray succeeded.
         Return transformation
      End Function

#End Region

   End Class

End Namespace
