' Two record classes hold byte values plus Byte2, Byte4, Byte6, Byte9, Byte11 and Byte20 objects,
' and convert them to and from a flat byte array through ArchiveStream and the Utility helpers. In
' each class, SizeOf adds up the size of every field to pre-size the stream. Serialize writes the
' fields one after another, and Deserialize reads them back in that same order, so the three
' member lists must always change together. Clone builds an independent instance by copying byte
' values and assigning each object field's Clone result. UMCSaftmerk also holds three four-element
' arrays that its setters and Clone fill in place rather than replace, while UMCSaftmerk211 holds
' only five bytes and can decode from a slice of a larger buffer.
Imports Telbetra.Framework.IO

Namespace Types

''' <summary>
''' The field declarations run in the same order that SizeOf, Serialize and Deserialize use: two
''' leading bytes, then object fields and arrays mixed with single bytes.
''' </summary>
Public NotInheritable Class UMCSaftmerk
    Implements ISimpleCloneable(Of UMCSaftmerk), ITransformable

    ''' <summary>
    ''' Plain Byte fields take any value from 0 to 255; their properties do no checks.
    ''' </summary>
    Private m_gstatus As Byte
    Private m_vstatus As Byte
    ''' <summary>
    ''' Each object field is created at its declaration, so every instance starts with non-Nothing
    ''' values whichever constructor runs. The setters keep this by refusing Nothing, which lets
    ''' Clone, SizeOf and Serialize dereference the fields without checks.
    ''' </summary>
    Private m_bldr As Byte2 = New Byte2
    ''' <summary>
    ''' An upper bound of 3 gives four elements, all Nothing until the parameterless constructor
    ''' fills them. The property setter never changes this length.
    ''' </summary>
    Private m_iUmV(3) As Byte2
    Private m_tw As Byte2 = New Byte2
    Private m_ts As Byte2 = New Byte2
    Private m_webene As Byte2 = New Byte2
    Private m_sebene As Byte2 = New Byte2
    Private m_rechteck As Byte
    Private m_falzecke As Byte
    Private m_vorrangbogen As Byte
    Private m_steuaufdH As Byte
    Private m_steuaufdK As Byte

    ''' <summary>
    ''' Four Byte11 slots, filled by the parameterless constructor like iUmV and iEkV.
    ''' </summary>
    Private m_aprofil(3) As Byte11
    Private m_estatus As Byte
    Private m_merkmal5 As Byte
    Private m_iEkV(3) As Byte2
    Private m_sRolladensystem As Byte11 = New Byte11
    Private m_sRolladenMassBasis As Byte
    Private m_eLichteRahmen As Byte4 = New Byte4
    Private m_bRolladenAenderung As Byte2 = New Byte2
    Private m_iWoEckigRund As Byte2 = New Byte2
    Private m_iModusEckigRund As Byte2 = New Byte2
    Private m_sStichEckigRund As Byte6 = New Byte6
    Private m_iFremdRol As Byte2 = New Byte2
    Private m_eFremdHoehe As Byte4 = New Byte4
    Private m_eFremdZuL As Byte4 = New Byte4
    Private m_eFremdZuR As Byte4 = New Byte4
    Private m_eFremdKorrO As Byte4 = New Byte4
    Private m_eFremdKorrU As Byte4 = New Byte4
    Private m_sFremdTypNr As Byte20 = New Byte20
    Private m_bAenderungNormierungBockGekoppelt As Byte2 = New Byte2
    Private m_sRolladensystemErw As Byte9 = New Byte9

    ''' <summary>
    ''' Reported only through the Version property; Serialize does not write it into the byte array.
    ''' </summary>
    Private Const s_Version As Integer = 1

    ''' <summary>
    ''' Utility.Initialize is given each of the three arrays so that their four slots hold instances
    ''' before a caller or Clone reads them. The single object fields need no step here because
    ''' their declarations already create them.
    ''' </summary>
    Public Sub New()
        Utility.Initialize(Of Byte2)(iUmV)
        Utility.Initialize(Of Byte11)(aprofil)
        Utility.Initialize(Of Byte2)(iEkV)
    End Sub

    ''' <summary>
    ''' Builds an instance directly from bytes in the layout Serialize produces. The field
    ''' initializers still run first, but the array initialization in the parameterless constructor
    ''' is not called on this path, so the array contents come only from what Deserialize reads.
    ''' </summary>
    Public Sub New(ByVal transformation As Byte())
        Deserialize(transformation)
    End Sub

    Public Property gstatus() As Byte
        Get
            Return m_gstatus
        End Get
        Set(ByVal value As Byte)
            m_gstatus = value
        End Set
    End Property

    Public Property vstatus() As Byte
        Get
            Return m_vstatus
        End Get
        Set(ByVal value As Byte)
            m_vstatus = value
        End Set
    End Property

    Public Property bldr() As Byte2
        Get
            Return m_bldr
        End Get
        Set(ByVal value As Byte2)
            ' Refusing Nothing keeps the field non-Nothing. The given object is stored as is, so
            ' the caller and this instance share it afterwards.
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            m_bldr = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the internal array itself, so a caller can change its elements in place
    ''' without going through the setter.
    ''' </summary>
    Public Property iUmV() As Byte2()
        Get
            Return m_iUmV
        End Get
        Set(ByVal value As Byte2())
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            ' Only an array of the same length, four, is accepted. For example, passing a
            ' three-element array throws ArgumentOutOfRangeException and leaves all four slots as
            ' they were.
            If (m_iUmV.Length <> value.Length) Then
                Throw New System.ArgumentOutOfRangeException("value")
            End If
            ' Array.Copy copies the element references into the existing array. The field keeps
            ' the same array object, and its elements are then shared with the caller's array.
            Array.Copy(value, m_iUmV, value.Length)
        End Set
    End Property

    Public Property tw() As Byte2
        Get
            Return m_tw
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            m_tw = value
        End Set
    End Property

    Public Property ts() As Byte2
        Get
            Return m_ts
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            m_ts = value
        End Set
    End Property

    Public Property webene() As Byte2
        Get
            Return m_webene
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            m_webene = value
        End Set
    End Property

    Public Property sebene() As Byte2
        Get
            Return m_sebene
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sebene = value
        End Set
    End Property

    Public Property rechteck() As Byte
        Get
            Return m_rechteck
        End Get
        Set(ByVal value As Byte)
            m_rechteck = value
        End Set
    End Property

    Public Property falzecke() As Byte
        Get
            Return m_falzecke
        End Get
        Set(ByVal value As Byte)
            m_falzecke = value
        End Set
    End Property

    Public Property vorrangbogen() As Byte
        Get
            Return m_vorrangbogen
        End Get
        Set(ByVal value As Byte)
            m_vorrangbogen = value
        End Set
    End Property

    Public Property steuaufdH() As Byte
        Get
            Return m_steuaufdH
        End Get
        Set(ByVal value As Byte)
            m_steuaufdH = value
        End Set
    End Property

    Public Property steuaufdK() As Byte
        Get
            Return m_steuaufdK
        End Get
        Set(ByVal value As Byte)
            m_steuaufdK = value
        End Set
    End Property

    Public Property aprofil() As Byte11()
        Get
            Return m_aprofil
        End Get
        Set(ByVal value As Byte11())
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            ' Same rule as iUmV: the length must be four, and the elements are copied into the
            ' array the field already holds.
            If (m_aprofil.Length <> value.Length) Then
                Throw New System.ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, m_aprofil, value.Length)
        End Set
    End Property

    Public Property estatus() As Byte
        Get
            Return m_estatus
        End Get
        Set(ByVal value As Byte)
            m_estatus = value
        End Set
    End Property

    Public Property merkmal5() As Byte
        Get
            Return m_merkmal5
        End Get
        Set(ByVal value As Byte)
            m_merkmal5 = value
        End Set
    End Property

    Public Property iEkV() As Byte2()
        Get
            Return m_iEkV
        End Get
        Set(ByVal value As Byte2())
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            ' Same length check and in-place copy as iUmV and aprofil.
            If (m_iEkV.Length <> value.Length) Then
                Throw New System.ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, m_iEkV, value.Length)
        End Set
    End Property

    Public Property sRolladensystem() As Byte11
        Get
            Return m_sRolladensystem
        End Get
        Set(ByVal value As Byte11)
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sRolladensystem = value
        End Set
    End Property

    Public Property sRolladenMassBasis() As Byte
        Get
            Return m_sRolladenMassBasis
        End Get
        Set(ByVal value As Byte)
            m_sRolladenMassBasis = value
        End Set
    End Property

    Public Property eLichteRahmen() As Byte4
        Get
            Return m_eLichteRahmen
        End Get
        Set(ByVal value As Byte4)
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            m_eLichteRahmen = value
        End Set
    End Property

    Public Property bRolladenAenderung() As Byte2
        Get
            Return m_bRolladenAenderung
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            m_bRolladenAenderung = value
        End Set
    End Property

    Public Property iWoEckigRund() As Byte2
        Get
            Return m_iWoEckigRund
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            m_iWoEckigRund = value
        End Set
    End Property

    Public Property iModusEckigRund() As Byte2
        Get
            Return m_iModusEckigRund
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            m_iModusEckigRund = value
        End Set
    End Property

    Public Property sStichEckigRund() As Byte6
        Get
            Return m_sStichEckigRund
        End Get
        Set(ByVal value As Byte6)
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sStichEckigRund = value
        End Set
    End Property

    Public Property iFremdRol() As Byte2
        Get
            Return m_iFremdRol
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            m_iFremdRol = value
        End Set
    End Property

    Public Property eFremdHoehe() As Byte4
        Get
            Return m_eFremdHoehe
        End Get
        Set(ByVal value As Byte4)
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            m_eFremdHoehe = value
        End Set
    End Property

    Public Property eFremdZuL() As Byte4
        Get
            Return m_eFremdZuL
        End Get
        Set(ByVal value As Byte4)
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            m_eFremdZuL = value
        End Set
    End Property

    Public Property eFremdZuR() As Byte4
        Get
            Return m_eFremdZuR
        End Get
        Set(ByVal value As Byte4)
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            m_eFremdZuR = value
        End Set
    End Property

    Public Property eFremdKorrO() As Byte4
        Get
            Return m_eFremdKorrO
        End Get
        Set(ByVal value As Byte4)
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            m_eFremdKorrO = value
        End Set
    End Property

    Public Property eFremdKorrU() As Byte4
        Get
            Return m_eFremdKorrU
        End Get
        Set(ByVal value As Byte4)
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            m_eFremdKorrU = value
        End Set
    End Property

    Public Property sFremdTypNr() As Byte20
        Get
            Return m_sFremdTypNr
        End Get
        Set(ByVal value As Byte20)
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sFremdTypNr = value
        End Set
    End Property

    Public Property bAenderungNormierungBockGekoppelt() As Byte2
        Get
            Return m_bAenderungNormierungBockGekoppelt
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            m_bAenderungNormierungBockGekoppelt = value
        End Set
    End Property

    Public Property sRolladensystemErw() As Byte9
        Get
            Return m_sRolladensystemErw
        End Get
        Set(ByVal value As Byte9)
            If (value Is Nothing) Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sRolladensystemErw = value
        End Set
    End Property

#Region "Implementation of ITransformable"

    ''' <summary>
    ''' Returns the class constant, so every instance reports the same value regardless of the bytes
    ''' it was built from.
    ''' </summary>
    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary>
    ''' Reads the fields in exactly the order Serialize writes them, using the whole array as the
    ''' source. Each call consumes the next bytes of the stream, so adding, removing or reordering a
    ''' line here without the same change in Serialize and SizeOf shifts every later field.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
        Dim stream As New ArchiveStream(transformation)
        ' Flush and Close in Finally run even when a read throws. The exception still propagates,
        ' and the fields read before the failure keep their new values, so the instance can be
        ' left partly updated.
        Try
            Utility.Deserialize(Of Byte)(stream, gstatus)
            Utility.Deserialize(Of Byte)(stream, vstatus)
            Utility.Deserialize(stream, bldr)
            Utility.Deserialize(stream, iUmV)
            Utility.Deserialize(stream, tw)
            Utility.Deserialize(stream, ts)
            Utility.Deserialize(stream, webene)
            Utility.Deserialize(stream, sebene)
            Utility.Deserialize(Of Byte)(stream, rechteck)
            Utility.Deserialize(Of Byte)(stream, falzecke)
            Utility.Deserialize(Of Byte)(stream, vorrangbogen)
            Utility.Deserialize(Of Byte)(stream, steuaufdH)
            Utility.Deserialize(Of Byte)(stream, steuaufdK)
            Utility.Deserialize(stream, aprofil)
            Utility.Deserialize(Of Byte)(stream, estatus)
            Utility.Deserialize(Of Byte)(stream, merkmal5)
            Utility.Deserialize(stream, iEkV)
            Utility.Deserialize(stream, sRolladensystem)
            Utility.Deserialize(Of Byte)(stream, sRolladenMassBasis)
            Utility.Deserialize(stream, eLichteRahmen)
            Utility.Deserialize(stream, bRolladenAenderung)
            Utility.Deserialize(stream, iWoEckigRund)
            Utility.Deserialize(stream, iModusEckigRund)
            Utility.Deserialize(stream, sStichEckigRund)
            Utility.Deserialize(stream, iFremdRol)
            Utility.Deserialize(stream, eFremdHoehe)
            Utility.Deserialize(stream, eFremdZuL)
            Utility.Deserialize(stream, eFremdZuR)
            Utility.Deserialize(stream, eFremdKorrO)
            Utility.Deserialize(stream, eFremdKorrU)
            Utility.Deserialize(stream, sFremdTypNr)
            Utility.Deserialize(stream, bAenderungNormierungBockGekoppelt)
            Utility.Deserialize(stream, sRolladensystemErw)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Starts from the parameterless constructor, so the result's three arrays already hold four
    ''' instances each. Utility.Clone then receives those arrays as destinations alongside the
    ''' source arrays.
    ''' </summary>
    Public Function Clone() As UMCSaftmerk Implements ISimpleCloneable(Of UMCSaftmerk).Clone
        Dim result As New UMCSaftmerk
        result.gstatus = Me.gstatus
        result.vstatus = Me.vstatus
        ' Each object field is assigned its Clone result rather than the reference. The setters
        ' store whatever they are given, so passing the reference would make the two instances
        ' share it.
        result.bldr = Me.bldr.Clone
        ' The arrays do not go through the array setters here, because those copy element
        ' references; Utility.Clone is handed both arrays instead.
        Utility.Clone(Of Byte2)(Me.iUmV, result.iUmV)
        result.tw = Me.tw.Clone
        result.ts = Me.ts.Clone
        result.webene = Me.webene.Clone
        result.sebene = Me.sebene.Clone
        result.rechteck = Me.rechteck
        result.falzecke = Me.falzecke
        result.vorrangbogen = Me.vorrangbogen
        result.steuaufdH = Me.steuaufdH
        result.steuaufdK = Me.steuaufdK
        Utility.Clone(Of Byte11)(Me.aprofil, result.aprofil)
        result.estatus = Me.estatus
        result.merkmal5 = Me.merkmal5
        Utility.Clone(Of Byte2)(Me.iEkV, result.iEkV)
        result.sRolladensystem = Me.sRolladensystem.Clone
        result.sRolladenMassBasis = Me.sRolladenMassBasis
        result.eLichteRahmen = Me.eLichteRahmen.Clone
        result.bRolladenAenderung = Me.bRolladenAenderung.Clone
        result.iWoEckigRund = Me.iWoEckigRund.Clone
        result.iModusEckigRund = Me.iModusEckigRund.Clone
        result.sStichEckigRund = Me.sStichEckigRund.Clone
        result.iFremdRol = Me.iFremdRol.Clone
        result.eFremdHoehe = Me.eFremdHoehe.Clone
        result.eFremdZuL = Me.eFremdZuL.Clone
        result.eFremdZuR = Me.eFremdZuR.Clone
        result.eFremdKorrO = Me.eFremdKorrO.Clone
        result.eFremdKorrU = Me.eFremdKorrU.Clone
        result.sFremdTypNr = Me.sFremdTypNr.Clone
        result.bAenderungNormierungBockGekoppelt = Me.bAenderungNormierungBockGekoppelt.Clone
        result.sRolladensystemErw = Me.sRolladensystemErw.Clone
        Return result
    End Function

    ''' <summary>
    ''' Adds the serialized size of every field in the same order as Serialize: ten single-byte
    ''' terms and twenty-three object or array terms, three of those arrays. Serialize uses the
    ''' total as the stream's initial size, so a field written there but left out here makes that
    ''' size short.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' The leading 0 lets every field line start with the same + form.
        Return (0 _
                    + Utility.SizeOf(Of Byte)(Me.gstatus) _
                    + Utility.SizeOf(Of Byte)(Me.vstatus) _
                    + Utility.SizeOf(Me.bldr) _
                    + Utility.SizeOf(Me.iUmV) _
                    + Utility.SizeOf(Me.tw) _
                    + Utility.SizeOf(Me.ts) _
                    + Utility.SizeOf(Me.webene) _
                    + Utility.SizeOf(Me.sebene) _
                    + Utility.SizeOf(Of Byte)(Me.rechteck) _
                    + Utility.SizeOf(Of Byte)(Me.falzecke) _
                    + Utility.SizeOf(Of Byte)(Me.vorrangbogen) _
                    + Utility.SizeOf(Of Byte)(Me.steuaufdH) _
                    + Utility.SizeOf(Of Byte)(Me.steuaufdK) _
                    + Utility.SizeOf(Me.aprofil) _
                    + Utility.SizeOf(Of Byte)(Me.estatus) _
                    + Utility.SizeOf(Of Byte)(Me.merkmal5) _
                    + Utility.SizeOf(Me.iEkV) _
                    + Utility.SizeOf(Me.sRolladensystem) _
                    + Utility.SizeOf(Of Byte)(Me.sRolladenMassBasis) _
                    + Utility.SizeOf(Me.eLichteRahmen) _
                    + Utility.SizeOf(Me.bRolladenAenderung) _
                    + Utility.SizeOf(Me.iWoEckigRund) _
                    + Utility.SizeOf(Me.iModusEckigRund) _
                    + Utility.SizeOf(Me.sStichEckigRund) _
                    + Utility.SizeOf(Me.iFremdRol) _
                    + Utility.SizeOf(Me.eFremdHoehe) _
                    + Utility.SizeOf(Me.eFremdZuL) _
                    + Utility.SizeOf(Me.eFremdZuR) _
                    + Utility.SizeOf(Me.eFremdKorrO) _
                    + Utility.SizeOf(Me.eFremdKorrU) _
                    + Utility.SizeOf(Me.sFremdTypNr) _
                    + Utility.SizeOf(Me.bAenderungNormierungBockGekoppelt) _
                    + Utility.SizeOf(Me.sRolladensystemErw))
    End Function

    ''' <summary>
    ''' Writes each field's serialized bytes to a stream pre-sized by SizeOf, in the order
    ''' Deserialize reads them, and returns the stream's contents. If a write throws, the exception
    ''' propagates after the stream is closed, and no result is returned.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As New ArchiveStream(SizeOf)
        Dim result As Byte() = Nothing
        Try
            stream.WriteBytes(Utility.Serialize(Of Byte)(Me.gstatus))
            stream.WriteBytes(Utility.Serialize(Of Byte)(Me.vstatus))
            stream.WriteBytes(Utility.Serialize(Me.bldr))
            stream.WriteBytes(Utility.Serialize(Me.iUmV))
            stream.WriteBytes(Utility.Serialize(Me.tw))
            stream.WriteBytes(Utility.Serialize(Me.ts))
            stream.WriteBytes(Utility.Serialize(Me.webene))
            stream.WriteBytes(Utility.Serialize(Me.sebene))
            stream.WriteBytes(Utility.Serialize(Of Byte)(Me.rechteck))
            stream.WriteBytes(Utility.Serialize(Of Byte)(Me.falzecke))
            stream.WriteBytes(Utility.Serialize(Of Byte)(Me.vorrangbogen))
            stream.WriteBytes(Utility.Serialize(Of Byte)(Me.steuaufdH))
            stream.WriteBytes(Utility.Serialize(Of Byte)(Me.steuaufdK))
            stream.WriteBytes(Utility.Serialize(Me.aprofil))
            stream.WriteBytes(Utility.Serialize(Of Byte)(Me.estatus))
            stream.WriteBytes(Utility.Serialize(Of Byte)(Me.merkmal5))
            stream.WriteBytes(Utility.Serialize(Me.iEkV))
            stream.WriteBytes(Utility.Serialize(Me.sRolladensystem))
            stream.WriteBytes(Utility.Serialize(Of Byte)(Me.sRolladenMassBasis))
            stream.WriteBytes(Utility.Serialize(Me.eLichteRahmen))
            stream.WriteBytes(Utility.Serialize(Me.bRolladenAenderung))
            stream.WriteBytes(Utility.Serialize(Me.iWoEckigRund))
            stream.WriteBytes(Utility.Serialize(Me.iModusEckigRund))
            stream.WriteBytes(Utility.Serialize(Me.sStichEckigRund))
            stream.WriteBytes(Utility.Serialize(Me.iFremdRol))
            stream.WriteBytes(Utility.Serialize(Me.eFremdHoehe))
            stream.WriteBytes(Utility.Serialize(Me.eFremdZuL))
            stream.WriteBytes(Utility.Serialize(Me.eFremdZuR))
            stream.WriteBytes(Utility.Serialize(Me.eFremdKorrO))
            stream.WriteBytes(Utility.Serialize(Me.eFremdKorrU))
            stream.WriteBytes(Utility.Serialize(Me.sFremdTypNr))
            stream.WriteBytes(Utility.Serialize(Me.bAenderungNormierungBockGekoppelt))
            stream.WriteBytes(Utility.Serialize(Me.sRolladensystemErw))
            ' ToArray runs inside Try, before Close in Finally, so the bytes are taken while the
            ' stream is still open.
            result = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return result
    End Function

#End Region

End Class

''' <summary>
''' A record of five single-byte values with no object fields. The parameterless constructor has
''' nothing to initialize, and Clone can copy values directly.
''' </summary>
Public NotInheritable Class UMCSaftmerk211
    Implements ISimpleCloneable(Of UMCSaftmerk211), ITransformable

    Private m_umrissok As Byte
    Private m_pfostenok As Byte
    Private m_rechteck As Byte
    Private m_falzecke As Byte
    Private m_vorrangbogen As Byte

    ''' <summary>
    ''' As in UMCSaftmerk, this constant is reported only through Version and is not written by
    ''' Serialize.
    ''' </summary>
    Private Const s_Version As Integer = 1

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Decodes the whole array through the single-argument Deserialize.
    ''' </summary>
    Public Sub New(ByVal transformation As Byte())
        Deserialize(transformation)
    End Sub

    Public Property umrissok() As Byte
        Get
            Return m_umrissok
        End Get
        Set(ByVal value As Byte)
            m_umrissok = value
        End Set
    End Property

    Public Property pfostenok() As Byte
        Get
            Return m_pfostenok
        End Get
        Set(ByVal value As Byte)
            m_pfostenok = value
        End Set
    End Property

    Public Property rechteck() As Byte
        Get
            Return m_rechteck
        End Get
        Set(ByVal value As Byte)
            m_rechteck = value
        End Set
    End Property

    Public Property falzecke() As Byte
        Get
            Return m_falzecke
        End Get
        Set(ByVal value As Byte)
            m_falzecke = value
        End Set
    End Property

    Public Property vorrangbogen() As Byte
        Get
            Return m_vorrangbogen
        End Get
        Set(ByVal value As Byte)
            m_vorrangbogen = value
        End Set
    End Property

#Region "Implementation of ITransformable"

    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary>
    ''' Delegates with offset 0 and the full length. A Nothing array fails at transformation.Length
    ''' before any stream is created.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
        Deserialize(transformation, 0, transformation.Length)
    End Sub

    ''' <summary>
    ''' Reads from the span that starts at index and runs for length bytes, so a caller can decode
    ''' this record from inside a larger buffer. The five bytes are read in the order Serialize
    ''' writes them.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation As Byte(), ByVal index As Integer, ByVal length As Integer)
        Dim stream As New ArchiveStream(transformation, index, length)
        Try
            Utility.Deserialize(Of Byte)(stream, umrissok)
            Utility.Deserialize(Of Byte)(stream, pfostenok)
            Utility.Deserialize(Of Byte)(stream, rechteck)
            Utility.Deserialize(Of Byte)(stream, falzecke)
            Utility.Deserialize(Of Byte)(stream, vorrangbogen)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Object-initializer syntax copies the five bytes into a new instance. Being values, they
    ''' share nothing with the source.
    ''' </summary>
    Public Function Clone() As UMCSaftmerk211 Implements ISimpleCloneable(Of UMCSaftmerk211).Clone
        Return New UMCSaftmerk211 With _
        {
            .umrissok = Me.umrissok,
            .pfostenok = Me.pfostenok,
            .rechteck = Me.rechteck,
            .falzecke = Me.falzecke,
            .vorrangbogen = Me.vorrangbogen
        }
    End Function

    ''' <summary>
    ''' Sum of five Byte sizes, one per write in Serialize, giving the stream's initial size.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Return (0 _
                    + Utility.SizeOf(Of Byte)(Me.umrissok) _
                    + Utility.SizeOf(Of Byte)(Me.pfostenok) _
                    + Utility.SizeOf(Of Byte)(Me.rechteck) _
                    + Utility.SizeOf(Of Byte)(Me.falzecke) _
                    + Utility.SizeOf(Of Byte)(Me.vorrangbogen))
    End Function

    ''' <summary>
    ''' Same write-then-ToArray pattern as UMCSaftmerk.Serialize. The field order umrissok,
    ''' pfostenok, rechteck, falzecke, vorrangbogen must stay matched with both Deserialize
    ''' overloads.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As New ArchiveStream(SizeOf)
        Dim result As Byte() = Nothing
        Try
            stream.WriteBytes(Utility.Serialize(Of Byte)(Me.umrissok))
            stream.WriteBytes(Utility.Serialize(Of Byte)(Me.pfostenok))
            stream.WriteBytes(Utility.Serialize(Of Byte)(Me.rechteck))
            stream.WriteBytes(Utility.Serialize(Of Byte)(Me.falzecke))
            stream.WriteBytes(Utility.Serialize(Of Byte)(Me.vorrangbogen))
            result = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return result
    End Function

#End Region

End Class

End Namespace
