' Defines plain data records of Single, Short, Char, Integer and Boolean values that can be
' duplicated with Clone. Five of them (GesamtMkFalz, GesamtMkTeil, GesamtMkEbene, GesamtMk and
' gerade) can also be turned into byte arrays and back through ITransformable. Those five share
' one pattern: SizeOf adds up Utility.SizeOf for every field. Serialize allocates an ArchiveStream
' of that size and appends each field's bytes in a fixed order, and Deserialize reads the fields
' back from an ArchiveStream over the input in the same order. That field order is the byte
' layout, so the three methods must always be changed together. The Gebilde classes only implement
' Clone, and their array properties keep fixed lengths because the setters copy into the existing
' arrays.
Imports Telbetra.Framework.IO
Imports Telbetra.Framework.IO.Extensions

Namespace Types

    ''' <summary>
    ''' Holds three Single values whose byte form is eKoordL, then eKoordR, then eFalz.
    ''' </summary>
    Public NotInheritable Class GesamtMkFalz
        Implements ISimpleCloneable(Of GesamtMkFalz)
        Implements ITransformable

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Fills a new instance from bytes produced by Serialize; the input must follow the same
        ''' field order, or values land in the wrong properties.
        ''' </summary>
        Public Sub New(transformation() As Byte)
            Deserialize(transformation)
        End Sub

#Region "Interface ISimpleCloneable(Of GesamtMkFalz)"

        ''' <summary>
        ''' All three properties are value types, so assigning them gives a copy that shares nothing
        ''' with this instance.
        ''' </summary>
        Public Function Clone() As GesamtMkFalz Implements ISimpleCloneable(Of GesamtMkFalz).Clone
            Return New GesamtMkFalz() With { _
                .eKoordL = eKoordL, _
                .eKoordR = eKoordR, _
                .eFalz = eFalz _
            }
        End Function

#End Region

#Region "Interface ITransformable"

        ''' <summary>
        ''' Serialize and Deserialize neither write nor read this number, so the byte layout itself
        ''' carries no version marker.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Overwrites the current property values with the values read from the input, in the same
        ''' order that Serialize writes them.
        ''' </summary>
        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, eKoordL)
                Utility.Deserialize(stream, eKoordR)
                Utility.Deserialize(stream, eFalz)
            Finally
                ' Runs even when a read throws, so the stream is released before the exception
                ' reaches the caller.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Serialize uses this total to size its stream, so each field written there needs a
        ''' matching term here.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 _
                + Utility.SizeOf(Me.eKoordL) _
                + Utility.SizeOf(Me.eKoordR) _
                + Utility.SizeOf(Me.eFalz)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Preallocates the stream with the byte count from SizeOf before any field is written.
            Dim stream As New ArchiveStream(SizeOf())
            Dim transformation As Byte() = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(eKoordL))
                stream.WriteBytes(Utility.Serialize(eKoordR))
                stream.WriteBytes(Utility.Serialize(eFalz))
                ' Taken inside the Try so the bytes are captured before the Finally block closes
                ' the stream.
                transformation = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            ' If a write throws, the exception leaves the method and no array is returned.
            Return transformation
        End Function

#End Region

        Public Property eKoordL As Single
        Public Property eKoordR As Single
        Public Property eFalz As Single
    End Class

    ''' <summary>
    ''' Holds twelve values: two Char, one Integer, five Single and four Short. They are serialized
    ''' in the order the properties are declared.
    ''' </summary>
    Public NotInheritable Class GesamtMkTeil
        Implements ISimpleCloneable(Of GesamtMkTeil)
        Implements ITransformable

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Bytes must come from Serialize on this class; the twelve fields are read back in
        ''' declaration order.
        ''' </summary>
        Public Sub New(transformation() As Byte)
            Deserialize(transformation)
        End Sub

#Region "Interface ISimpleCloneable(Of GesamtMkTeil)"

        Public Function Clone() As GesamtMkTeil Implements ISimpleCloneable(Of GesamtMkTeil).Clone
            Return New GesamtMkTeil() With { _
                .sKenn = sKenn, _
                .sBock = sBock, _
                .lLSPnr = lLSPnr, _
                .eAchse = eAchse, _
                .eBreite = eBreite, _
                .eKoordL = eKoordL, _
                .eKoordR = eKoordR, _
                .iAnzFalzL = iAnzFalzL, _
                .iPtrFalzL = iPtrFalzL, _
                .iAnzFalzR = iAnzFalzR, _
                .iPtrFalzR = iPtrFalzR, _
                .eKoppl = eKoppl _
            }
        End Function

#End Region

#Region "Interface ITransformable"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Each read starts where the previous one ended, so moving one read shifts every later
        ''' field. For example, moving eKoppl before eAchse would put the bytes written for eAchse
        ''' into eKoppl.
        ''' </summary>
        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, sKenn)
                Utility.Deserialize(stream, sBock)
                Utility.Deserialize(stream, lLSPnr)
                Utility.Deserialize(stream, eAchse)
                Utility.Deserialize(stream, eBreite)
                Utility.Deserialize(stream, eKoordL)
                Utility.Deserialize(stream, eKoordR)
                Utility.Deserialize(stream, iAnzFalzL)
                Utility.Deserialize(stream, iPtrFalzL)
                Utility.Deserialize(stream, iAnzFalzR)
                Utility.Deserialize(stream, iPtrFalzR)
                Utility.Deserialize(stream, eKoppl)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' The twelve terms match the twelve writes in Serialize one for one; a missing term would
        ''' make the preallocated stream smaller than the data written.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 _
                + Utility.SizeOf(Me.sKenn) _
                + Utility.SizeOf(Me.sBock) _
                + Utility.SizeOf(Me.lLSPnr) _
                + Utility.SizeOf(Me.eAchse) _
                + Utility.SizeOf(Me.eBreite) _
                + Utility.SizeOf(Me.eKoordL) _
                + Utility.SizeOf(Me.eKoordR) _
                + Utility.SizeOf(Me.iAnzFalzL) _
                + Utility.SizeOf(Me.iPtrFalzL) _
                + Utility.SizeOf(Me.iAnzFalzR) _
                + Utility.SizeOf(Me.iPtrFalzR) _
                + Utility.SizeOf(Me.eKoppl)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The write order here is the layout Deserialize expects, from sKenn through eKoppl.
            Dim stream As New ArchiveStream(SizeOf())
            Dim transformation As Byte() = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(sKenn))
                stream.WriteBytes(Utility.Serialize(sBock))
                stream.WriteBytes(Utility.Serialize(lLSPnr))
                stream.WriteBytes(Utility.Serialize(eAchse))
                stream.WriteBytes(Utility.Serialize(eBreite))
                stream.WriteBytes(Utility.Serialize(eKoordL))
                stream.WriteBytes(Utility.Serialize(eKoordR))
                stream.WriteBytes(Utility.Serialize(iAnzFalzL))
                stream.WriteBytes(Utility.Serialize(iPtrFalzL))
                stream.WriteBytes(Utility.Serialize(iAnzFalzR))
                stream.WriteBytes(Utility.Serialize(iPtrFalzR))
                stream.WriteBytes(Utility.Serialize(eKoppl))
                transformation = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return transformation
        End Function

#End Region

        Public Property sKenn As Char
        Public Property sBock As Char
        Public Property lLSPnr As Integer
        Public Property eAchse As Single
        Public Property eBreite As Single
        Public Property eKoordL As Single
        Public Property eKoordR As Single
        Public Property iAnzFalzL As Short
        Public Property iPtrFalzL As Short
        Public Property iAnzFalzR As Short
        Public Property iPtrFalzR As Short
        Public Property eKoppl As Single
    End Class

    ''' <summary>
    ''' Holds two Single values, serialized as eKoordL then eKoordR.
    ''' </summary>
    Public NotInheritable Class GesamtMkEbene
        Implements ISimpleCloneable(Of GesamtMkEbene)
        Implements ITransformable

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(transformation() As Byte)
            Deserialize(transformation)
        End Sub

#Region "Interface ISimpleCloneable(Of GesamtMkEbene)"

        Public Function Clone() As GesamtMkEbene Implements ISimpleCloneable(Of GesamtMkEbene).Clone
            Return New GesamtMkEbene() With { _
                .eKoordL = eKoordL, _
                .eKoordR = eKoordR _
            }
        End Function

#End Region

#Region "Interface ITransformable"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, eKoordL)
                Utility.Deserialize(stream, eKoordR)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Two terms, one for each field written by Serialize.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 _
                + Utility.SizeOf(Me.eKoordL) _
                + Utility.SizeOf(Me.eKoordR)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New ArchiveStream(SizeOf())
            Dim transformation As Byte() = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(eKoordL))
                stream.WriteBytes(Utility.Serialize(eKoordR))
                transformation = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return transformation
        End Function

#End Region

        Public Property eKoordL As Single
        Public Property eKoordR As Single
    End Class

    ''' <summary>
    ''' Combines seven Short fields and one Char with a nested tKey. tKey is handled through
    ''' ITransformable, so its bytes come last, after sLage.
    ''' </summary>
    Public NotInheritable Class GesamtMk
        Implements ISimpleCloneable(Of GesamtMk)
        Implements ITransformable

        ''' <summary>
        ''' Field initializers run before any constructor body, so tKey already exists when the
        ''' byte-array constructor calls Deserialize.
        ''' </summary>
        Private m_tKey As New Byte17

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(transformation() As Byte)
            Deserialize(transformation)
        End Sub

#Region "Interface ISimpleCloneable(Of GesamtMk)"

        ''' <summary>
        ''' The eight scalar fields are value types copied directly; tKey goes through its own Clone
        ''' and then through the tKey setter, which rejects Nothing.
        ''' </summary>
        Public Function Clone() As GesamtMk Implements ISimpleCloneable(Of GesamtMk).Clone
            Return New GesamtMk() With { _
                .iDurchlauf = iDurchlauf, _
                .iElementNr = iElementNr, _
                .iFeldNr = iFeldNr, _
                .iVerbund = iVerbund, _
                .iGlasNr = iGlasNr, _
                .iSprrNr = iSprrNr, _
                .iLfdNr = iLfdNr, _
                .sLage = sLage, _
                .tKey = tKey.Clone() _
            }
        End Function

#End Region

#Region "Interface ITransformable"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the seven Short fields, then sLage, then tKey. The cast lets Utility process the
        ''' nested key through the same ITransformable contract as the outer record.
        ''' </summary>
        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, iDurchlauf)
                Utility.Deserialize(stream, iElementNr)
                Utility.Deserialize(stream, iFeldNr)
                Utility.Deserialize(stream, iVerbund)
                Utility.Deserialize(stream, iGlasNr)
                Utility.Deserialize(stream, iSprrNr)
                Utility.Deserialize(stream, iLfdNr)
                Utility.Deserialize(stream, sLage)
                Utility.Deserialize(stream, CType(tKey, ITransformable))
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' The final term counts tKey's own serialized size, keeping the preallocated length in
        ''' line with the nested bytes Serialize appends.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 _
                + Utility.SizeOf(Me.iDurchlauf) _
                + Utility.SizeOf(Me.iElementNr) _
                + Utility.SizeOf(Me.iFeldNr) _
                + Utility.SizeOf(Me.iVerbund) _
                + Utility.SizeOf(Me.iGlasNr) _
                + Utility.SizeOf(Me.iSprrNr) _
                + Utility.SizeOf(Me.iLfdNr) _
                + Utility.SizeOf(Me.sLage) _
                + Utility.SizeOf(CType(Me.tKey, ITransformable))
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New ArchiveStream(SizeOf())
            Dim transformation As Byte() = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(iDurchlauf))
                stream.WriteBytes(Utility.Serialize(iElementNr))
                stream.WriteBytes(Utility.Serialize(iFeldNr))
                stream.WriteBytes(Utility.Serialize(iVerbund))
                stream.WriteBytes(Utility.Serialize(iGlasNr))
                stream.WriteBytes(Utility.Serialize(iSprrNr))
                stream.WriteBytes(Utility.Serialize(iLfdNr))
                stream.WriteBytes(Utility.Serialize(sLage))
                ' The nested key's bytes are appended last; Deserialize reads it last as well.
                stream.WriteBytes(Utility.Serialize(CType(tKey, ITransformable)))
                transformation = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return transformation
        End Function

#End Region

        Public Property iDurchlauf As Short
        Public Property iElementNr As Short
        Public Property iFeldNr As Short
        Public Property iVerbund As Short
        Public Property iGlasNr As Short
        Public Property iSprrNr As Short
        Public Property iLfdNr As Short
        Public Property sLage As Char

        ''' <summary>
        ''' The setter rejects Nothing, and the backing field starts with an instance. This keeps
        ''' tKey non-null for SizeOf, Serialize and Clone.
        ''' </summary>
        Public Property tKey As Byte17
            Get
                Return m_tKey
            End Get
            Set(value As Byte17)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_tKey = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Record kept only in memory: four Short values, two Boolean flags and a String. It can be
    ''' copied with Clone but has no byte form.
    ''' </summary>
    Public NotInheritable Class GebildeLinienzug
        Implements ISimpleCloneable(Of GebildeLinienzug)

        ''' <summary>
        ''' Starts as an empty string, and the sTyp setter refuses Nothing, so the property never
        ''' returns Nothing.
        ''' </summary>
        Private m_sTyp As String = String.Empty

        Public Sub New()
            MyBase.New
        End Sub

#Region "Interface ISimpleCloneable(Of GebildeLinienzug)"

        ''' <summary>
        ''' .NET strings are immutable, so giving the clone the same sTyp reference still leaves the
        ''' two objects independent.
        ''' </summary>
        Public Function Clone() As GebildeLinienzug Implements ISimpleCloneable(Of GebildeLinienzug).Clone
            Return New GebildeLinienzug() With { _
                .iPtrBen = iPtrBen, _
                .iAnzVgl = iAnzVgl, _
                .iAnzAkt = iAnzAkt, _
                .iPtrAkt = iPtrAkt, _
                .bDurchgehend = bDurchgehend, _
                .bGeschlossen = bGeschlossen, _
                .sTyp = sTyp _
            }
        End Function

#End Region

        Public Property iPtrBen As Short
        Public Property iAnzVgl As Short
        Public Property iAnzAkt As Short
        Public Property iPtrAkt As Short
        Public Property bDurchgehend As Boolean
        Public Property bGeschlossen As Boolean

        Public Property sTyp As String
            Get
                Return m_sTyp
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sTyp = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Pairs a punkt instance with three Short values and a Boolean flag.
    ''' </summary>
    Public NotInheritable Class GebildePunkt
        Implements ISimpleCloneable(Of GebildePunkt)

        ''' <summary>
        ''' Allocated when the object is built and protected from Nothing by the setter, so Clone
        ''' always has an object to call tPunkt.Clone on.
        ''' </summary>
        Private m_tPunkt As New punkt

        Public Sub New()
            MyBase.New
        End Sub

#Region "Interface ISimpleCloneable(Of GebildePunkt)"

        Public Function Clone() As GebildePunkt Implements ISimpleCloneable(Of GebildePunkt).Clone
            ' tPunkt is duplicated through its own Clone; the other four fields are value types.
            Return New GebildePunkt() With { _
                .tPunkt = tPunkt.Clone(), _
                .iVbNr = iVbNr, _
                .iVbLage = iVbLage, _
                .iSchnNr = iSchnNr, _
                .bAusSchnitt = bAusSchnitt _
            }
        End Function

#End Region

        Public Property tPunkt As punkt
            Get
                Return m_tPunkt
            End Get
            Set(value As punkt)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_tPunkt = value
            End Set
        End Property

        Public Property iVbNr As Short
        Public Property iVbLage As Short
        Public Property iSchnNr As Short
        Public Property bAusSchnitt As Boolean
    End Class

    ''' <summary>
    ''' Holds four Single values, three Short values and a Boolean flag, all of them value types.
    ''' </summary>
    Public NotInheritable Class GebildeSchnitte
        Implements ISimpleCloneable(Of GebildeSchnitte)

        Public Sub New()
            MyBase.New
        End Sub

#Region "Interface ISimpleCloneable(Of GebildeSchnitte)"

        ''' <summary>
        ''' Because every field is a value type, this member-by-member copy gives a fully separate
        ''' instance.
        ''' </summary>
        Public Function Clone() As GebildeSchnitte Implements ISimpleCloneable(Of GebildeSchnitte).Clone
            Return New GebildeSchnitte() With { _
                .eSx = eSx, _
                .eSy = eSy, _
                .eAbst = eAbst, _
                .eWinkel = eWinkel, _
                .iVbNr = iVbNr, _
                .iLfdNr = iLfdNr, _
                .iLage = iLage, _
                .bLoesche = bLoesche _
            }
        End Function

#End Region

        Public Property eSx As Single
        Public Property eSy As Single
        Public Property eAbst As Single
        Public Property eWinkel As Single
        Public Property iVbNr As Short
        Public Property iLfdNr As Short
        Public Property iLage As Short
        Public Property bLoesche As Boolean
    End Class

    ''' <summary>
    ''' Keeps fixed-size arrays alongside scalar fields. The array lengths set here last for the
    ''' life of the object, because every array setter copies into the existing array instead of
    ''' replacing it.
    ''' </summary>
    Public NotInheritable Class GebildeTeilAktion
        Implements ISimpleCloneable(Of GebildeTeilAktion)

        ''' <summary>
        ''' In VB the upper bounds in array declarations are inclusive. So punkt(1, 1) is a 2-by-2
        ''' array with 4 elements, and Single(1) holds 2 elements; the setters require exactly these
        ''' element counts.
        ''' </summary>
        Private m_tLiRe As punkt(,) = New punkt(1, 1) {}
        Private m_eRadius As Single() = New Single(1) {}
        Private m_iVbSnr As Short(,) = New Short(1, 1) {}
        Private m_iVbLage As Short(,) = New Short(1, 1) {}
        Private m_bAusSchnitt As Boolean() = New Boolean(1) {}
        Private m_sKurs As String = String.Empty

        Public Sub New()
            MyBase.New
            ' Runs after the field initializers have created the arrays, so each call works on
            ' arrays of the declared sizes.
            Utility.Initialize(tLiRe)
            Utility.Initialize(eRadius, 0F)
            Utility.Initialize(iVbSnr, CShort(0))
            Utility.Initialize(iVbLage, CShort(0))
            Utility.Initialize(bAusSchnitt, False)
        End Sub

#Region "Interface ISimpleCloneable(Of GebildeTeilAktion)"

        ''' <summary>
        ''' The new instance's constructor has already allocated its arrays, so Array.Copy fills
        ''' them in place. For the 2-by-2 arrays it copies in row-major order, and Length 4 covers
        ''' every element.
        ''' </summary>
        Public Function Clone() As GebildeTeilAktion Implements ISimpleCloneable(Of GebildeTeilAktion).Clone
            Dim obj As New GebildeTeilAktion()
            Array.Copy(tLiRe, obj.tLiRe, tLiRe.Length)
            Array.Copy(eRadius, obj.eRadius, eRadius.Length)
            Array.Copy(iVbSnr, obj.iVbSnr, iVbSnr.Length)
            Array.Copy(iVbLage, obj.iVbLage, iVbLage.Length)
            obj.iPtrAkt = iPtrAkt
            obj.iEntartet = iEntartet
            obj.iSprNr = iSprNr
            Array.Copy(bAusSchnitt, obj.bAusSchnitt, bAusSchnitt.Length)
            obj.bGedreht = bGedreht
            obj.sKurs = sKurs
            Return obj
        End Function

#End Region

        ''' <summary>
        ''' The getter returns the internal array, so callers can change its elements in place; the
        ''' setter copies the incoming elements rather than keeping the reference. Only the total
        ''' length is checked: a value with 4 elements is copied, while a 2-by-3 array (6 elements)
        ''' raises ArgumentOutOfRangeException.
        ''' </summary>
        Public Property tLiRe As punkt(,)
            Get
                Return m_tLiRe
            End Get
            Set(value As punkt(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_tLiRe.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_tLiRe, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Accepts only a 2-element array such as New Single(1) {}; a 3-element array throws before
        ''' anything is copied.
        ''' </summary>
        Public Property eRadius As Single()
            Get
                Return m_eRadius
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eRadius.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eRadius, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Same copy-in rule as tLiRe: the value must hold 4 elements, and the existing 2-by-2
        ''' array stays the same object.
        ''' </summary>
        Public Property iVbSnr As Short(,)
            Get
                Return m_iVbSnr
            End Get
            Set(value As Short(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iVbSnr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iVbSnr, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Needs 4 elements; the values are copied into the existing array, so references obtained
        ''' earlier from the getter see the new values.
        ''' </summary>
        Public Property iVbLage As Short(,)
            Get
                Return m_iVbLage
            End Get
            Set(value As Short(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iVbLage.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iVbLage, value.Length)
            End Set
        End Property

        Public Property iPtrAkt As Short
        Public Property iEntartet As Short
        Public Property iSprNr As Short

        ''' <summary>
        ''' Needs 2 elements, matching the Boolean(1) allocation above.
        ''' </summary>
        Public Property bAusSchnitt As Boolean()
            Get
                Return m_bAusSchnitt
            End Get
            Set(value As Boolean())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_bAusSchnitt.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_bAusSchnitt, value.Length)
            End Set
        End Property

        Public Property bGedreht As Boolean

        ''' <summary>
        ''' Rejects Nothing, so sKurs is always a string, starting as empty.
        ''' </summary>
        Public Property sKurs As String
            Get
                Return m_sKurs
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sKurs = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Stores eight Short values and two three-element Short arrays; in the byte form the scalars
    ''' come first and the arrays last.
    ''' </summary>
    Public NotInheritable Class gerade
        Implements ISimpleCloneable(Of gerade)
        Implements ITransformable

        ''' <summary>
        ''' Short(2) covers indices 0 to 2, so each array has 3 elements. The length stays fixed
        ''' because the setters only copy into these arrays.
        ''' </summary>
        Private m_xschnitt As Short() = New Short(2) {}
        Private m_yschnitt As Short() = New Short(2) {}

        Public Sub New()
            MyBase.New()
            Utility.Initialize(xschnitt, CShort(0))
            Utility.Initialize(yschnitt, CShort(0))
        End Sub

        ''' <summary>
        ''' Skips the Utility.Initialize calls of the parameterless constructor, relying on the
        ''' field initializers to allocate both 3-element arrays before Deserialize runs.
        ''' </summary>
        Public Sub New(transformation() As Byte)
            Deserialize(transformation)
        End Sub

#Region "Interface ISimpleCloneable(Of gerade)"

        ''' <summary>
        ''' The clone's own arrays receive element copies, so later changes to one object's xschnitt
        ''' or yschnitt do not affect the other.
        ''' </summary>
        Public Function Clone() As gerade Implements ISimpleCloneable(Of gerade).Clone
            Dim obj As New gerade()
            obj.ax = ax
            obj.ay = ay
            obj.ex = ex
            obj.ey = ey
            obj.radius = radius
            obj.mpx = mpx
            obj.mpy = mpy
            obj.aufseite = aufseite
            Array.Copy(xschnitt, obj.xschnitt, xschnitt.Length)
            Array.Copy(yschnitt, obj.yschnitt, yschnitt.Length)
            Return obj
        End Function

#End Region

#Region "Interface ITransformable"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, ax)
                Utility.Deserialize(stream, ay)
                Utility.Deserialize(stream, ex)
                Utility.Deserialize(stream, ey)
                Utility.Deserialize(stream, radius)
                Utility.Deserialize(stream, mpx)
                Utility.Deserialize(stream, mpy)
                Utility.Deserialize(stream, aufseite)
                ' The arrays are read after the eight scalars, matching the order Serialize writes
                ' them.
                Utility.Deserialize(Of Short)(stream, xschnitt)
                Utility.Deserialize(Of Short)(stream, yschnitt)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' The array terms use the same Of Short form as Serialize, so the total includes the bytes
        ''' for both three-element arrays.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 _
                + Utility.SizeOf(Me.ax) _
                + Utility.SizeOf(Me.ay) _
                + Utility.SizeOf(Me.ex) _
                + Utility.SizeOf(Me.ey) _
                + Utility.SizeOf(Me.radius) _
                + Utility.SizeOf(Me.mpx) _
                + Utility.SizeOf(Me.mpy) _
                + Utility.SizeOf(Me.aufseite) _
                + Utility.SizeOf(Of Short)(Me.xschnitt) _
                + Utility.SizeOf(Of Short)(Me.yschnitt)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New ArchiveStream(SizeOf())
            Dim transformation As Byte() = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(ax))
                stream.WriteBytes(Utility.Serialize(ay))
                stream.WriteBytes(Utility.Serialize(ex))
                stream.WriteBytes(Utility.Serialize(ey))
                stream.WriteBytes(Utility.Serialize(radius))
                stream.WriteBytes(Utility.Serialize(mpx))
                stream.WriteBytes(Utility.Serialize(mpy))
                stream.WriteBytes(Utility.Serialize(aufseite))
                ' Array bytes follow the scalar fields; Deserialize expects xschnitt before
                ' yschnitt.
                stream.WriteBytes(Utility.Serialize(Of Short)(xschnitt))
                stream.WriteBytes(Utility.Serialize(Of Short)(yschnitt))
                transformation = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return transformation
        End Function

#End Region

        Public Property ax As Short
        Public Property ay As Short
        Public Property ex As Short
        Public Property ey As Short
        Public Property radius As Short
        Public Property mpx As Short
        Public Property mpy As Short
        Public Property aufseite As Short

        ''' <summary>
        ''' Requires exactly 3 elements. For example, New Short() {1, 2, 3} is copied into the
        ''' existing array, while a 2-element array raises ArgumentOutOfRangeException.
        ''' </summary>
        Public Property xschnitt As Short()
            Get
                Return m_xschnitt
            End Get
            Set(value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_xschnitt.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_xschnitt, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Same rule as xschnitt: only a 3-element value is accepted, and its elements are copied
        ''' into the existing array.
        ''' </summary>
        Public Property yschnitt As Short()
            Get
                Return m_yschnitt
            End Get
            Set(value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_yschnitt.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_yschnitt, value.Length)
            End Set
        End Property
    End Class
End Namespace
