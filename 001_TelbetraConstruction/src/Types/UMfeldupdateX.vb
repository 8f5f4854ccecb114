' Holds a record of 29 fields (single bytes, fixed-size objects and six fixed-length arrays) and
' converts it to and from a byte array with ArchiveStream and the Utility helpers. SizeOf,
' Serialize and Deserialize each walk the fields in declaration order, and that order is the byte
' layout of the record. Deserialize accepts two layouts. A buffer of exactly 113 bytes is read
' without sFlgtypErg and sPreistabErg, and a buffer of any other length is read with them. SizeOf
' and Serialize always include both fields. Clone starts from the parameterless constructor and
' relies on the array set-up done there.
#Region " Imports "
Imports System.IO
Imports Telbetra.Framework.IO
#End Region

Namespace Types
#Region " UMfeldupdateX "
  Public NotInheritable Class UMfeldupdateX : Implements ISimpleCloneable(Of UMfeldupdateX), ITransformable
#Region " Constants "
    Private Const s_Version As Integer = 1
#End Region

#Region " Attributes "
    ''' <summary>
    ''' The plain Byte fields start at 0. Their setters accept any value from 0 to 255 without
    ''' checks.
    ''' </summary>
    Private m_kzstulp As Byte
    Private m_ebene As Byte
    Private m_rang As Byte
    Private m_webvon As Byte
    Private m_webbis As Byte
    Private m_sebvon As Byte
    Private m_sebbis As Byte
    ''' <summary>
    ''' Object-typed fields start as new instances, so SizeOf, Serialize and Clone find a
    ''' non-Nothing object in each of them even on an instance that was never deserialized. The
    ''' setters refuse Nothing to keep this true.
    ''' </summary>
    Private m_flgtyp As New Byte8
    ''' <summary>
    ''' Upper bound 1 gives two elements, as for anzsch and fuptr. The array setters only copy into
    ''' these arrays, so the lengths set here never change.
    ''' </summary>
    Private m_flgsystem(1) As Byte11X
    Private m_anzsch(1) As Byte2
    Private m_fuptr(1) As Byte2
    Private m_beschlag As New Byte5X
    Private m_schwx As New Byte4
    Private m_schwy As New Byte4
    Private m_preistab As New Byte8
    ''' <summary>
    ''' Upper bound 3 gives four bytes each for sIdNr and sIdWo, and four Byte2 slots for iStVar.
    ''' </summary>
    Private m_sIdNr(3) As Byte
    Private m_sIdWo(3) As Byte
    Private m_sModusAuf As Byte
    Private m_sAufschlag As New Byte10X
    Private m_iGriffsitz As New Byte2
    Private m_sGriffsitz As New Byte4
    Private m_iStVar(3) As Byte2
    Private m_sFrei As New Byte2
    ''' <summary>
    ''' These two fields are skipped when Deserialize reads a 113-byte buffer. After such a read
    ''' they keep the instances created here.
    ''' </summary>
    Private m_sFlgtypErg As New Byte12X
    Private m_sPreistabErg As New Byte12X
    Private m_iNrER As New Byte2
    Private m_iWoEckigRund As New Byte2
    Private m_iModusEckigRund As New Byte2
    Private m_sStichEckigRund As New Byte6X
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Initialisiert ein neues Objekt vom Typ <see cref="UMfeldupdateX"/>.
    ''' </summary>
    Public Sub New()
      ' Gives each array its initial contents, with the Byte arrays passed CByte(0) as the value
      ' argument. The byte-array constructor does not run this block. Clone needs it, because it
      ' copies into the arrays of a newly created object.
      Utility.Initialize(flgsystem)
      Utility.Initialize(anzsch)
      Utility.Initialize(fuptr)
      Utility.Initialize(sIdNr, CByte(0))
      Utility.Initialize(sIdWo, CByte(0))
      Utility.Initialize(iStVar)
    End Sub
    ''' <summary>
    ''' Initialisiert ein neues Objekt vom Typ <see cref="UMfeldupdateX"/>.
    ''' </summary>
    ''' <param name="transformation"></param>
    Public Sub New(ByVal transformation() As Byte)
      ' Reads straight over the initial field instances. See Deserialize for how the buffer length
      ' selects the layout.
      Deserialize(transformation)
    End Sub
#End Region

#Region "Eigenschaft: kzstulp"
    Public Property kzstulp() As Byte
      Get
        Return m_kzstulp
      End Get
      Set(ByVal value As Byte)
        m_kzstulp = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: ebene"
    Public Property ebene() As Byte
      Get
        Return m_ebene
      End Get
      Set(ByVal value As Byte)
        m_ebene = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: rang"
    Public Property rang() As Byte
      Get
        Return m_rang
      End Get
      Set(ByVal value As Byte)
        m_rang = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: webvon"
    Public Property webvon() As Byte
      Get
        Return m_webvon
      End Get
      Set(ByVal value As Byte)
        m_webvon = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: webbis"
    Public Property webbis() As Byte
      Get
        Return m_webbis
      End Get
      Set(ByVal value As Byte)
        m_webbis = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: sebvon"
    Public Property sebvon() As Byte
      Get
        Return m_sebvon
      End Get
      Set(ByVal value As Byte)
        m_sebvon = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: sebbis"
    Public Property sebbis() As Byte
      Get
        Return m_sebbis
      End Get
      Set(ByVal value As Byte)
        m_sebbis = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: flgtyp"
    Public Property flgtyp() As Byte8
      Get
        Return m_flgtyp
      End Get
      Set(ByVal value As Byte8)
        ' Like every object-typed setter here, this one refuses Nothing, because the serialization
        ' and clone methods call into each field without checking. Any other instance is stored as
        ' the same reference and is not copied.
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_flgtyp = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: flgsystem"
    Public Property flgsystem() As Byte11X()
      Get
        ' Returns the internal array itself, so a caller can change its elements in place without
        ' going through the setter.
        Return m_flgsystem
      End Get
      Set(ByVal value() As Byte11X)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        ' The array length is fixed. A value of a different length throws, and a matching value is
        ' copied into the existing array, so references already handed out by the getter stay
        ' attached to this object.
        If (m_flgsystem.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
        System.Array.Copy(value, m_flgsystem, value.Length)
      End Set
    End Property
#End Region
#Region "Eigenschaft: anzsch"
    Public Property anzsch() As Byte2()
      Get
        Return m_anzsch
      End Get
      Set(ByVal value() As Byte2)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        If (m_anzsch.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
        System.Array.Copy(value, m_anzsch, value.Length)
      End Set
    End Property
#End Region
#Region "Eigenschaft: fuptr"
    Public Property fuptr() As Byte2()
      Get
        Return m_fuptr
      End Get
      Set(ByVal value() As Byte2)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        If (m_fuptr.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
        System.Array.Copy(value, m_fuptr, value.Length)
      End Set
    End Property
#End Region
#Region "Eigenschaft: beschlag"
    Public Property beschlag() As Byte5X
      Get
        Return m_beschlag
      End Get
      Set(ByVal value As Byte5X)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_beschlag = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: schwx"
    Public Property schwx() As Byte4
      Get
        Return m_schwx
      End Get
      Set(ByVal value As Byte4)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_schwx = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: schwy"
    Public Property schwy() As Byte4
      Get
        Return m_schwy
      End Get
      Set(ByVal value As Byte4)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_schwy = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: preistab"
    Public Property preistab() As Byte8
      Get
        Return m_preistab
      End Get
      Set(ByVal value As Byte8)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_preistab = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: sIdNr"
    Public Property sIdNr() As Byte()
      Get
        Return m_sIdNr
      End Get
      Set(ByVal value() As Byte)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        ' Array.Copy copies Byte values, so later changes to the caller's array do not reach this
        ' object.
        If (m_sIdNr.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
        System.Array.Copy(value, m_sIdNr, value.Length)
      End Set
    End Property
#End Region
#Region "Eigenschaft: sIdWo"
    Public Property sIdWo() As Byte()
      Get
        Return m_sIdWo
      End Get
      Set(ByVal value() As Byte)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        If (m_sIdWo.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
        System.Array.Copy(value, m_sIdWo, value.Length)
      End Set
    End Property
#End Region
#Region "Eigenschaft: sModusAuf"
    Public Property sModusAuf() As Byte
      Get
        Return m_sModusAuf
      End Get
      Set(ByVal value As Byte)
        m_sModusAuf = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: sAufschlag"
    Public Property sAufschlag() As Byte10X
      Get
        Return m_sAufschlag
      End Get
      Set(ByVal value As Byte10X)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sAufschlag = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: iGriffsitz"
    Public Property iGriffsitz() As Byte2
      Get
        Return m_iGriffsitz
      End Get
      Set(ByVal value As Byte2)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_iGriffsitz = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: sGriffsitz"
    Public Property sGriffsitz() As Byte4
      Get
        Return m_sGriffsitz
      End Get
      Set(ByVal value As Byte4)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sGriffsitz = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: iStVar"
    Public Property iStVar() As Byte2()
      Get
        Return m_iStVar
      End Get
      Set(ByVal value() As Byte2)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        If (m_iStVar.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
        System.Array.Copy(value, m_iStVar, value.Length)
      End Set
    End Property
#End Region
#Region "Eigenschaft: sFrei"
    Public Property sFrei() As Byte2
      Get
        Return m_sFrei
      End Get
      Set(ByVal value As Byte2)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sFrei = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: sFlgtypErg"
    Public Property sFlgtypErg() As Byte12X
      Get
        Return m_sFlgtypErg
      End Get
      Set(ByVal value As Byte12X)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sFlgtypErg = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: sPreistabErg"
    Public Property sPreistabErg() As Byte12X
      Get
        Return m_sPreistabErg
      End Get
      Set(ByVal value As Byte12X)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sPreistabErg = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: iNrER"
    Public Property iNrER() As Byte2
      Get
        Return m_iNrER
      End Get
      Set(ByVal value As Byte2)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_iNrER = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: iWoEckigRund"
    Public Property iWoEckigRund() As Byte2
      Get
        Return m_iWoEckigRund
      End Get
      Set(ByVal value As Byte2)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_iWoEckigRund = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: iModusEckigRund"
    Public Property iModusEckigRund() As Byte2
      Get
        Return m_iModusEckigRund
      End Get
      Set(ByVal value As Byte2)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_iModusEckigRund = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: sStichEckigRund"
    Public Property sStichEckigRund() As Byte6X
      Get
        Return m_sStichEckigRund
      End Get
      Set(ByVal value As Byte6X)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_sStichEckigRund = value
      End Set
    End Property
#End Region

#Region " Implementation of ITransformable "
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        Return s_Version
      End Get
    End Property

    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize

      ' Reads in the same order that Serialize writes. No version marker is read.
      Dim stream As New ArchiveStream(transformation)
      Try
        Utility.Deserialize(stream, kzstulp)
        Utility.Deserialize(stream, ebene)
        Utility.Deserialize(stream, rang)
        Utility.Deserialize(stream, webvon)
        Utility.Deserialize(stream, webbis)
        Utility.Deserialize(stream, sebvon)
        Utility.Deserialize(stream, sebbis)
        Utility.Deserialize(stream, flgtyp)
        Utility.Deserialize(stream, flgsystem)
        Utility.Deserialize(stream, anzsch)
        Utility.Deserialize(stream, fuptr)
        Utility.Deserialize(stream, beschlag)
        Utility.Deserialize(stream, schwx)
        Utility.Deserialize(stream, schwy)
        Utility.Deserialize(stream, preistab)
        Utility.Deserialize(stream, sIdNr)
        Utility.Deserialize(stream, sIdWo)
        Utility.Deserialize(stream, sModusAuf)
        Utility.Deserialize(stream, sAufschlag)
        Utility.Deserialize(stream, iGriffsitz)
        Utility.Deserialize(stream, sGriffsitz)
        Utility.Deserialize(stream, iStVar)
        Utility.Deserialize(stream, sFrei)
        ' Only an exact length of 113 selects the short layout. In that case iNrER is read
        ' directly after sFrei, and sFlgtypErg and sPreistabErg keep whatever instances they
        ' already held, including values from earlier use when Deserialize is called on an
        ' existing object. Any other length, larger or smaller, takes the full path.
        If transformation.Length <> 113 Then
          ' DETAIL:
          ' Bei "officalen" MFeldupdateX vom Gateway sind die folgenden Projekeigenschaften nicht vorhanden.
          Utility.Deserialize(stream, sFlgtypErg)
          Utility.Deserialize(stream, sPreistabErg)
        End If
        Utility.Deserialize(stream, iNrER)
        Utility.Deserialize(stream, iWoEckigRund)
        Utility.Deserialize(stream, iModusEckigRund)
        Utility.Deserialize(stream, sStichEckigRund)
      Finally
        ' Runs even if a read throws, so the stream is always closed.
        stream.Flush()
        stream.Close()
      End Try

    End Sub
#End Region

#Region " Implementation of ISimpleCloneable "
    Public Function Clone() As UMfeldupdateX Implements ISimpleCloneable(Of UMfeldupdateX).Clone
      ' Creating the copy with New runs Utility.Initialize on its arrays, and this must happen
      ' before Utility.Clone and Array.Copy write into them.
      Clone = New UMfeldupdateX
      ' Byte properties are copied by value. Each object-typed field below is assigned the result
      ' of its own Clone() call rather than the original reference.
      Clone.kzstulp = kzstulp
      Clone.ebene = ebene
      Clone.rang = rang
      Clone.webvon = webvon
      Clone.webbis = webbis
      Clone.sebvon = sebvon
      Clone.sebbis = sebbis
      Clone.flgtyp = flgtyp.Clone()
      ' Array fields are copied into the arrays the new object already owns. This matches the
      ' setters' rule that an array reference never changes.
      Utility.Clone(flgsystem, Clone.flgsystem)
      Utility.Clone(anzsch, Clone.anzsch)
      Utility.Clone(fuptr, Clone.fuptr)
      Clone.beschlag = beschlag.Clone()
      Clone.schwx = schwx.Clone()
      Clone.schwy = schwy.Clone()
      Clone.preistab = preistab.Clone()
      ' Both arrays have four elements in every instance, so copying sIdNr.Length bytes fits
      ' exactly.
      Array.Copy(sIdNr, Clone.sIdNr, sIdNr.Length)
      Array.Copy(sIdWo, Clone.sIdWo, sIdWo.Length)
      Clone.sModusAuf = sModusAuf
      Clone.sAufschlag = sAufschlag.Clone()
      Clone.iGriffsitz = iGriffsitz.Clone()
      Clone.sGriffsitz = sGriffsitz.Clone()
      Utility.Clone(iStVar, Clone.iStVar)
      Clone.sFrei = sFrei.Clone()
      ' Both fields are cloned even when this object was read from a 113-byte buffer. In that case
      ' they hold the instances they had before the read.
      Clone.sFlgtypErg = sFlgtypErg.Clone()
      Clone.sPreistabErg = sPreistabErg.Clone()
      Clone.iNrER = iNrER.Clone()
      Clone.iWoEckigRund = iWoEckigRund.Clone()
      Clone.iModusEckigRund = iModusEckigRund.Clone()
      Clone.sStichEckigRund = sStichEckigRund.Clone()
    End Function
#End Region

#Region " Implementation of ITransformable "
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      ' Sums every field, sFlgtypErg and sPreistabErg included, so the result is the full-layout
      ' size whichever layout Deserialize last read. The 0 at each end only keeps every field line
      ' in the same form.
      SizeOf = 0 _
             + Utility.SizeOf(kzstulp) _
             + Utility.SizeOf(ebene) _
             + Utility.SizeOf(rang) _
             + Utility.SizeOf(webvon) _
             + Utility.SizeOf(webbis) _
             + Utility.SizeOf(sebvon) _
             + Utility.SizeOf(sebbis) _
             + Utility.SizeOf(flgtyp) _
             + Utility.SizeOf(flgsystem) _
             + Utility.SizeOf(anzsch) _
             + Utility.SizeOf(fuptr) _
             + Utility.SizeOf(beschlag) _
             + Utility.SizeOf(schwx) _
             + Utility.SizeOf(schwy) _
             + Utility.SizeOf(preistab) _
             + Utility.SizeOf(sIdNr) _
             + Utility.SizeOf(sIdWo) _
             + Utility.SizeOf(sModusAuf) _
             + Utility.SizeOf(sAufschlag) _
             + Utility.SizeOf(iGriffsitz) _
             + Utility.SizeOf(sGriffsitz) _
             + Utility.SizeOf(iStVar) _
             + Utility.SizeOf(sFrei) _
             + Utility.SizeOf(sFlgtypErg) _
             + Utility.SizeOf(sPreistabErg) _
             + Utility.SizeOf(iNrER) _
             + Utility.SizeOf(iWoEckigRund) _
             + Utility.SizeOf(iModusEckigRund) _
             + Utility.SizeOf(sStichEckigRund) _
             + 0
    End Function
#End Region
#Region " Implementation of ITransformable "
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      ' The buffer is sized from SizeOf, so this method and SizeOf must list the same fields. Both
      ' include the two extended fields, so the output always follows the full layout.
      Dim stream As New ArchiveStream(SizeOf())
      Try
        stream.WriteBytes(Utility.Serialize(kzstulp))
        stream.WriteBytes(Utility.Serialize(ebene))
        stream.WriteBytes(Utility.Serialize(rang))
        stream.WriteBytes(Utility.Serialize(webvon))
        stream.WriteBytes(Utility.Serialize(webbis))
        stream.WriteBytes(Utility.Serialize(sebvon))
        stream.WriteBytes(Utility.Serialize(sebbis))
        stream.WriteBytes(Utility.Serialize(flgtyp))
        stream.WriteBytes(Utility.Serialize(flgsystem))
        stream.WriteBytes(Utility.Serialize(anzsch))
        stream.WriteBytes(Utility.Serialize(fuptr))
        stream.WriteBytes(Utility.Serialize(beschlag))
        stream.WriteBytes(Utility.Serialize(schwx))
        stream.WriteBytes(Utility.Serialize(schwy))
        stream.WriteBytes(Utility.Serialize(preistab))
        stream.WriteBytes(Utility.Serialize(sIdNr))
        stream.WriteBytes(Utility.Serialize(sIdWo))
        stream.WriteBytes(Utility.Serialize(sModusAuf))
        stream.WriteBytes(Utility.Serialize(sAufschlag))
        stream.WriteBytes(Utility.Serialize(iGriffsitz))
        stream.WriteBytes(Utility.Serialize(sGriffsitz))
        stream.WriteBytes(Utility.Serialize(iStVar))
        stream.WriteBytes(Utility.Serialize(sFrei))
        ' Written unconditionally, although Deserialize skips these two fields for a 113-byte
        ' buffer.
        stream.WriteBytes(Utility.Serialize(sFlgtypErg))
        stream.WriteBytes(Utility.Serialize(sPreistabErg))
        stream.WriteBytes(Utility.Serialize(iNrER))
        stream.WriteBytes(Utility.Serialize(iWoEckigRund))
        stream.WriteBytes(Utility.Serialize(iModusEckigRund))
        stream.WriteBytes(Utility.Serialize(sStichEckigRund))
        ' ToArray is taken inside Try, so the result exists before Finally closes the stream.
        Serialize = stream.ToArray
      Finally
        ' Runs on success and on failure, releasing the stream in both cases.
        stream.Flush()
        stream.Close()
      End Try
    End Function
#End Region

  End Class
#End Region
End Namespace
