' Defines six sealed record types that turn a fixed sequence of byte fields into one flat byte
' array and back through ITransformable. In each class, the order of fields in Deserialize, SizeOf
' and Serialize is the byte layout, so these three lists must stay in step. Serialize sizes an
' ArchiveStream with SizeOf and appends each field's Utility.Serialize output in that order.
' Deserialize reads a caller's array back in the same order. Clone builds a fresh instance through
' the default constructor and copies each field into it. Array-valued fields have lengths fixed by
' their declarations: their setters copy into the existing array and never replace it.
Imports Telbetra.Framework.IO

Namespace Types
#Region " Structures "
    ''' <summary>
    ''' Record made of two scalar fields and five fixed-length arrays whose element counts are part
    ''' of the byte layout. VB array bounds are inclusive, so an upper bound of 19 gives indices 0
    ''' to 19. sProfNr, sFormel, sEinhMenge and sEinhKenn each hold 20 entries, and sFrei holds 11.
    ''' </summary>
    Public NotInheritable Class UmLesenZusatzProfilZumProfil
        Implements ISimpleCloneable(Of UmLesenZusatzProfilZumProfil), ITransformable

        ''' <summary>
        ''' Created by its initializer under every constructor, New(transformation) included, so
        ''' Deserialize and Clone find an existing object here rather than Nothing.
        ''' </summary>
        Private m_sSchluessel As New Byte24
        Private m_sBez As New Byte30
        ''' <summary>
        ''' Upper bound 19, so 20 elements. The elements themselves start as Nothing until the
        ''' Utility.Initialize calls in New() run over the array.
        ''' </summary>
        Private m_sProfNr(19) As Byte11
        Private m_sFormel(19) As Byte30
        Private m_sEinhMenge(19) As Byte4S
        Private m_sEinhKenn(19) As Byte2S
        ''' <summary>
        ''' Upper bound 10, so 11 elements. It takes part in Deserialize, SizeOf and Serialize, so
        ''' it holds the last place in the byte layout after sEinhKenn.
        ''' </summary>
        Private m_sFrei(10) As Byte1
        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Runs Utility.Initialize on every array before anything else uses them. Clone depends on
        ''' this, because it builds its copy with this constructor and then passes the copy's arrays
        ''' to Utility.Clone as targets.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(sProfNr)
            Utility.Initialize(sFormel)
            Utility.Initialize(sEinhMenge)
            Utility.Initialize(sEinhKenn)
            Utility.Initialize(sFrei)
        End Sub
        ''' <summary>
        ''' Like the default constructor, Utility.Initialize runs here through New(). The arrays keep
        ''' their declared lengths and get their contents from Deserialize.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Me.New()
            ' Deserialize reads into the arrays that New() just prepared; the incoming array must
            ' follow the same field order that Serialize writes.
            Deserialize(transformation)
        End Sub

        ''' <summary>
        ''' The getter returns the stored object itself, so changes made through it alter this
        ''' record. The setter rejects Nothing, so assignments through this property cannot leave
        ''' the field empty for Serialize, SizeOf or Clone.
        ''' </summary>
        Public Property sSchluessel() As Byte24
            Get
                Return m_sSchluessel
            End Get
            Set(ByVal Value As Byte24)
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                m_sSchluessel = Value
            End Set
        End Property
        Public Property sBez() As Byte30
            Get
                Return m_sBez
            End Get
            Set(ByVal Value As Byte30)
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBez = Value
            End Set
        End Property
        ''' <summary>
        ''' The getter hands out the internal array, so callers can change individual elements in
        ''' place. The setter never swaps the array reference; it copies the caller's elements into
        ''' the existing one.
        ''' </summary>
        Public Property sProfNr() As Byte11()
            Get
                Return m_sProfNr
            End Get
            Set(ByVal value As Byte11())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' A length mismatch is rejected before any copying, so a wrong-sized array leaves
                ' all 20 current entries untouched. For example, passing 19 or 21 elements throws
                ' ArgumentOutOfRangeException.
                If (m_sProfNr.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' For reference-type elements, Array.Copy copies references. Afterwards this
                ' record and the caller's array hold the same Byte11 objects. The elements
                ' themselves are not checked for Nothing.
                Array.Copy(value, m_sProfNr, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Same rule as sProfNr: exactly 20 elements, copied by reference, so both arrays then
        ''' point at the same Byte30 objects.
        ''' </summary>
        Public Property sFormel() As Byte30()
            Get
                Return m_sFormel
            End Get
            Set(ByVal value As Byte30())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If (m_sFormel.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sFormel, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Exactly 20 elements are required; any other length throws before the existing array is
        ''' touched.
        ''' </summary>
        Public Property sEinhMenge() As Byte4S()
            Get
                Return m_sEinhMenge
            End Get
            Set(ByVal value As Byte4S())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If (m_sEinhMenge.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sEinhMenge, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Exactly 20 Byte2S elements, copied into the existing array; element objects end up
        ''' shared with the caller's array.
        ''' </summary>
        Public Property sEinhKenn() As Byte2S()
            Get
                Return m_sEinhKenn
            End Get
            Set(ByVal value As Byte2S())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If (m_sEinhKenn.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sEinhKenn, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Exactly 11 elements, matching the upper bound 10 of the field declaration.
        ''' </summary>
        Public Property sFrei() As Byte1()
            Get
                Return m_sFrei
            End Get
            Set(ByVal value As Byte1())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If (m_sFrei.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sFrei, value.Length)
            End Set
        End Property

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

#Region " Serialization Functions "
        ''' <summary>
        ''' Reads the fields in the same order Serialize writes them. Moving any one call without
        ''' doing the same in Serialize and SizeOf would shift every later field in the byte layout.
        ''' The properties, not the fields, are passed here, so if Utility.Deserialize takes its
        ''' argument ByRef, VB writes the result back through the setters and their Nothing and
        ''' length checks apply.
        ''' </summary>
        Public Overloads Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' The archive wraps the caller's array. If a read throws, the Finally still flushes
            ' and closes it and the exception propagates. Fields read before the failure are not
            ' restored.
            Dim archive As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(archive, sSchluessel)
                Utility.Deserialize(archive, sBez)
                Utility.Deserialize(archive, sProfNr)
                Utility.Deserialize(archive, sFormel)
                Utility.Deserialize(archive, sEinhMenge)
                Utility.Deserialize(archive, sEinhKenn)
                Utility.Deserialize(archive, sFrei)
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Sub
        ''' <summary>
        ''' The copy comes from the default constructor, so its arrays exist before Utility.Clone
        ''' fills them. The getters on c return c's own arrays, which makes them the targets of the
        ''' element copies. The scalars receive the result of each field's own Clone.
        ''' </summary>
        Public Function Clone() As UmLesenZusatzProfilZumProfil Implements ISimpleCloneable(Of UmLesenZusatzProfilZumProfil).Clone
            Dim c As New UmLesenZusatzProfilZumProfil
            c.sSchluessel = sSchluessel.Clone
            c.sBez = sBez.Clone
            Utility.Clone(sProfNr, c.sProfNr)
            Utility.Clone(sFormel, c.sFormel)
            Utility.Clone(sEinhMenge, c.sEinhMenge)
            Utility.Clone(sEinhKenn, c.sEinhKenn)
            Utility.Clone(sFrei, c.sFrei)
            Return c
        End Function
        ''' <summary>
        ''' Adds each field's Utility.SizeOf in layout order. Serialize uses the sum as the capacity
        ''' of its ArchiveStream, so this list must name the same fields as Serialize and
        ''' Deserialize.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            size += Utility.SizeOf(sSchluessel)
            size += Utility.SizeOf(sBez)
            size += Utility.SizeOf(sProfNr)
            size += Utility.SizeOf(sFormel)
            size += Utility.SizeOf(sEinhMenge)
            size += Utility.SizeOf(sEinhKenn)
            size += Utility.SizeOf(sFrei)
            Return size
        End Function
        ''' <summary>
        ''' Appends each field's serialized bytes to an archive sized by SizeOf, in the order
        ''' Deserialize expects, and returns them via ToArray.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim archive As New ArchiveStream(SizeOf())
            ' Stays Nothing until every write has succeeded. If a write throws, the Finally closes
            ' the archive and the exception propagates, so the Return is not reached.
            Dim result() As Byte = Nothing
            Try
                archive.WriteBytes(Utility.Serialize(sSchluessel))
                archive.WriteBytes(Utility.Serialize(sBez))
                archive.WriteBytes(Utility.Serialize(sProfNr))
                archive.WriteBytes(Utility.Serialize(sFormel))
                archive.WriteBytes(Utility.Serialize(sEinhMenge))
                archive.WriteBytes(Utility.Serialize(sEinhKenn))
                archive.WriteBytes(Utility.Serialize(sFrei))
                result = archive.ToArray()
            Finally
                ' Flush comes before Close in every Finally of this file, and both run whether the
                ' Try part succeeds or not.
                archive.Flush()
                archive.Close()
            End Try
            Return result
        End Function
#End Region

    End Class ' UmLesenZusatzProfilZumProfil
    ''' <summary>
    ''' Flat record of eight scalar fields and no arrays. Its default constructor therefore has
    ''' nothing to initialize, and New(transformation) does not need to call it.
    ''' </summary>
    Public NotInheritable Class UMLeseZusatzProfile
        Implements ISimpleCloneable(Of UMLeseZusatzProfile), ITransformable

        Private m_iKenn As New Byte2S
        Private m_sKurzBez As New Byte11
        Private m_iLfdNr As New Byte2S
        Private m_sKz As New Byte1
        Private m_sGruppe As New Byte1
        Private m_sProfil As New Byte11
        Private m_sBez As New Byte15
        Private m_sFormel As New Byte25
        Private Const s_Version As Integer = 1

        Public Sub New()
            'default constructor
        End Sub
        ''' <summary>
        ''' The field initializers have already created every field object when Deserialize runs,
        ''' even though New() is not called from here.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub

        Public Property iKenn() As Byte2S
            Get
                Return m_iKenn
            End Get
            Set(ByVal Value As Byte2S)
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                m_iKenn = Value
            End Set
        End Property
        Public Property sKurzBez() As Byte11
            Get
                Return m_sKurzBez
            End Get
            Set(ByVal Value As Byte11)
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                m_sKurzBez = Value
            End Set
        End Property
        Public Property iLfdNr() As Byte2S
            Get
                Return m_iLfdNr
            End Get
            Set(ByVal Value As Byte2S)
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                m_iLfdNr = Value
            End Set
        End Property
        ''' <summary>
        ''' This setter and the one for sGruppe store Nothing without a check, unlike the other
        ''' setters in this class. A Nothing stored this way would make Clone throw a
        ''' NullReferenceException at sKz.Clone.
        ''' </summary>
        Public Property sKz() As Byte1
            Get
                Return m_sKz
            End Get
            Set(ByVal Value As Byte1)
                m_sKz = Value
            End Set
        End Property
        Public Property sGruppe() As Byte1
            Get
                Return m_sGruppe
            End Get
            Set(ByVal Value As Byte1)
                m_sGruppe = Value
            End Set
        End Property
        Public Property sProfil() As Byte11
            Get
                Return m_sProfil
            End Get
            Set(ByVal Value As Byte11)
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                m_sProfil = Value
            End Set
        End Property
        Public Property sBez() As Byte15
            Get
                Return m_sBez
            End Get
            Set(ByVal Value As Byte15)
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBez = Value
            End Set
        End Property
        Public Property sFormel() As Byte25
            Get
                Return m_sFormel
            End Get
            Set(ByVal Value As Byte25)
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                m_sFormel = Value
            End Set
        End Property
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

#Region " Serialization Functions "
        ''' <summary>
        ''' Layout order is iKenn, sKurzBez, iLfdNr, sKz, sGruppe, sProfil, sBez, sFormel, the same
        ''' as the field declarations, Serialize and SizeOf. A new field has to be added in the same
        ''' place in all three.
        ''' </summary>
        Public Overloads Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim archive As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(archive, iKenn)
                Utility.Deserialize(archive, sKurzBez)
                Utility.Deserialize(archive, iLfdNr)
                Utility.Deserialize(archive, sKz)
                Utility.Deserialize(archive, sGruppe)
                Utility.Deserialize(archive, sProfil)
                Utility.Deserialize(archive, sBez)
                Utility.Deserialize(archive, sFormel)
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Sub
        ''' <summary>
        ''' All eight fields are assigned through the copy's setters, so the clones pass the same
        ''' Nothing checks as caller assignments; only sKz and sGruppe have none.
        ''' </summary>
        Public Function Clone() As UMLeseZusatzProfile Implements ISimpleCloneable(Of UMLeseZusatzProfile).Clone
            Dim c As New UMLeseZusatzProfile
            c.iKenn = iKenn.Clone
            c.sKurzBez = sKurzBez.Clone
            c.iLfdNr = iLfdNr.Clone
            c.sKz = sKz.Clone
            c.sGruppe = sGruppe.Clone
            c.sProfil = sProfil.Clone
            c.sBez = sBez.Clone
            c.sFormel = sFormel.Clone
            Return c
        End Function
        ''' <summary>
        ''' Sums the eight fields in the same order that Serialize writes them, giving the initial
        ''' capacity of its archive.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            size += Utility.SizeOf(iKenn)
            size += Utility.SizeOf(sKurzBez)
            size += Utility.SizeOf(iLfdNr)
            size += Utility.SizeOf(sKz)
            size += Utility.SizeOf(sGruppe)
            size += Utility.SizeOf(sProfil)
            size += Utility.SizeOf(sBez)
            size += Utility.SizeOf(sFormel)
            Return size
        End Function
        ''' <summary>
        ''' Writes the eight fields in declaration order, then returns the collected bytes. On an
        ''' exception, nothing is returned and the archive is still closed.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim archive As New ArchiveStream(SizeOf())
            Dim result() As Byte = Nothing
            Try
                archive.WriteBytes(Utility.Serialize(iKenn))
                archive.WriteBytes(Utility.Serialize(sKurzBez))
                archive.WriteBytes(Utility.Serialize(iLfdNr))
                archive.WriteBytes(Utility.Serialize(sKz))
                archive.WriteBytes(Utility.Serialize(sGruppe))
                archive.WriteBytes(Utility.Serialize(sProfil))
                archive.WriteBytes(Utility.Serialize(sBez))
                archive.WriteBytes(Utility.Serialize(sFormel))
                result = archive.ToArray()
            Finally
                archive.Flush()
                archive.Close()
            End Try
            Return result
        End Function
#End Region

    End Class
    ''' <summary>
    ''' Lichtkantendaten, UM lesen (Glasdaten)
    ''' </summary>
    ''' <remarks>UM Lichtkanten lesen -> Glasdaten </remarks>
    Public NotInheritable Class UMLichtKantenFeld
        Implements ISimpleCloneable(Of UMLichtKantenFeld), ITransformable

#Region " Structures "

        'Glasdaten
        Private m_iElemNr As New Byte2 '1 .. 2 EEEE
        Private m_iFeldNr As New Byte2 '3 .. 4 FFFF
        Private m_iVerbund As New Byte2 '5 .. 6 VVVV
        Private m_sGlasArt As New Byte6 '7 .. 12  GGGGGGGG / Scheibenart
        Private m_sGlasBez As New Byte30 '13 .. 42 BB.......................... / Abstandsh. 6 /12
        Private m_iDicke As New Byte2 '43 .. 44 TTTT / Scheibendicke
        Private m_iAnz As New Byte2 '45 .. 46 AAAA / Anzahl Scheiben
        ''' <summary>
        ''' Last field of the record. The position notes on these declarations end at 50, which is
        ''' the total length the notes describe.
        ''' </summary>
        Private m_lLsgNr As New Byte4 '47 .. 50 LSBN

#End Region
        Private Const s_Version As Integer = 1

        Public Sub New()
            'default constructor
        End Sub
        ''' <summary>
        ''' The field initializers have already created each field, so Deserialize finds objects to
        ''' read into.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub
#Region "getter/setter"
        Public Property iElemNr() As Byte2
            Get
                Return m_iElemNr
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_iElemNr = value
            End Set
        End Property
        Public Property iFeldNr() As Byte2
            Get
                Return m_iFeldNr
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_iFeldNr = value
            End Set
        End Property
        Public Property iVerbund() As Byte2
            Get
                Return m_iVerbund
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_iVerbund = value
            End Set
        End Property
        Public Property sGlasArt() As Byte6
            Get
                Return m_sGlasArt
            End Get
            Set(ByVal value As Byte6)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sGlasArt = value
            End Set
        End Property
        Public Property sGlasBez() As Byte30
            Get
                Return m_sGlasBez
            End Get
            Set(ByVal value As Byte30)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sGlasBez = value
            End Set
        End Property
        Public Property iDicke() As Byte2
            Get
                Return m_iDicke
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_iDicke = value
            End Set
        End Property
        Public Property iAnz() As Byte2
            Get
                Return m_iAnz
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_iAnz = value
            End Set
        End Property
        Public Property lLsgNr() As Byte4
            Get
                Return m_lLsgNr
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_lLsgNr = value
            End Set
        End Property

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

#End Region

#Region " Serialization Functions "
        ''' <summary>
        ''' Reads from iElemNr through lLsgNr, the same order as the position notes on the
        ''' declarations, so the incoming array must follow that layout from its first byte.
        ''' </summary>
        Public Overloads Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim archive As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(archive, iElemNr)
                Utility.Deserialize(archive, iFeldNr)
                Utility.Deserialize(archive, iVerbund)
                Utility.Deserialize(archive, sGlasArt)
                Utility.Deserialize(archive, sGlasBez)
                Utility.Deserialize(archive, iDicke)
                Utility.Deserialize(archive, iAnz)
                Utility.Deserialize(archive, lLsgNr)
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Sub
        ''' <summary>
        ''' Builds the copy through the default constructor, then assigns each cloned field through
        ''' the setters, which reject Nothing.
        ''' </summary>
        Public Function Clone() As UMLichtKantenFeld Implements ISimpleCloneable(Of UMLichtKantenFeld).Clone
            Dim c As New UMLichtKantenFeld
            c.iElemNr = iElemNr.Clone
            c.iFeldNr = iFeldNr.Clone
            c.iVerbund = iVerbund.Clone
            c.sGlasArt = sGlasArt.Clone
            c.sGlasBez = sGlasBez.Clone
            c.iDicke = iDicke.Clone
            c.iAnz = iAnz.Clone
            c.lLsgNr = lLsgNr.Clone
            Return c
        End Function
        ''' <summary>
        ''' If each ByteN field contributes N bytes, as the position notes on the declarations
        ''' suggest, the sum is 2+2+2+6+30+2+2+4 = 50. That matches the last position noted for
        ''' lLsgNr.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            size += Utility.SizeOf(iElemNr)
            size += Utility.SizeOf(iFeldNr)
            size += Utility.SizeOf(iVerbund)
            size += Utility.SizeOf(sGlasArt)
            size += Utility.SizeOf(sGlasBez)
            size += Utility.SizeOf(iDicke)
            size += Utility.SizeOf(iAnz)
            size += Utility.SizeOf(lLsgNr)
            Return size
        End Function
        ''' <summary>
        ''' Writes the eight fields in the same order Deserialize reads them, into an archive whose
        ''' starting capacity comes from SizeOf.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim archive As New ArchiveStream(SizeOf())
            Dim result() As Byte = Nothing
            Try
                archive.WriteBytes(Utility.Serialize(iElemNr))
                archive.WriteBytes(Utility.Serialize(iFeldNr))
                archive.WriteBytes(Utility.Serialize(iVerbund))
                archive.WriteBytes(Utility.Serialize(sGlasArt))
                archive.WriteBytes(Utility.Serialize(sGlasBez))
                archive.WriteBytes(Utility.Serialize(iDicke))
                archive.WriteBytes(Utility.Serialize(iAnz))
                archive.WriteBytes(Utility.Serialize(lLsgNr))

                result = archive.ToArray()
            Finally
                archive.Flush()
                archive.Close()
            End Try
            Return result
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Record of fourteen scalar fields and no arrays: two Byte1, ten Byte4, one Byte11 and one
    ''' Byte2. The declaration order shown below is also the byte order used by all three
    ''' serialization methods.
    ''' </summary>
    Public NotInheritable Class UMLichtKantenKante
        Implements ISimpleCloneable(Of UMLichtKantenKante), ITransformable

#Region " Structures "

        'geometrie
        Private m_sBogen As New Byte1
        Private m_sTyp As New Byte1
        Private m_eAx As New Byte4
        Private m_eAy As New Byte4
        Private m_eEx As New Byte4
        Private m_eEy As New Byte4
        Private m_eMpx As New Byte4
        Private m_eMpy As New Byte4

        'Bedingung
        Private m_sFalz As New Byte11

        'Geometrie Glas nach holen
        Private m_eGax As New Byte4
        Private m_eGay As New Byte4
        Private m_eGex As New Byte4
        Private m_eGey As New Byte4
        Private m_iProfilTyp As New Byte2
#End Region

        Private Const s_Version As Integer = 1

        Public Sub New()
            'default constructor
        End Sub
        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub
#Region "Setter/getter"
        Public Property sBogen() As Byte1
            Get
                Return m_sBogen
            End Get
            Set(ByVal value As Byte1)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBogen = value
            End Set
        End Property
        Public Property sTyp() As Byte1
            Get
                Return m_sTyp
            End Get
            Set(ByVal value As Byte1)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sTyp = value
            End Set
        End Property
        Public Property eAx() As Byte4
            Get
                Return m_eAx
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_eAx = value
            End Set
        End Property
        Public Property eAy() As Byte4
            Get
                Return m_eAy
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_eAy = value
            End Set
        End Property
        Public Property eEx() As Byte4
            Get
                Return m_eEx
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_eEx = value
            End Set
        End Property
        Public Property eEy() As Byte4
            Get
                Return m_eEy
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_eEy = value
            End Set
        End Property
        Public Property eMpx() As Byte4
            Get
                Return m_eMpx
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_eMpx = value
            End Set
        End Property
        Public Property eMpy() As Byte4
            Get
                Return m_eMpy
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_eMpy = value
            End Set
        End Property
        Public Property sFalz() As Byte11
            Get
                Return m_sFalz
            End Get
            Set(ByVal value As Byte11)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sFalz = value
            End Set
        End Property
        Public Property eGax() As Byte4
            Get
                Return m_eGax
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_eGax = value
            End Set
        End Property
        Public Property eGay() As Byte4
            Get
                Return m_eGay
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_eGay = value
            End Set
        End Property
        Public Property eGex() As Byte4
            Get
                Return m_eGex
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_eGex = value
            End Set
        End Property
        Public Property eGey() As Byte4
            Get
                Return m_eGey
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_eGey = value
            End Set
        End Property
        Public Property iProfilTyp() As Byte2
            Get
                Return m_iProfilTyp
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_iProfilTyp = value
            End Set
        End Property

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

#End Region

#Region " Serialization Functions "
        ''' <summary>
        ''' The first thirteen reads pass the private fields directly; only iProfilTyp goes through
        ''' its property. So if Utility.Deserialize takes its argument ByRef, iProfilTyp alone is
        ''' written back through a setter with its Nothing check.
        ''' </summary>
        Public Overloads Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim archive As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(archive, m_sBogen)
                Utility.Deserialize(archive, m_sTyp)
                Utility.Deserialize(archive, m_eAx)
                Utility.Deserialize(archive, m_eAy)
                Utility.Deserialize(archive, m_eEx)
                Utility.Deserialize(archive, m_eEy)
                Utility.Deserialize(archive, m_eMpx)
                Utility.Deserialize(archive, m_eMpy)
                Utility.Deserialize(archive, m_sFalz)
                Utility.Deserialize(archive, m_eGax)
                Utility.Deserialize(archive, m_eGay)
                Utility.Deserialize(archive, m_eGex)
                Utility.Deserialize(archive, m_eGey)
                Utility.Deserialize(archive, iProfilTyp)
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Sub
        ''' <summary>
        ''' Every field, iProfilTyp included, is assigned to the copy through its setter after being
        ''' cloned, so the copy cannot receive Nothing from a field that holds an object.
        ''' </summary>
        Public Function Clone() As UMLichtKantenKante Implements ISimpleCloneable(Of UMLichtKantenKante).Clone
            Dim c As New UMLichtKantenKante
            c.sBogen = sBogen.Clone
            c.sTyp = sTyp.Clone
            c.eAx = eAx.Clone
            c.eAy = eAy.Clone
            c.eEx = eEx.Clone
            c.eEy = eEy.Clone
            c.eMpx = eMpx.Clone
            c.eMpy = eMpy.Clone
            c.sFalz = sFalz.Clone
            c.eGax = eGax.Clone
            c.eGay = eGay.Clone
            c.eGex = eGex.Clone
            c.eGey = eGey.Clone
            c.iProfilTyp = iProfilTyp.Clone
            Return c
        End Function
        ''' <summary>
        ''' If each ByteN field contributes N bytes, the sum is 1+1+6×4+11+4×4+2 = 55. The six Byte4
        ''' values come before sFalz and the other four come after it.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            size += Utility.SizeOf(sBogen)
            size += Utility.SizeOf(sTyp)
            size += Utility.SizeOf(eAx)
            size += Utility.SizeOf(eAy)
            size += Utility.SizeOf(eEx)
            size += Utility.SizeOf(eEy)
            size += Utility.SizeOf(eMpx)
            size += Utility.SizeOf(eMpy)
            size += Utility.SizeOf(sFalz)
            size += Utility.SizeOf(eGax)
            size += Utility.SizeOf(eGay)
            size += Utility.SizeOf(eGex)
            size += Utility.SizeOf(eGey)
            size += Utility.SizeOf(iProfilTyp)
            Return size
        End Function
        ''' <summary>
        ''' Same fourteen fields and order as SizeOf and Deserialize. Inserting a field in only one
        ''' of these three lists would misalign every field after it.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim archive As New ArchiveStream(SizeOf())
            Dim result() As Byte = Nothing
            Try
                archive.WriteBytes(Utility.Serialize(sBogen))
                archive.WriteBytes(Utility.Serialize(sTyp))
                archive.WriteBytes(Utility.Serialize(eAx))
                archive.WriteBytes(Utility.Serialize(eAy))
                archive.WriteBytes(Utility.Serialize(eEx))
                archive.WriteBytes(Utility.Serialize(eEy))
                archive.WriteBytes(Utility.Serialize(eMpx))
                archive.WriteBytes(Utility.Serialize(eMpy))
                archive.WriteBytes(Utility.Serialize(sFalz))
                archive.WriteBytes(Utility.Serialize(eGax))
                archive.WriteBytes(Utility.Serialize(eGay))
                archive.WriteBytes(Utility.Serialize(eGex))
                archive.WriteBytes(Utility.Serialize(eGey))
                archive.WriteBytes(Utility.Serialize(iProfilTyp))
                result = archive.ToArray()
            Finally
                archive.Flush()
                archive.Close()
            End Try
            Return result
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Three-field record, tKey, sFolge then iAnz, read and written in that order.
    ''' </summary>
    Public NotInheritable Class UMLichtKantenKopf
        Implements ISimpleCloneable(Of UMLichtKantenKopf), ITransformable

#Region " Structures "

        Private m_tKey As New Byte17
        Private m_sFolge As New Byte1
        Private m_iAnz As New Byte2

#End Region

        Private Const s_Version As Integer = 1


        Public Sub New()
            'default constructor
        End Sub
        ''' <summary>
        ''' The field initializers create all three fields before Deserialize fills them.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub
#Region "getter/setter"
        Public Property tKey() As Byte17
            Get
                Return m_tKey
            End Get
            Set(ByVal value As Byte17)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_tKey = value
            End Set
        End Property
        Public Property sFolge() As Byte1
            Get
                Return m_sFolge
            End Get
            Set(ByVal value As Byte1)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sFolge = value
            End Set
        End Property
        Public Property iAnz() As Byte2
            Get
                Return m_iAnz
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_iAnz = value
            End Set
        End Property
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property
#End Region

#Region " Serialization Functions "
        ''' <summary>
        ''' Reads through the properties in the order tKey, sFolge, iAnz, which is the order
        ''' Serialize writes.
        ''' </summary>
        Public Overloads Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim archive As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(archive, tKey)
                Utility.Deserialize(archive, sFolge)
                Utility.Deserialize(archive, iAnz)
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Sub
        ''' <summary>
        ''' The copy's tKey is assigned straight to its private field, which is allowed from inside
        ''' the same class. The tKey setter and its Nothing check are not involved; sFolge and iAnz
        ''' go through their setters.
        ''' </summary>
        Public Function Clone() As UMLichtKantenKopf Implements ISimpleCloneable(Of UMLichtKantenKopf).Clone
            Dim c As New UMLichtKantenKopf
            c.m_tKey = m_tKey.Clone
            c.sFolge = sFolge.Clone
            c.iAnz = iAnz.Clone
            Return c
        End Function
        ''' <summary>
        ''' If each ByteN field contributes N bytes, the record is 17+1+2 = 20 bytes long.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            size += Utility.SizeOf(tKey)
            size += Utility.SizeOf(sFolge)
            size += Utility.SizeOf(iAnz)
            Return size
        End Function
        ''' <summary>
        ''' Writes tKey, sFolge and iAnz in that order and returns the collected bytes via ToArray.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim archive As New ArchiveStream(SizeOf())
            Dim result() As Byte = Nothing
            Try
                archive.WriteBytes(Utility.Serialize(tKey))
                archive.WriteBytes(Utility.Serialize(sFolge))
                archive.WriteBytes(Utility.Serialize(iAnz))

                result = archive.ToArray()
            Finally
                archive.Flush()
                archive.Close()
            End Try
            Return result
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Record of one key and two fixed-length arrays. The arrays' lengths come from their
    ''' declarations and cannot change through the setters, which only copy into them.
    ''' </summary>
    Public NotInheritable Class UMListenpreis
        Implements ISimpleCloneable(Of UMListenpreis), ITransformable

#Region " Structures "

        Private m_sKey As New Byte10
        ''' <summary>
        ''' Holds Byte4 elements that start as Nothing until New() runs Utility.Initialize over the
        ''' array.
        ''' </summary>
        Private m_eWert(17) As Byte4
        Private m_sFrei(64) As Byte1

#End Region

        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Initializes both arrays before any other use. Clone relies on this, since its copy
        ''' starts from this constructor and its arrays become the Utility.Clone targets.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(eWert)
            Utility.Initialize(sFrei)
        End Sub
        ''' <summary>
        ''' Utility.Initialize is called here through New(). The arrays keep their declared lengths of
        ''' 18 and 65 and get their contents from Deserialize.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Me.New()
            Deserialize(transformation)
        End Sub

#Region "getter/setter"

        Public Property sKey() As Byte10
            Get
                Return m_sKey
            End Get
            Set(ByVal Value As Byte10)
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                m_sKey = Value
            End Set
        End Property
        ''' <summary>
        ''' The getter exposes the internal array. The setter demands the same element count, and
        ''' after Array.Copy both arrays point at the same Byte4 objects. A wrong length throws
        ''' before anything is copied.
        ''' </summary>
        Public Property eWert() As Byte4()
            Get
                Return m_eWert
            End Get
            Set(ByVal value As Byte4())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If (m_eWert.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_eWert, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Same rule as eWert, with the element count fixed by the declaration of m_sFrei; the
        ''' Byte1 element objects end up shared with the caller's array.
        ''' </summary>
        Public Property sFrei() As Byte1()
            Get
                Return m_sFrei
            End Get
            Set(ByVal value As Byte1())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If (m_sFrei.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sFrei, value.Length)
            End Set
        End Property
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

#End Region

#Region " Serialization Functions "
        ''' <summary>
        ''' The private fields are passed directly, arrays included, so no property setter and none
        ''' of their length checks take part. The arrays read into are the ones New() prepared, and
        ''' an exception leaves earlier fields as they were read.
        ''' </summary>
        Public Overloads Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim archive As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(archive, m_sKey)
                Utility.Deserialize(archive, m_eWert)
                Utility.Deserialize(archive, m_sFrei)
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Sub
        ''' <summary>
        ''' sKey goes through its setter, while eWert and sFrei are filled in place. c.eWert and
        ''' c.sFrei return the copy's own arrays, and Utility.Clone receives them as targets.
        ''' </summary>
        Public Function Clone() As UMListenpreis Implements ISimpleCloneable(Of UMListenpreis).Clone
            Dim c As New UMListenpreis
            c.sKey = sKey.Clone
            Utility.Clone(eWert, c.eWert)
            Utility.Clone(sFrei, c.sFrei)
            Return c
        End Function
        ''' <summary>
        ''' If Byte10 contributes 10 bytes and each array contributes the sum of its elements, the
        ''' total is 10 + 18×4 + 65×1 = 147.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            size += Utility.SizeOf(sKey)
            size += Utility.SizeOf(eWert)
            size += Utility.SizeOf(sFrei)
            Return size
        End Function
        ''' <summary>
        ''' Writes sKey, then all of eWert, then all of sFrei, the same order Deserialize reads
        ''' them, and returns the bytes once every write has succeeded.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim archive As New ArchiveStream(SizeOf())
            Dim result() As Byte = Nothing
            Try
                archive.WriteBytes(Utility.Serialize(sKey))
                archive.WriteBytes(Utility.Serialize(eWert))
                archive.WriteBytes(Utility.Serialize(sFrei))

                result = archive.ToArray()
            Finally
                archive.Flush()
                archive.Close()
            End Try
            Return result
        End Function
#End Region

    End Class

#End Region
End Namespace
