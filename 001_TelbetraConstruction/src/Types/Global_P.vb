' Defines record classes for fixed-layout data sets. Each holds a few Byte, Short, Integer,
' Single, Boolean, Char, String or FixedString values behind get/set properties, plus a Clone that
' builds a new instance and copies every property across. Two classes, Tvariantenupdate and
' TVersiegelung, also implement ITransformable. Their Serialize writes the fields in a fixed order
' into an ArchiveStream sized by SizeOf, and their Deserialize, also reached through the
' byte-array constructor, reads them back in that same order. Array properties are allocated in
' the constructor with a set length, and their setters copy into that array and reject any other
' length, so Clone can copy array to array; FixedString setters likewise keep the field's original
' length.
Imports System.IO
Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Interop.Btrieve

Namespace Types

#Region "Enums"

#End Region

#Region "Records"

    ''' <summary>
    ''' Datensatz Variantenupdate (VARIAN.DAT)
    ''' </summary>
    Public NotInheritable Class Tvariantenupdate
        Implements ISimpleCloneable(Of Tvariantenupdate)
        Implements ITransformable

        ''' <summary>
        ''' Leaves every property at its type default (0, False or the null character), which is the
        ''' state Clone starts from before copying values in.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Builds a record straight from bytes by running Deserialize. The array must hold the
        ''' fields in the order Serialize writes them; otherwise each later field is read from the
        ''' wrong bytes.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub

        Private m_yChByte As Byte
        Public Property yChByte() As Byte
            Get
                Return m_yChByte
            End Get
            Set(ByVal value As Byte)
                m_yChByte = value
            End Set
        End Property

        Private m_sTyp As Char
        Public Property sTyp() As Char
            Get
                Return m_sTyp
            End Get
            Set(ByVal value As Char)
                m_sTyp = value
            End Set
        End Property

        Private m_yEbene As Byte
        Public Property yEbene() As Byte
            Get
                Return m_yEbene
            End Get
            Set(ByVal value As Byte)
                m_yEbene = value
            End Set
        End Property

        Private m_yRang As Byte
        Public Property yRang() As Byte
            Get
                Return m_yRang
            End Get
            Set(ByVal value As Byte)
                m_yRang = value
            End Set
        End Property

        Private m_iSchicht As Short
        Public Property iSchicht() As Short
            Get
                Return m_iSchicht
            End Get
            Set(ByVal value As Short)
                m_iSchicht = value
            End Set
        End Property

        Private m_bVerbund As Boolean
        Public Property bVerbund() As Boolean
            Get
                Return m_bVerbund
            End Get
            Set(ByVal value As Boolean)
                m_bVerbund = value
            End Set
        End Property

        Private m_bBldEinl As Boolean
        Public Property bBldEinl() As Boolean
            Get
                Return m_bBldEinl
            End Get
            Set(ByVal value As Boolean)
                m_bBldEinl = value
            End Set
        End Property

        Private m_iZwNr As Short
        Public Property iZwNr() As Short
            Get
                Return m_iZwNr
            End Get
            Set(ByVal value As Short)
                m_iZwNr = value
            End Set
        End Property

        Private m_yAnfEcke As Byte
        Public Property yAnfEcke() As Byte
            Get
                Return m_yAnfEcke
            End Get
            Set(ByVal value As Byte)
                m_yAnfEcke = value
            End Set
        End Property

        Private m_yEndEcke As Byte
        Public Property yEndEcke() As Byte
            Get
                Return m_yEndEcke
            End Get
            Set(ByVal value As Byte)
                m_yEndEcke = value
            End Set
        End Property

        Private m_iStufe As Short
        Public Property iStufe() As Short
            Get
                Return m_iStufe
            End Get
            Set(ByVal value As Short)
                m_iStufe = value
            End Set
        End Property

        Private m_iStdA As Short
        Public Property iStdA() As Short
            Get
                Return m_iStdA
            End Get
            Set(ByVal value As Short)
                m_iStdA = value
            End Set
        End Property

        Private m_iStdI As Short
        Public Property iStdI() As Short
            Get
                Return m_iStdI
            End Get
            Set(ByVal value As Short)
                m_iStdI = value
            End Set
        End Property

        Private m_iStdB As Short
        Public Property iStdB() As Short
            Get
                Return m_iStdB
            End Get
            Set(ByVal value As Short)
                m_iStdB = value
            End Set
        End Property

        ''' <summary>
        ''' Version returns this constant (1) whatever the instance holds; it is the value reported
        ''' for the layout that Serialize and Deserialize share.
        ''' </summary>
        Private Const s_Version As Integer = 1
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property
        ''' <summary>
        ''' Reads the 14 properties in one fixed sequence: Byte, Char, Byte, Byte, Short, Boolean,
        ''' Boolean, Short, Byte, Byte, then four Shorts. This sequence must stay in step with
        ''' Serialize and SizeOf. Adding, removing or reordering a field here without the same
        ''' change there makes every following read start at the wrong position.
        ''' </summary>
        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(Of Byte)(stream, yChByte)
                Utility.Deserialize(Of Char)(stream, sTyp)
                Utility.Deserialize(Of Byte)(stream, yEbene)
                Utility.Deserialize(Of Byte)(stream, yRang)
                Utility.Deserialize(Of Short)(stream, iSchicht)
                ' Both Boolean fields go through the non-generic Utility.Deserialize overload,
                ' matching the non-generic Utility.Serialize calls used for them in Serialize.
                Utility.Deserialize(stream, bVerbund)
                Utility.Deserialize(stream, bBldEinl)
                Utility.Deserialize(Of Short)(stream, iZwNr)
                Utility.Deserialize(Of Byte)(stream, yAnfEcke)
                Utility.Deserialize(Of Byte)(stream, yEndEcke)
                Utility.Deserialize(Of Short)(stream, iStufe)
                Utility.Deserialize(Of Short)(stream, iStdA)
                Utility.Deserialize(Of Short)(stream, iStdI)
                Utility.Deserialize(Of Short)(stream, iStdB)
            Finally
                ' Flush and Close sit in Finally, so the stream is closed even when a read throws.
                ' The exception still reaches the caller, and the properties read before the
                ' failure keep their new values.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' All 14 properties are value types, so this object-initializer copy shares nothing with
        ''' the original. The initializer runs the public setters, which here only store the value.
        ''' </summary>
        Public Function Clone() As Tvariantenupdate Implements ISimpleCloneable(Of Tvariantenupdate).Clone
            Return New Tvariantenupdate With {
                .yChByte = Me.yChByte,
                .sTyp = Me.sTyp,
                .yEbene = Me.yEbene,
                .yRang = Me.yRang,
                .iSchicht = Me.iSchicht,
                .bVerbund = Me.bVerbund,
                .bBldEinl = Me.bBldEinl,
                .iZwNr = Me.iZwNr,
                .yAnfEcke = Me.yAnfEcke,
                .yEndEcke = Me.yEndEcke,
                .iStufe = Me.iStufe,
                .iStdA = Me.iStdA,
                .iStdI = Me.iStdI,
                .iStdB = Me.iStdB
            }
        End Function

        ''' <summary>
        ''' Returns the serialized length as the sum of Utility.SizeOf over the 14 fields, listed in
        ''' the order Serialize writes them: 5 Byte, 1 Char, 2 Boolean and 6 Short sizes. The
        ''' leading 0 + only starts the sum. Serialize uses this total as the initial size of its
        ''' stream, so a field added there has to be added here too.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 + Utility.SizeOf(Of Byte)(yChByte) + Utility.SizeOf(Of Char)(sTyp) + Utility.SizeOf(Of Byte)(yEbene) + Utility.SizeOf(Of Byte)(yRang) + Utility.SizeOf(Of Short)(iSchicht) + Utility.SizeOf(Of Boolean)(bVerbund) + Utility.SizeOf(Of Boolean)(bBldEinl) + Utility.SizeOf(Of Short)(iZwNr) + Utility.SizeOf(Of Byte)(yAnfEcke) + Utility.SizeOf(Of Byte)(yEndEcke) + Utility.SizeOf(Of Short)(iStufe) + Utility.SizeOf(Of Short)(iStdA) + Utility.SizeOf(Of Short)(iStdI) + Utility.SizeOf(Of Short)(iStdB)
        End Function
        ''' <summary>
        ''' Appends each field's bytes from Utility.Serialize to a stream pre-sized by SizeOf, then
        ''' returns the stream contents. The write order is exactly the read order in Deserialize,
        ''' which is what lets the byte-array constructor read this output back.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New ArchiveStream(SizeOf())
            Dim retVal() As Byte = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(Of Byte)(yChByte))
                stream.WriteBytes(Utility.Serialize(Of Char)(sTyp))
                stream.WriteBytes(Utility.Serialize(Of Byte)(yEbene))
                stream.WriteBytes(Utility.Serialize(Of Byte)(yRang))
                stream.WriteBytes(Utility.Serialize(Of Short)(iSchicht))
                ' Booleans use the non-generic Utility.Serialize, mirroring the non-generic
                ' Deserialize calls for the same two fields.
                stream.WriteBytes(Utility.Serialize(bVerbund))
                stream.WriteBytes(Utility.Serialize(bBldEinl))
                stream.WriteBytes(Utility.Serialize(Of Short)(iZwNr))
                stream.WriteBytes(Utility.Serialize(Of Byte)(yAnfEcke))
                stream.WriteBytes(Utility.Serialize(Of Byte)(yEndEcke))
                stream.WriteBytes(Utility.Serialize(Of Short)(iStufe))
                stream.WriteBytes(Utility.Serialize(Of Short)(iStdA))
                stream.WriteBytes(Utility.Serialize(Of Short)(iStdI))
                stream.WriteBytes(Utility.Serialize(Of Short)(iStdB))
                ' ToArray runs inside Try, before Finally closes the stream. If a write throws,
                ' the exception leaves the method after Finally runs, so retVal is returned only
                ' after ToArray has been assigned to it.
                retVal = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return retVal
        End Function
    End Class

    ''' <summary>
    ''' Datensatz Ventdarstellung (VENTDARST.DAT)
    ''' </summary>
    Public NotInheritable Class TVentDarstellung
        Implements ISimpleCloneable(Of TVentDarstellung)

        Public Sub New()
            ' Upper bound 3 gives four elements (indices 0 to 3). The backing field is assigned
            ' directly because the tPunkt setter reads m_tPunkt.Length and so needs an existing
            ' array. Initialize then receives that same array through the getter.
            ReDim m_tPunkt(3)
            Initialize(tPunkt)
        End Sub

        Private m_tPunkt() As Koordinatenpunkt
        ''' <summary>
        ''' The getter hands out the internal array, so callers can change its elements in place.
        ''' The setter never swaps the array; it copies into it and accepts only a four-element
        ''' array, so the length fixed in the constructor holds for the object's life.
        ''' </summary>
        Public Property tPunkt As Koordinatenpunkt()
            Get
                Return m_tPunkt
            End Get
            Set(value As Koordinatenpunkt())
                ' The null check comes before the length check, so assigning Nothing raises
                ' ArgumentNullException instead of failing on value.Length.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_tPunkt.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_tPunkt, value.Length)
            End Set
        End Property

        Private m_iPtrVent As Short
        Public Property iPtrVent As Short
            Get
                Return m_iPtrVent
            End Get
            Set(value As Short)
                m_iPtrVent = value
            End Set
        End Property

        Private m_iWas As Short
        Public Property iWas As Short
            Get
                Return m_iWas
            End Get
            Set(value As Short)
                m_iWas = value
            End Set
        End Property

        Private m_iIdx As Short
        Public Property iIdx As Short
            Get
                Return m_iIdx
            End Get
            Set(value As Short)
                m_iIdx = value
            End Set
        End Property

        Public Function Clone() As TVentDarstellung Implements ISimpleCloneable(Of TVentDarstellung).Clone
            ' The new instance already owns its own four-element array from the constructor.
            ' Utility.Clone receives this record's array and the result's array through the
            ' getters, and no setter call replaces the result's array instance.
            Dim result As New TVentDarstellung
            Utility.Clone(Of Koordinatenpunkt)(Me.tPunkt, result.tPunkt)
            result.iPtrVent = Me.iPtrVent
            result.iWas = Me.iWas
            result.iIdx = Me.iIdx
            Return result
        End Function
    End Class

    ''' <summary>
    ''' Datensatz Verbinder Auswertungsprofil (VBAUSW.DAT)
    ''' </summary>
    Public NotInheritable Class TVerbinderAuswertungsProfile
        Implements ISimpleCloneable(Of TVerbinderAuswertungsProfile)

        Sub New()
        End Sub

        Private m_iNr As Short
        Public Property iNr As Short
            Get
                Return m_iNr
            End Get
            Set(value As Short)
                m_iNr = value
            End Set
        End Property

        Private m_iPtrVbKz As Short
        Public Property iPtrVbKz As Short
            Get
                Return m_iPtrVbKz
            End Get
            Set(value As Short)
                m_iPtrVbKz = value
            End Set
        End Property

        Private m_iPtrVbKzDo As Short
        Public Property iPtrVbKzDo As Short
            Get
                Return m_iPtrVbKzDo
            End Get
            Set(value As Short)
                m_iPtrVbKzDo = value
            End Set
        End Property

        Private m_iPtrVbVar As Short
        Public Property iPtrVbVar As Short
            Get
                Return m_iPtrVbVar
            End Get
            Set(value As Short)
                m_iPtrVbVar = value
            End Set
        End Property

        Public Function Clone() As TVerbinderAuswertungsProfile Implements ISimpleCloneable(Of TVerbinderAuswertungsProfile).Clone
            ' All four values are Shorts, so the copy is independent of the original.
            Return New TVerbinderAuswertungsProfile With {
                .iNr = Me.iNr,
                .iPtrVbKz = Me.iPtrVbKz,
                .iPtrVbKzDo = Me.iPtrVbKzDo,
                .iPtrVbVar = Me.iPtrVbVar
            }
        End Function
    End Class

    ''' <summary>
    ''' Datensatz Verbindergehrung (VBGEHR.DAT)
    ''' </summary>
    Public NotInheritable Class TVerbinderGehrung
        Implements ISimpleCloneable(Of TVerbinderGehrung)

        Public Sub New()
            ' Upper bound 8 gives nine elements each for iId and iIdG. Both arrays are created
            ' before Initialize runs through the getters, and before any setter call, since the
            ' setters compare against the existing array's length.
            ReDim m_iId(8)
            ReDim m_iIdG(8)
            Initialize(iId, CShort(0))
            Initialize(iIdG, CShort(0))
        End Sub

        Private m_iWas As Short
        Public Property iWas As Short
            Get
                Return m_iWas
            End Get
            Set(value As Short)
                m_iWas = value
            End Set
        End Property

        Private m_iId() As Short
        ''' <summary>
        ''' Accepts only a nine-element array and copies it element by element into the array made
        ''' in the constructor. Keeping that array instance is what Clone relies on when it copies
        ''' by the source length.
        ''' </summary>
        Public Property iId() As Short()
            Get
                Return m_iId
            End Get
            Set(ByVal value() As Short)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' A mismatched length throws before anything is copied, so the stored nine values
                ' stay as they were.
                If m_iId.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iId, value.Length)
            End Set
        End Property

        Private m_iWasG As Short
        Public Property iWasG As Short
            Get
                Return m_iWasG
            End Get
            Set(value As Short)
                m_iWasG = value
            End Set
        End Property

        Private m_iIdG() As Short
        ''' <summary>
        ''' Same rule as iId: Nothing or any length other than nine is rejected, and a valid array
        ''' is copied into the existing storage.
        ''' </summary>
        Public Property iIdG() As Short()
            Get
                Return m_iIdG
            End Get
            Set(ByVal value() As Short)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_iIdG.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iIdG, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' A fresh instance brings its own two nine-element arrays. Array.Copy with the source
        ''' length fits only because both sides are nine long by construction and no setter can
        ''' change that. After the copy, edits to the clone's iId elements do not reach this record.
        ''' </summary>
        Public Function Clone() As TVerbinderGehrung Implements ISimpleCloneable(Of TVerbinderGehrung).Clone
            Dim result As New TVerbinderGehrung

            result.iWas = Me.iWas
            Array.Copy(Me.iId, result.iId, Me.iId.Length)
            result.iWasG = Me.iWasG
            Array.Copy(Me.iIdG, result.iIdG, Me.iIdG.Length)

            Return result
        End Function
    End Class

    ''' <summary>
    ''' Datensatz Verbinderliste (VBLISTE.DAT)
    ''' </summary>
    Public NotInheritable Class TVerbinderListe
        Implements ISimpleCloneable(Of TVerbinderListe)

        Public Sub New()
        End Sub

        Private m_eLaenge As Single
        Public Property eLaenge As Single
            Get
                Return m_eLaenge
            End Get
            Set(value As Single)
                m_eLaenge = value
            End Set
        End Property

        Private m_iStdPtr As Short
        Public Property iStdPtr As Short
            Get
                Return m_iStdPtr
            End Get
            Set(value As Short)
                m_iStdPtr = value
            End Set
        End Property

        Private m_iPtrVb As Short
        Public Property iPtrVb As Short
            Get
                Return m_iPtrVb
            End Get
            Set(value As Short)
                m_iPtrVb = value
            End Set
        End Property

        Private m_iIdxEckVb As Short
        Public Property iIdxEckVb As Short
            Get
                Return m_iIdxEckVb
            End Get
            Set(value As Short)
                m_iIdxEckVb = value
            End Set
        End Property

        Private m_yLage As Byte
        Public Property yLage As Byte
            Get
                Return m_yLage
            End Get
            Set(value As Byte)
                m_yLage = value
            End Set
        End Property

        Private m_bIstImSet As Boolean
        Public Property bIstImSet As Boolean
            Get
                Return m_bIstImSet
            End Get
            Set(value As Boolean)
                m_bIstImSet = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as String.Empty, and the setter rejects Nothing, so sOnline is never Nothing and
        ''' readers need no null check.
        ''' </summary>
        Private m_sOnline As String = String.Empty
        Public Property sOnline As String
            Get
                Return m_sOnline
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sOnline = value
            End Set
        End Property

        Public Function Clone() As TVerbinderListe Implements ISimpleCloneable(Of TVerbinderListe).Clone
            ' The String is shared by reference. .NET strings are immutable, so the two records
            ' still cannot affect each other through sOnline. The initializer runs the setter,
            ' which accepts the value because this record's sOnline is never Nothing.
            Return New TVerbinderListe With {
                .eLaenge = Me.eLaenge,
                .iStdPtr = Me.iStdPtr,
                .iPtrVb = Me.iPtrVb,
                .iIdxEckVb = Me.iIdxEckVb,
                .yLage = Me.yLage,
                .bIstImSet = Me.bIstImSet,
                .sOnline = Me.sOnline
            }
        End Function
    End Class

    ''' <summary>
    ''' Datensatz Verbinder Spritzklinkenausschnitt (VBSPAUS.DAT)
    ''' </summary>
    Public NotInheritable Class TVerbinderSprKlinkschnitt
        Implements ISimpleCloneable(Of TVerbinderSprKlinkschnitt)

        Public Sub New()
        End Sub

        Private m_lFixeLagen As Integer
        Public Property lFixeLagen As Integer
            Get
                Return m_lFixeLagen
            End Get
            Set(value As Integer)
                m_lFixeLagen = value
            End Set
        End Property

        Private m_lGesperrteLagen As Integer
        Public Property lGesperrteLagen As Integer
            Get
                Return m_lGesperrteLagen
            End Get
            Set(value As Integer)
                m_lGesperrteLagen = value
            End Set
        End Property

        Private m_iWas As Short
        Public Property iWas As Short
            Get
                Return m_iWas
            End Get
            Set(value As Short)
                m_iWas = value
            End Set
        End Property

        Private m_iIdx As Short
        Public Property iIdx As Short
            Get
                Return m_iIdx
            End Get
            Set(value As Short)
                m_iIdx = value
            End Set
        End Property

        Private m_iPtrBen As Short
        Public Property iPtrBen As Short
            Get
                Return m_iPtrBen
            End Get
            Set(value As Short)
                m_iPtrBen = value
            End Set
        End Property

        Private m_iAnkerNr As Short
        Public Property iAnkerNr As Short
            Get
                Return m_iAnkerNr
            End Get
            Set(value As Short)
                m_iAnkerNr = value
            End Set
        End Property

        Private m_bGesperrt As Boolean
        Public Property bGesperrt As Boolean
            Get
                Return m_bGesperrt
            End Get
            Set(value As Boolean)
                m_bGesperrt = value
            End Set
        End Property

        Public Function Clone() As TVerbinderSprKlinkschnitt Implements ISimpleCloneable(Of TVerbinderSprKlinkschnitt).Clone
            ' All seven values are Integer, Short or Boolean, so this copy shares no state with
            ' the original.
            Return New TVerbinderSprKlinkschnitt With {
                .lFixeLagen = Me.lFixeLagen,
                .lGesperrteLagen = Me.lGesperrteLagen,
                .iWas = Me.iWas,
                .iIdx = Me.iIdx,
                .iPtrBen = Me.iPtrBen,
                .iAnkerNr = Me.iAnkerNr,
                .bGesperrt = Me.bGesperrt
            }
        End Function
    End Class

    ''' <summary>
    ''' Datensatz Verbinderzeiger (VBZEIG.DAT)
    ''' </summary>
    Public NotInheritable Class TVerbinderZeiger
        Implements ISimpleCloneable(Of TVerbinderZeiger)

        Public Sub New()
            ' Upper bound 8 gives nine Short elements, which the runtime zero-fills before
            ' Initialize receives the array through the getter.
            ReDim m_iId(8)
            Initialize(iId, CShort(0))
        End Sub

        Private m_iWas As Short
        Public Property iWas As Short
            Get
                Return m_iWas
            End Get
            Set(value As Short)
                m_iWas = value
            End Set
        End Property

        Private m_iId() As Short
        ''' <summary>
        ''' Requires exactly nine elements. For example, assigning a ten-element array throws
        ''' ArgumentOutOfRangeException and leaves the current values in place.
        ''' </summary>
        Public Property iId() As Short()
            Get
                Return m_iId
            End Get
            Set(ByVal value() As Short)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_iId.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iId, value.Length)
            End Set
        End Property

        Private m_iPtrVb As Short
        Public Property iPtrVb As Short
            Get
                Return m_iPtrVb
            End Get
            Set(value As Short)
                m_iPtrVb = value
            End Set
        End Property

        Private m_iVbAnz As Short
        Public Property iVbAnz As Short
            Get
                Return m_iVbAnz
            End Get
            Set(value As Short)
                m_iVbAnz = value
            End Set
        End Property

        Private m_iVbPtr As Short
        Public Property iVbPtr As Short
            Get
                Return m_iVbPtr
            End Get
            Set(value As Short)
                m_iVbPtr = value
            End Set
        End Property

        Public Function Clone() As TVerbinderZeiger Implements ISimpleCloneable(Of TVerbinderZeiger).Clone
            ' The result's constructor already made its nine-element iId. The fixed length on both
            ' sides is what makes this record's iId.Length a valid copy count.
            Dim result As New TVerbinderZeiger

            result.iWas = Me.iWas
            Array.Copy(Me.iId, result.iId, Me.iId.Length)
            result.iPtrVb = Me.iPtrVb
            result.iVbAnz = Me.iVbAnz
            result.iVbPtr = Me.iVbPtr

            Return result
        End Function
    End Class

    ''' <summary>
    ''' Datensatz Verbinder zum Profil (VBZUP.DAT)
    ''' </summary>
    Public NotInheritable Class TVerbinderZumProfil
        Implements ISimpleCloneable(Of TVerbinderZumProfil)

        Public Sub New()
        End Sub

        Private m_bBelegt As Boolean
        Public Property bBelegt As Boolean
            Get
                Return m_bBelegt
            End Get
            Set(value As Boolean)
                m_bBelegt = value
            End Set
        End Property

        Private m_iStdPtr As Short
        Public Property iStdPtr As Short
            Get
                Return m_iStdPtr
            End Get
            Set(value As Short)
                m_iStdPtr = value
            End Set
        End Property

        Private m_elaengeWinkel As Single
        Public Property elaengeWinkel As Single
            Get
                Return m_elaengeWinkel
            End Get
            Set(value As Single)
                m_elaengeWinkel = value
            End Set
        End Property

        Private m_eWinkel As Single
        Public Property eWinkel As Single
            Get
                Return m_eWinkel
            End Get
            Set(value As Single)
                m_eWinkel = value
            End Set
        End Property

        Private m_yLage As Byte
        Public Property yLage As Byte
            Get
                Return m_yLage
            End Get
            Set(value As Byte)
                m_yLage = value
            End Set
        End Property

        ''' <summary>
        ''' Same rule as sOnline in TVerbinderListe: it starts empty, and the setter rejects
        ''' Nothing, so the value is never Nothing.
        ''' </summary>
        Private m_sOnlineEckVb As String = String.Empty
        Public Property sOnlineEckVb As String
            Get
                Return m_sOnlineEckVb
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sOnlineEckVb = value
            End Set
        End Property

        Public Function Clone() As TVerbinderZumProfil Implements ISimpleCloneable(Of TVerbinderZumProfil).Clone
            ' The Single, Short, Byte and Boolean values copy by value, and the immutable String
            ' is shared by reference, so the records stay independent.
            Return New TVerbinderZumProfil With {
                .bBelegt = Me.bBelegt,
                .iStdPtr = Me.iStdPtr,
                .elaengeWinkel = Me.elaengeWinkel,
                .eWinkel = Me.eWinkel,
                .yLage = Me.yLage,
                .sOnlineEckVb = Me.sOnlineEckVb
            }
        End Function
    End Class

    ''' <summary>
    ''' Datensatz Verbinder zum Profilindex (VBZUPIN.DAT)
    ''' </summary>
    Public NotInheritable Class TVerbinderZumProfilIndex
        Implements ISimpleCloneable(Of TVerbinderZumProfilIndex)

        Public Sub New()
            ' Upper bound 8 gives nine Short elements, allocated before Initialize and before any
            ' iId setter call, since the setter needs an existing array to compare lengths with.
            ReDim m_iId(8)
            Initialize(iId, CShort(0))
        End Sub

        Private m_bBelegt As Boolean
        Public Property bBelegt As Boolean
            Get
                Return m_bBelegt
            End Get
            Set(value As Boolean)
                m_bBelegt = value
            End Set
        End Property

        Private m_bZugeordnet As Boolean
        Public Property bZugeordnet As Boolean
            Get
                Return m_bZugeordnet
            End Get
            Set(value As Boolean)
                m_bZugeordnet = value
            End Set
        End Property

        Private m_iWas As Short
        Public Property iWas As Short
            Get
                Return m_iWas
            End Get
            Set(value As Short)
                m_iWas = value
            End Set
        End Property

        Private m_iId() As Short
        ''' <summary>
        ''' Only a nine-element array is accepted, and its values are copied into the existing
        ''' array, which is never replaced.
        ''' </summary>
        Public Property iId() As Short()
            Get
                Return m_iId
            End Get
            Set(ByVal value() As Short)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_iId.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iId, value.Length)
            End Set
        End Property

        Private m_iIdx As Short
        Public Property iIdx As Short
            Get
                Return m_iIdx
            End Get
            Set(value As Short)
                m_iIdx = value
            End Set
        End Property

        Private m_iZptr As Short
        Public Property iZptr As Short
            Get
                Return m_iZptr
            End Get
            Set(value As Short)
                m_iZptr = value
            End Set
        End Property

        Private m_iWptr As Short
        Public Property iWptr As Short
            Get
                Return m_iWptr
            End Get
            Set(value As Short)
                m_iWptr = value
            End Set
        End Property

        Public Function Clone() As TVerbinderZumProfilIndex Implements ISimpleCloneable(Of TVerbinderZumProfilIndex).Clone
            ' Scalars are copied through the setters. iId is copied into the result's own
            ' nine-element array, so the two records never share that array.
            Dim result As New TVerbinderZumProfilIndex
            result.bBelegt = Me.bBelegt
            result.bZugeordnet = Me.bZugeordnet
            result.iWas = Me.iWas
            Array.Copy(Me.iId, result.iId, Me.iId.Length)
            result.iIdx = Me.iIdx
            result.iZptr = Me.iZptr
            result.iWptr = Me.iWptr
            Return result
        End Function
    End Class

    ''' <summary>
    ''' Datensatz Verglasung (VERGLASU.DAT)
    ''' </summary>
    Public NotInheritable Class TVerglasung
        Implements ISimpleCloneable(Of TVerglasung)

        Public Sub New()
        End Sub

        Private m_bGlashalteUmlaufend As Boolean
        Public Property bGlashalteUmlaufend As Boolean
            Get
                Return m_bGlashalteUmlaufend
            End Get
            Set(value As Boolean)
                m_bGlashalteUmlaufend = value
            End Set
        End Property

        Private m_sMatArt As Char
        Public Property sMatArt As Char
            Get
                Return m_sMatArt
            End Get
            Set(value As Char)
                m_sMatArt = value
            End Set
        End Property

        ''' <summary>
        ''' A FixedString created with length 11. The setter below reads this length each time it
        ''' builds a replacement.
        ''' </summary>
        Private m_sProfNr As New Telbetra.Construction.Text.FixedString(11)
        ''' <summary>
        ''' The setter does not store the caller's FixedString. It constructs a new FixedString from
        ''' m_sProfNr.Length and value, so the length stays 11 whatever is assigned.
        ''' </summary>
        Public Property sProfNr As Telbetra.Construction.Text.FixedString
            Get
                Return m_sProfNr
            End Get
            Set(value As Telbetra.Construction.Text.FixedString)
                ' Checked before m_sProfNr.Length is read, so Nothing fails with
                ' ArgumentNullException and the current value is kept.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sProfNr = New Telbetra.Construction.Text.FixedString(m_sProfNr.Length, value)
            End Set
        End Property

        Public Function Clone() As TVerglasung Implements ISimpleCloneable(Of TVerglasung).Clone
            ' sProfNr.Clone() gives a separate FixedString, and the setter then wraps it in
            ' another instance of length 11, so the result never holds this record's FixedString
            ' object.
            Return New TVerglasung With {
                .bGlashalteUmlaufend = Me.bGlashalteUmlaufend,
                .sMatArt = Me.sMatArt,
                .sProfNr = Me.sProfNr.Clone()
            }
        End Function
    End Class

    ''' <summary>
    ''' Datensatz Verglasung nach Dicke (VERGLTAB.DAT)
    ''' </summary>
    Public NotInheritable Class TVerglasungProDicke
        Implements ISimpleCloneable(Of TVerglasungProDicke)

        Public Sub New()
            ' Upper bound 2 gives three elements in each of the four Short arrays. All four are
            ' allocated before Initialize and before any setter, since each setter compares
            ' against its existing array's length.
            ReDim m_iPtrGlasl(2)
            ReDim m_iPtrVorlege(2)
            ReDim m_iPtrVersieg(2)
            ReDim m_iPtrDicht(2)
            Initialize(iPtrGlasl, CShort(0))
            Initialize(iPtrVorlege, CShort(0))
            Initialize(iPtrVersieg, CShort(0))
            Initialize(iPtrDicht, CShort(0))
        End Sub

        Private m_iPtrVgltab As Short
        Public Property iPtrVgltab As Short
            Get
                Return m_iPtrVgltab
            End Get
            Set(value As Short)
                m_iPtrVgltab = value
            End Set
        End Property

        Private m_eDicke As Single
        Public Property eDicke As Single
            Get
                Return m_eDicke
            End Get
            Set(value As Single)
                m_eDicke = value
            End Set
        End Property

        Private m_eFalzTiefe As Single
        Public Property eFalzTiefe As Single
            Get
                Return m_eFalzTiefe
            End Get
            Set(value As Single)
                m_eFalzTiefe = value
            End Set
        End Property

        Private m_iPtrGlasl() As Short
        ''' <summary>
        ''' Requires three elements. For example, assigning {1, 2, 3} overwrites indices 0 to 2,
        ''' while a two- or four-element array throws ArgumentOutOfRangeException and leaves the
        ''' stored values unchanged.
        ''' </summary>
        Public Property iPtrGlasl As Short()
            Get
                Return m_iPtrGlasl
            End Get
            Set(value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_iPtrGlasl.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iPtrGlasl, value.Length)
            End Set
        End Property

        Private m_iPtrVorlege() As Short
        ''' <summary>
        ''' Same three-element copy-in rule as iPtrGlasl; the array made in the constructor is kept.
        ''' </summary>
        Public Property iPtrVorlege As Short()
            Get
                Return m_iPtrVorlege
            End Get
            Set(value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_iPtrVorlege.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iPtrVorlege, value.Length)
            End Set
        End Property

        Private m_iPtrVersieg() As Short
        ''' <summary>
        ''' Same three-element copy-in rule; Nothing or any other length throws before anything is
        ''' copied.
        ''' </summary>
        Public Property iPtrVersieg As Short()
            Get
                Return m_iPtrVersieg
            End Get
            Set(value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_iPtrVersieg.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iPtrVersieg, value.Length)
            End Set
        End Property

        Private m_iPtrDicht() As Short
        ''' <summary>
        ''' Same three-element copy-in rule as the other three arrays in this class.
        ''' </summary>
        Public Property iPtrDicht As Short()
            Get
                Return m_iPtrDicht
            End Get
            Set(value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_iPtrDicht.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iPtrDicht, value.Length)
            End Set
        End Property


        Public Function Clone() As TVerglasungProDicke Implements ISimpleCloneable(Of TVerglasungProDicke).Clone
            ' Each of the four arrays is copied by its own length into the result's matching
            ' three-element array, which the result's constructor created, so no array is shared
            ' between the records.
            Dim result As New TVerglasungProDicke

            result.iPtrVgltab = Me.iPtrVgltab
            result.eDicke = Me.eDicke
            result.eFalzTiefe = Me.eFalzTiefe
            Array.Copy(Me.iPtrGlasl, result.iPtrGlasl, Me.iPtrGlasl.Length)
            Array.Copy(Me.iPtrVorlege, result.iPtrVorlege, Me.iPtrVorlege.Length)
            Array.Copy(Me.iPtrVersieg, result.iPtrVersieg, Me.iPtrVersieg.Length)
            Array.Copy(Me.iPtrDicht, result.iPtrDicht, Me.iPtrDicht.Length)

            Return result
        End Function
    End Class

    ''' <summary>
    ''' Datensatz Versiegelung (VERSIEG.DAT)
    ''' </summary>
    Public NotInheritable Class TVersiegelung
        Implements ISimpleCloneable(Of TVersiegelung)
        Implements ITransformable

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Field initializers for sProfNr (length 11) and sBez (length 30) run before this body, so
        ''' Deserialize works on FixedStrings that already have their lengths.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub

        ''' <summary>
        ''' Length 11, kept by the setter the same way as sProfNr in TVerglasung.
        ''' </summary>
        Private m_sProfNr As New Telbetra.Construction.Text.FixedString(11)
        Public Property sProfNr As Telbetra.Construction.Text.FixedString
            Get
                Return m_sProfNr
            End Get
            Set(value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sProfNr = New Telbetra.Construction.Text.FixedString(m_sProfNr.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Length 30. The setter builds each replacement from m_sBez.Length, so assigned values
        ''' always become a 30-length FixedString instance.
        ''' </summary>
        Private m_sBez As New Telbetra.Construction.Text.FixedString(30)
        Public Property sBez As Telbetra.Construction.Text.FixedString
            Get
                Return m_sBez
            End Get
            Set(value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBez = New Telbetra.Construction.Text.FixedString(m_sBez.Length, value)
            End Set
        End Property

        Private m_eLfm As Single
        Public Property eLfm As Single
            Get
                Return m_eLfm
            End Get
            Set(value As Single)
                m_eLfm = value
            End Set
        End Property

        Private Const s_Version As Integer = 1
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property
        ''' <summary>
        ''' Reads sProfNr, then sBez, then eLfm. The two FixedStrings use the non-generic
        ''' Utility.Deserialize overload and the Single uses the generic one. This order must match
        ''' Serialize and SizeOf.
        ''' </summary>
        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, sProfNr)
                Utility.Deserialize(stream, sBez)
                Utility.Deserialize(Of Single)(stream, eLfm)
            Finally
                ' Close runs in Finally whether or not a read throws; a failure still reaches the
                ' caller.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Clone() As TVersiegelung Implements ISimpleCloneable(Of TVersiegelung).Clone
            ' Both FixedStrings are cloned and then rewrapped by their setters at lengths 11 and
            ' 30, and eLfm copies by value, so the new record holds no object of this one.
            Return New TVersiegelung With {
                .sProfNr = Me.sProfNr.Clone(),
                .sBez = Me.sBez.Clone(),
                .eLfm = Me.eLfm
            }
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Sums Utility.SizeOf for sProfNr, sBez and eLfm. Serialize sizes its stream with this
            ' total, so it must list the same three fields.
            Return 0 + Utility.SizeOf(sProfNr) + Utility.SizeOf(sBez) + Utility.SizeOf(Of Single)(eLfm)
        End Function
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Writes sProfNr, sBez and eLfm in the order Deserialize reads them, into a stream
            ' pre-sized by SizeOf.
            Dim stream As New ArchiveStream(SizeOf())
            Dim retVal() As Byte = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(sProfNr))
                stream.WriteBytes(Utility.Serialize(sBez))
                stream.WriteBytes(Utility.Serialize(Of Single)(eLfm))
                ' The contents are taken before Finally closes the stream, and a failed write
                ' leaves the method through the exception, not through Return.
                retVal = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return retVal
        End Function
    End Class

    ''' <summary>
    ''' Datensatz Verstärkungsprofil (VERSTPRO.DAT)
    ''' </summary>
    Public NotInheritable Class TverstaerkungProfil
        Implements ISimpleCloneable(Of TverstaerkungProfil)

        Public Sub New()
            ' Upper bound 7 gives eight elements, one fewer than the nine used for iId in the
            ' other classes here. The iId setter therefore accepts only eight-element arrays in
            ' this class.
            ReDim m_iId(7)
            Initialize(iId, CShort(0))
        End Sub

        Private m_iWas As Short
        Public Property iWas As Short
            Get
                Return m_iWas
            End Get
            Set(value As Short)
                m_iWas = value
            End Set
        End Property

        Private m_iId() As Short
        ''' <summary>
        ''' Requires exactly eight elements and copies them into the array from the constructor,
        ''' which is never replaced.
        ''' </summary>
        Public Property iId() As Short()
            Get
                Return m_iId
            End Get
            Set(ByVal value() As Short)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_iId.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iId, value.Length)
            End Set
        End Property

        Private m_iAufbauNr As Short
        Public Property iAufbauNr As Short
            Get
                Return m_iAufbauNr
            End Get
            Set(value As Short)
                m_iAufbauNr = value
            End Set
        End Property

        Private m_sWebVon As Char
        Public Property sWebVon As Char
            Get
                Return m_sWebVon
            End Get
            Set(value As Char)
                m_sWebVon = value
            End Set
        End Property

        Private m_sWebBis As Char
        Public Property sWebBis As Char
            Get
                Return m_sWebBis
            End Get
            Set(value As Char)
                m_sWebBis = value
            End Set
        End Property

        Private m_sSebVon As Char
        Public Property sSebVon As Char
            Get
                Return m_sSebVon
            End Get
            Set(value As Char)
                m_sSebVon = value
            End Set
        End Property

        Private m_sSebBis As Char
        Public Property sSebBis As Char
            Get
                Return m_sSebBis
            End Get
            Set(value As Char)
                m_sSebBis = value
            End Set
        End Property

        Public Function Clone() As TverstaerkungProfil Implements ISimpleCloneable(Of TverstaerkungProfil).Clone
            ' iId is copied into the result's own eight-element array. The Short and the four Char
            ' values copy by value, so the two records share nothing.
            Dim result As New TverstaerkungProfil

            result.iWas = Me.iWas
            Array.Copy(Me.iId, result.iId, Me.iId.Length)
            result.iAufbauNr = Me.iAufbauNr
            result.sWebVon = Me.sWebVon
            result.sWebBis = Me.sWebBis
            result.sSebVon = Me.sSebVon
            result.sSebBis = Me.sSebBis

            Return result
        End Function
    End Class

#End Region

End Namespace
