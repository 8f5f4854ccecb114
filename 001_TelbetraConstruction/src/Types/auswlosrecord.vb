' Holds one record of nineteen values, sixteen Short numbers and three byte blocks of types Byte11
' and Byte20, and converts it to and from a byte array for ITransformable. Serialize creates an
' ArchiveStream sized by SizeOf and writes every field with Utility.Serialize. Deserialize, also
' run by the byte-array constructor, reads them back with Utility.Deserialize. Both walk the
' fields in one fixed order, which is also the order in which SizeOf adds them up and Clone copies
' them, so all four lists must change together. Both constructors create the byte blocks and their
' setters refuse Nothing, so none of them is ever stored as Nothing.
Imports Telbetra.Framework.IO
Namespace Types
    ''' <summary>
    ''' auswlosrecord
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class auswlosrecord : Implements ISimpleCloneable(Of auswlosrecord), ITransformable

        ''' <summary>
        ''' version number
        ''' </summary>
        ''' <remarks>
        ''' <list type="bullet">
        '''   <item>Version 1: initial implementation</item>
        ''' </list>
        ''' </remarks>
        Private Const s_Version As Integer = 1


#Region "Declarations: Constructor"

        ''' <summary>
        ''' Creates the three byte blocks so that the sProfGrp, sRahmenSystem and sRahmensystemAlu
        ''' getters never return Nothing. The sixteen Short fields start at 0.
        ''' </summary>
        Public Sub New()

            ' Set initial value
            Me.m_sProfGrp = New Byte11
            Me.m_sRahmenSystem = New Byte20
            Me.m_sRahmensystemAlu = New Byte20

        End Sub

        ''' <summary>
        ''' Creates the same three byte blocks as New() before Deserialize runs, so those properties
        ''' already hold objects when Deserialize reaches them.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)

            ' Set initial value
            Me.m_sProfGrp = New Byte11
            Me.m_sRahmenSystem = New Byte20
            Me.m_sRahmensystemAlu = New Byte20


            ' Call Deserialize.
            Me.Deserialize(transformation)

        End Sub

#End Region

        ''' <summary>
        ''' Declared in the order the byte format uses: fourteen Shorts from iPosart to
        ''' iAnzHolzArten, then the three byte blocks, then iAusfBld and iAusfFlg. Deserialize,
        ''' Serialize, SizeOf and Clone all follow this order, so a new field has to take the same
        ''' place in all four.
        ''' </summary>
        Private m_iPosart As Short
        Private m_iAnzFluegel As Short
        Private m_iAnzFib As Short
        Private m_iAnzBeschlag As Short
        Private m_iAnzPfostenHKA As Short
        Private m_iAnzRiegelHKA As Short
        Private m_iAnzKopplungHKA As Short
        Private m_iAnzFlgsystemHKA As Short
        Private m_iAnzPfostenU As Short
        Private m_iAnzRiegelU As Short
        Private m_iAnzKopplungU As Short
        Private m_iAnzFlgsystemU As Short
        Private m_iKennungEarth As Short
        Private m_iAnzHolzArten As Short
        Private m_sProfGrp As Byte11
        Private m_sRahmenSystem As Byte20
        Private m_sRahmensystemAlu As Byte20
        Private m_iAusfBld As Short
        Private m_iAusfFlg As Short

        Public Property iPosart As Short
            Get
                Return Me.m_iPosart
            End Get
            Set(value As Short)
                Me.m_iPosart = value
            End Set
        End Property

        Public Property iAnzFluegel As Short
            Get
                Return Me.m_iAnzFluegel
            End Get
            Set(value As Short)
                Me.m_iAnzFluegel = value
            End Set
        End Property

        Public Property iAnzFib As Short
            Get
                Return Me.m_iAnzFib
            End Get
            Set(value As Short)
                Me.m_iAnzFib = value
            End Set
        End Property

        Public Property iAnzBeschlag As Short
            Get
                Return Me.m_iAnzBeschlag
            End Get
            Set(value As Short)
                Me.m_iAnzBeschlag = value
            End Set
        End Property

        Public Property iAnzPfostenHKA As Short
            Get
                Return Me.m_iAnzPfostenHKA
            End Get
            Set(value As Short)
                Me.m_iAnzPfostenHKA = value
            End Set
        End Property

        Public Property iAnzRiegelHKA As Short
            Get
                Return Me.m_iAnzRiegelHKA
            End Get
            Set(value As Short)
                Me.m_iAnzRiegelHKA = value
            End Set
        End Property

        Public Property iAnzKopplungHKA As Short
            Get
                Return Me.m_iAnzKopplungHKA
            End Get
            Set(value As Short)
                Me.m_iAnzKopplungHKA = value
            End Set
        End Property

        Public Property iAnzFlgsystemHKA As Short
            Get
                Return Me.m_iAnzFlgsystemHKA
            End Get
            Set(value As Short)
                Me.m_iAnzFlgsystemHKA = value
            End Set
        End Property

        Public Property iAnzPfostenU As Short
            Get
                Return Me.m_iAnzPfostenU
            End Get
            Set(value As Short)
                Me.m_iAnzPfostenU = value
            End Set
        End Property

        Public Property iAnzRiegelU As Short
            Get
                Return Me.m_iAnzRiegelU
            End Get
            Set(value As Short)
                Me.m_iAnzRiegelU = value
            End Set
        End Property

        Public Property iAnzKopplungU As Short
            Get
                Return Me.m_iAnzKopplungU
            End Get
            Set(value As Short)
                Me.m_iAnzKopplungU = value
            End Set
        End Property

        Public Property iAnzFlgsystemU As Short
            Get
                Return Me.m_iAnzFlgsystemU
            End Get
            Set(value As Short)
                Me.m_iAnzFlgsystemU = value
            End Set
        End Property

        Public Property iKennungEarth As Short
            Get
                Return Me.m_iKennungEarth
            End Get
            Set(value As Short)
                Me.m_iKennungEarth = value
            End Set
        End Property

        Public Property iAnzHolzArten As Short
            Get
                Return Me.m_iAnzHolzArten
            End Get
            Set(value As Short)
                Me.m_iAnzHolzArten = value
            End Set
        End Property

        ''' <summary>
        ''' The setter keeps the caller's Byte11 object itself, not a copy, so later changes the
        ''' caller makes to that object show up in this record. Clone hands over sProfGrp.Clone
        ''' instead of this reference.
        ''' </summary>
        Public Property sProfGrp() As Byte11
            Get
                Return Me.m_sProfGrp
            End Get
            Set(ByVal value As Byte11)
                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If
                Me.m_sProfGrp = value
            End Set
        End Property

        ''' <summary>
        ''' Same rule as sProfGrp: Nothing throws ArgumentNullException, and any other Byte20 is
        ''' stored by reference.
        ''' </summary>
        Public Property sRahmenSystem() As Byte20
            Get
                Return Me.m_sRahmenSystem
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If
                Me.m_sRahmenSystem = value
            End Set
        End Property

        ''' <summary>
        ''' Stored by reference like sRahmenSystem, and Nothing is refused.
        ''' </summary>
        Public Property sRahmensystemAlu() As Byte20
            Get
                Return Me.m_sRahmensystemAlu
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If
                Me.m_sRahmensystemAlu = value
            End Set
        End Property

        Public Property iAusfBld As Short
            Get
                Return Me.m_iAusfBld
            End Get
            Set(value As Short)
                Me.m_iAusfBld = value
            End Set
        End Property
        Public Property iAusfFlg As Short
            Get
                Return Me.m_iAusfFlg
            End Get
            Set(value As Short)
                Me.m_iAusfFlg = value
            End Set
        End Property


        ''' <summary>
        ''' Returns the version number of this type.
        ''' </summary>
        ''' <returns>Version number</returns>
        ''' <remarks>Not to be confused with <see cref="s_Version"/></remarks>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the fields in declaration order: the fourteen Shorts, then sProfGrp, sRahmenSystem
        ''' and sRahmensystemAlu, then iAusfBld and iAusfFlg. That order must match Serialize line
        ''' for line. For example, swapping the reads of iAnzPfostenU and iAnzRiegelU would exchange
        ''' their values for every record read. Finally flushes and closes the reader even if a read
        ''' throws partway.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim reader As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(reader, Me.iPosart)
                Utility.Deserialize(reader, Me.iAnzFluegel)
                Utility.Deserialize(reader, Me.iAnzFib)
                Utility.Deserialize(reader, Me.iAnzBeschlag)
                Utility.Deserialize(reader, Me.iAnzPfostenHKA)
                Utility.Deserialize(reader, Me.iAnzRiegelHKA)
                Utility.Deserialize(reader, Me.iAnzKopplungHKA)
                Utility.Deserialize(reader, Me.iAnzFlgsystemHKA)
                Utility.Deserialize(reader, Me.iAnzPfostenU)
                Utility.Deserialize(reader, Me.iAnzRiegelU)
                Utility.Deserialize(reader, Me.iAnzKopplungU)
                Utility.Deserialize(reader, Me.iAnzFlgsystemU)
                Utility.Deserialize(reader, Me.iKennungEarth)
                Utility.Deserialize(reader, Me.iAnzHolzArten)
                ' The byte blocks come after all fourteen leading Shorts and are read through
                ' their properties, which hold the objects the constructor created.
                Utility.Deserialize(reader, Me.sProfGrp)
                Utility.Deserialize(reader, Me.sRahmenSystem)
                Utility.Deserialize(reader, Me.sRahmensystemAlu)
                Utility.Deserialize(reader, Me.iAusfBld)
                Utility.Deserialize(reader, Me.iAusfFlg)
            Finally
                reader.Flush()
                reader.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Copies the sixteen Short values directly. Because the setters store whatever object they
        ''' receive, each byte block's Clone is passed to the new record rather than this record's
        ''' reference. The object initializer runs after New(), so the blocks that New() creates are
        ''' replaced by these clones.
        ''' </summary>
        Public Shadows Function Clone() As auswlosrecord Implements ISimpleCloneable(Of auswlosrecord).Clone
            Return New auswlosrecord With {
                .iPosart = Me.iPosart,
                .iAnzFluegel = Me.iAnzFluegel,
                .iAnzFib = Me.iAnzFib,
                .iAnzBeschlag = Me.iAnzBeschlag,
                .iAnzPfostenHKA = Me.iAnzPfostenHKA,
                .iAnzRiegelHKA = Me.iAnzRiegelHKA,
                .iAnzKopplungHKA = Me.iAnzKopplungHKA,
                .iAnzFlgsystemHKA = Me.iAnzFlgsystemHKA,
                .iAnzPfostenU = Me.iAnzPfostenU,
                .iAnzRiegelU = Me.iAnzRiegelU,
                .iAnzKopplungU = Me.iAnzKopplungU,
                .iAnzFlgsystemU = Me.iAnzFlgsystemU,
                .iKennungEarth = Me.iKennungEarth,
                .iAnzHolzArten = Me.iAnzHolzArten,
                .sProfGrp = Me.sProfGrp.Clone,
                .sRahmenSystem = Me.sRahmenSystem.Clone,
                .sRahmensystemAlu = Me.sRahmensystemAlu.Clone,
                .iAusfBld = Me.iAusfBld,
                .iAusfFlg = Me.iAusfFlg
            }
        End Function

        ''' <summary>
        ''' Gives the byte count of the whole record as the sum of Utility.SizeOf for all nineteen
        ''' fields, in the order Serialize writes them. Serialize passes this total to
        ''' ArchiveStream, so a field written there but left out here makes the two disagree.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 +
                Utility.SizeOf(Me.iPosart) +
                Utility.SizeOf(Me.iAnzFluegel) +
                Utility.SizeOf(Me.iAnzFib) +
                Utility.SizeOf(Me.iAnzBeschlag) +
                Utility.SizeOf(Me.iAnzPfostenHKA) +
                Utility.SizeOf(Me.iAnzRiegelHKA) +
                Utility.SizeOf(Me.iAnzKopplungHKA) +
                Utility.SizeOf(Me.iAnzFlgsystemHKA) +
                Utility.SizeOf(Me.iAnzPfostenU) +
                Utility.SizeOf(Me.iAnzRiegelU) +
                Utility.SizeOf(Me.iAnzKopplungU) +
                Utility.SizeOf(Me.iAnzFlgsystemU) +
                Utility.SizeOf(Me.iKennungEarth) +
                Utility.SizeOf(Me.iAnzHolzArten) +
                Utility.SizeOf(Me.sProfGrp) +
                Utility.SizeOf(Me.sRahmenSystem) +
                Utility.SizeOf(Me.sRahmensystemAlu) +
                Utility.SizeOf(Me.iAusfBld) +
                Utility.SizeOf(Me.iAusfFlg)
        End Function
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim writer As New ArchiveStream(Me.SizeOf)
            Try

                writer.WriteBytes(Utility.Serialize(Me.iPosart))
                writer.WriteBytes(Utility.Serialize(Me.iAnzFluegel))
                writer.WriteBytes(Utility.Serialize(Me.iAnzFib))
                writer.WriteBytes(Utility.Serialize(Me.iAnzBeschlag))
                writer.WriteBytes(Utility.Serialize(Me.iAnzPfostenHKA))
                writer.WriteBytes(Utility.Serialize(Me.iAnzRiegelHKA))
                writer.WriteBytes(Utility.Serialize(Me.iAnzKopplungHKA))
                writer.WriteBytes(Utility.Serialize(Me.iAnzFlgsystemHKA))
                writer.WriteBytes(Utility.Serialize(Me.iAnzPfostenU))
                writer.WriteBytes(Utility.Serialize(Me.iAnzRiegelU))
                writer.WriteBytes(Utility.Serialize(Me.iAnzKopplungU))
                writer.WriteBytes(Utility.Serialize(Me.iAnzFlgsystemU))
                writer.WriteBytes(Utility.Serialize(Me.iKennungEarth))
                writer.WriteBytes(Utility.Serialize(Me.iAnzHolzArten))
                ' The three byte blocks are written after iAnzHolzArten and before iAusfBld, the
                ' same place where Deserialize reads them.
                writer.WriteBytes(Utility.Serialize(Me.sProfGrp))
                writer.WriteBytes(Utility.Serialize(Me.sRahmenSystem))
                writer.WriteBytes(Utility.Serialize(Me.sRahmensystemAlu))
                writer.WriteBytes(Utility.Serialize(Me.iAusfBld))
                writer.WriteBytes(Utility.Serialize(Me.iAusfFlg))
                ' ToArray runs before the Finally block flushes and closes the writer, so the
                ' returned array holds every field written above.
                Return writer.ToArray
            Finally
                writer.Flush()
                writer.Close()
            End Try
        End Function
    End Class
End Namespace
