' Holds one fixed-layout record and converts it to and from a byte array. The record has eleven
' scalar values followed by ten arrays. Deserialize, SizeOf and Serialize all visit the twenty-one
' members in the same sequence, and that sequence alone decides where each value sits in the
' bytes. Clone creates a fresh instance through the parameterless constructor, so the clone's
' arrays already have their declared lengths. It then copies scalars through Clone() or by direct
' assignment, and fills the arrays with Array.Copy or Utility.Clone. Array properties never swap
' their backing arrays, so every array keeps its declared length for the life of the record.
Imports Telbetra.Framework.Extensions
Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Interop
Imports Telbetra.Framework.Interop.Win32

Namespace Types

    Public NotInheritable Class UMbtrsandwich
        Implements ISimpleCloneable(Of UMbtrsandwich)
        Implements ITransformable

#Region " Constructors "

        ''' <summary>
        ''' All ten arrays are initialized here. The byte constructor below runs this too and relies on
        ''' Deserialize to fill them.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            'Initialize Arrays
            Utility.Initialize(Me.sFiller1)
            Utility.Initialize(Me.sArtikelNr)
            Utility.Initialize(Me.iDicke)
            Utility.Initialize(Me.sKorrekturh)
            Utility.Initialize(Me.sKorrekturb)
            Utility.Initialize(Me.iDeckBreite)
            Utility.Initialize(Me.sVerlauf)
            Utility.Initialize(Me.ePreis)
            Utility.Initialize(Me.sStueck)
            Utility.Initialize(Me.sFrei)
        End Sub
        ''' <summary>
        ''' The arrays reach Deserialize after Utility.Initialize in New(), which fills their
        ''' entries in place.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Me.New()
            ' By this point the field initializers and all ten Initialize calls have run. If
            ' Deserialize throws, the exception leaves the constructor and no instance is
            ' returned.
            Me.Deserialize(transformation)
        End Sub

#End Region

#Region " Properties "
        Public Property sKennung As Byte1
            Get
                Return Me.m_sKennung
            End Get
            Set(value As Byte1)
                ' This setter accepts Nothing, as do the sFuellkz and sSortkz setters. Most other
                ' scalar setters here refuse it.
                Me.m_sKennung = value
            End Set
        End Property
        Public Property iLaufNr As Byte2
            Get
                Return Me.m_iLaufNr
            End Get
            Set(value As Byte2)
                ' Like the other rejecting setters, this one leaves the field unchanged when it
                ' throws. The field therefore always holds an object, which Clone relies on when
                ' it calls Clone() on it.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_iLaufNr = value
            End Set
        End Property
        Public Property sKurzBez As Byte6
            Get
                Return Me.m_sKurzBez
            End Get
            Set(value As Byte6)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sKurzBez = value
            End Set
        End Property
        Public Property sBez As Byte30
            Get
                Return Me.m_sBez
            End Get
            Set(value As Byte30)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBez = value
            End Set
        End Property
        Public Property iRabstufe As Byte2
            Get
                Return Me.m_iRabstufe
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_iRabstufe = value
            End Set
        End Property
        Public Property sFolgeGlas As Byte6
            Get
                Return Me.m_sFolgeGlas
            End Get
            Set(value As Byte6)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sFolgeGlas = value
            End Set
        End Property
        Public Property iSkzNr As Byte2
            Get
                Return Me.m_iSkzNr
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_iSkzNr = value
            End Set
        End Property
        ''' <summary>
        ''' Accepts Nothing, like sKennung. Clone assigns it directly rather than through
        ''' Clone().
        ''' </summary>
        Public Property sFuellkz As Byte1
            Get
                Return Me.m_sFuellkz
            End Get
            Set(value As Byte1)
                Me.m_sFuellkz = value
            End Set
        End Property
        Public Property sSortkz As Byte1
            Get
                Return Me.m_sSortkz
            End Get
            Set(value As Byte1)
                Me.m_sSortkz = value
            End Set
        End Property
        Public Property eUgWert As Byte4
            Get
                Return Me.m_eUgWert
            End Get
            Set(value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_eUgWert = value
            End Set
        End Property
        Public Property ePsiWert As Byte4
            Get
                Return Me.m_ePsiWert
            End Get
            Set(value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_ePsiWert = value
            End Set
        End Property
        Public Property sFiller1 As Byte1()
            Get
                Return Me.m_sFiller1
            End Get
            Set(value As Byte1())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' m_sFiller1 has upper bound 5, so only arrays of exactly six entries are
                ' accepted. Any other length throws ArgumentOutOfRangeException and leaves the
                ' existing entries untouched.
                If Me.m_sFiller1.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sFiller1, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' As with every array property here, the getter exposes the backing array, so writing an
        ''' entry through it changes the record directly. The setter copies entry references into
        ''' that array.
        ''' </summary>
        Public Property sArtikelNr As Byte20()
            Get
                Return Me.m_sArtikelNr
            End Get
            Set(value As Byte20())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The arrays from sArtikelNr through sStueck each have upper bound 4, so this
                ' check admits only five-entry arrays. A four-entry or six-entry array throws.
                If Me.m_sArtikelNr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Array.Copy copies references, so afterwards the record and the caller's array
                ' hold the same Byte20 objects.
                Array.Copy(value, Me.m_sArtikelNr, value.Length)
            End Set
        End Property
        Public Property iDicke As Byte2()
            Get
                Return Me.m_iDicke
            End Get
            Set(value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If Me.m_iDicke.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_iDicke, value.Length)
            End Set
        End Property
        Public Property sKorrekturh As Byte5()
            Get
                Return Me.m_sKorrekturh
            End Get
            Set(value As Byte5())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If Me.m_sKorrekturh.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sKorrekturh, value.Length)
            End Set
        End Property
        Public Property sKorrekturb As Byte5()
            Get
                Return Me.m_sKorrekturb
            End Get
            Set(value As Byte5())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If Me.m_sKorrekturb.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sKorrekturb, value.Length)
            End Set
        End Property
        Public Property iDeckBreite As Byte2()
            Get
                Return Me.m_iDeckBreite
            End Get
            Set(value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If Me.m_iDeckBreite.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_iDeckBreite, value.Length)
            End Set
        End Property
        Public Property sVerlauf As Byte1()
            Get
                Return Me.m_sVerlauf
            End Get
            Set(value As Byte1())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If Me.m_sVerlauf.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sVerlauf, value.Length)
            End Set
        End Property
        Public Property ePreis As Byte4()
            Get
                Return Me.m_ePreis
            End Get
            Set(value As Byte4())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If Me.m_ePreis.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_ePreis, value.Length)
            End Set
        End Property
        Public Property sStueck As Byte2()
            Get
                Return Me.m_sStueck
            End Get
            Set(value As Byte2())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If Me.m_sStueck.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sStueck, value.Length)
            End Set
        End Property
        Public Property sFrei As Byte1()
            Get
                Return Me.m_sFrei
            End Get
            Set(value As Byte1())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' m_sFrei has upper bound 35, so only arrays of exactly thirty-six entries pass
                ' this check.
                If Me.m_sFrei.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sFrei, value.Length)
            End Set
        End Property

#End Region

#Region " Fields "
        Private m_sKennung As New Byte1
        Private m_iLaufNr As New Byte2
        Private m_sKurzBez As New Byte6
        Private m_sBez As New Byte30
        Private m_iRabstufe As New Byte2
        Private m_sFolgeGlas As New Byte6
        Private m_iSkzNr As New Byte2
        Private m_sFuellkz As New Byte1
        Private m_sSortkz As New Byte1
        Private m_eUgWert As New Byte4
        Private m_ePsiWert As New Byte4
        ''' <summary>
        ''' Upper bound 5 gives six entries, numbered 0 through 5.
        ''' </summary>
        Private m_sFiller1(5) As Byte1
        ''' <summary>
        ''' This array and the seven after it, through m_sStueck, are declared with upper bound 4,
        ''' so each holds five entries. Their setters enforce exactly that count.
        ''' </summary>
        Private m_sArtikelNr(4) As Byte20
        Private m_iDicke(4) As Byte2
        Private m_sKorrekturh(4) As Byte5
        Private m_sKorrekturb(4) As Byte5
        Private m_iDeckBreite(4) As Byte2
        Private m_sVerlauf(4) As Byte1
        Private m_ePreis(4) As Byte4
        Private m_sStueck(4) As Byte2
        ''' <summary>
        ''' Upper bound 35 gives thirty-six entries. This is the final member of the byte layout.
        ''' </summary>
        Private m_sFrei(35) As Byte1

        ''' <summary>
        ''' Returned only through Version. Neither Serialize nor Deserialize writes this value into
        ''' the byte layout or reads it from there.
        ''' </summary>
        Private Const s_Version As Int32 = 1
#End Region

#Region " ITransformable.Version "
        Public ReadOnly Property Version As Int32 Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property
#End Region

#Region " Methods "

#Region " ITransformable "
        ''' <summary>
        ''' Hands each member to Utility.Deserialize in the layout order shared with SizeOf and
        ''' Serialize, scalars first and arrays after. Finally flushes and closes the stream whether
        ''' or not a read throws, and the exception still reaches the caller.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, Me.sKennung)
                Utility.Deserialize(stream, Me.iLaufNr)
                Utility.Deserialize(stream, Me.sKurzBez)
                Utility.Deserialize(stream, Me.sBez)
                Utility.Deserialize(stream, Me.iRabstufe)
                Utility.Deserialize(stream, Me.sFolgeGlas)
                Utility.Deserialize(stream, Me.iSkzNr)
                Utility.Deserialize(stream, Me.sFuellkz)
                Utility.Deserialize(stream, Me.sSortkz)
                Utility.Deserialize(stream, Me.eUgWert)
                Utility.Deserialize(stream, Me.ePsiWert)
                ' The arrays are passed through their getters, which return the backing arrays
                ' themselves. Whatever Utility.Deserialize writes into their entries therefore
                ' lands in this record.
                Utility.Deserialize(stream, Me.sFiller1)
                Utility.Deserialize(stream, Me.sArtikelNr)
                Utility.Deserialize(stream, Me.iDicke)
                Utility.Deserialize(stream, Me.sKorrekturh)
                Utility.Deserialize(stream, Me.sKorrekturb)
                Utility.Deserialize(stream, Me.iDeckBreite)
                Utility.Deserialize(stream, Me.sVerlauf)
                Utility.Deserialize(stream, Me.ePreis)
                Utility.Deserialize(stream, Me.sStueck)
                Utility.Deserialize(stream, Me.sFrei)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub
#End Region

#Region " ISimpleCloneable "
        Public Function Clone() As UMbtrsandwich Implements ISimpleCloneable(Of UMbtrsandwich).Clone
            Dim _clone As New UMbtrsandwich
            ' Only sKennung gets a Nothing guard here. The scalars from iLaufNr through iSkzNr,
            ' plus eUgWert and ePsiWert, refuse Nothing in their setters and start as new
            ' instances, so each holds an object when Clone() is called on it.
            _clone.sKennung = If(Me.sKennung Is Nothing, Nothing, Me.sKennung.Clone())
            _clone.iLaufNr = Me.iLaufNr.Clone()
            _clone.sKurzBez = Me.sKurzBez.Clone()
            _clone.sBez = Me.sBez.Clone()
            _clone.iRabstufe = Me.iRabstufe.Clone()
            _clone.sFolgeGlas = Me.sFolgeGlas.Clone()
            _clone.iSkzNr = Me.iSkzNr.Clone()
            _clone.sFuellkz = Me.sFuellkz
            _clone.sSortkz = Me.sSortkz
            _clone.eUgWert = Me.eUgWert.Clone()
            _clone.ePsiWert = Me.ePsiWert.Clone()
            ' sFiller1 and sVerlauf are copied with Array.Copy, which copies entry references. The
            ' clone therefore shares those Byte1 objects with the original.
            Array.Copy(Me.sFiller1, _clone.sFiller1, Me.sFiller1.Length)
            ' The getters give Utility.Clone the clone's own backing arrays as targets.
            ' Utility.Clone fills the existing five-entry arrays but cannot replace them.
            Utility.Clone(Me.sArtikelNr, _clone.sArtikelNr)
            Utility.Clone(Me.iDicke, _clone.iDicke)
            Utility.Clone(Me.sKorrekturh, _clone.sKorrekturh)
            Utility.Clone(Me.sKorrekturb, _clone.sKorrekturb)
            Utility.Clone(Me.iDeckBreite, _clone.iDeckBreite)
            Array.Copy(Me.sVerlauf, _clone.sVerlauf, Me.sVerlauf.Length)
            Utility.Clone(Me.ePreis, _clone.ePreis)
            Utility.Clone(Me.sStueck, _clone.sStueck)
            ' sFrei is also a Byte1 array, but unlike sFiller1 and sVerlauf it goes through
            ' Utility.Clone rather than Array.Copy.
            Utility.Clone(Me.sFrei, _clone.sFrei)
            Return _clone
        End Function
#End Region

#Region " ITransformable Serialization "

        ''' <summary>
        ''' Adds one Utility.SizeOf term per member, in the exact order Serialize writes them.
        ''' Serialize passes this total to the ArchiveStream constructor. A member added to any one
        ''' of SizeOf, Serialize or Deserialize must be added to the other two in the same position.
        ''' </summary>
        Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
            Dim size As Int32 = 0
            size += Utility.SizeOf(Me.sKennung)
            size += Utility.SizeOf(Me.iLaufNr)
            size += Utility.SizeOf(Me.sKurzBez)
            size += Utility.SizeOf(Me.sBez)
            size += Utility.SizeOf(Me.iRabstufe)
            size += Utility.SizeOf(Me.sFolgeGlas)
            size += Utility.SizeOf(Me.iSkzNr)
            size += Utility.SizeOf(Me.sFuellkz)
            size += Utility.SizeOf(Me.sSortkz)
            size += Utility.SizeOf(Me.eUgWert)
            size += Utility.SizeOf(Me.ePsiWert)
            size += Utility.SizeOf(Me.sFiller1)
            size += Utility.SizeOf(Me.sArtikelNr)
            size += Utility.SizeOf(Me.iDicke)
            size += Utility.SizeOf(Me.sKorrekturh)
            size += Utility.SizeOf(Me.sKorrekturb)
            size += Utility.SizeOf(Me.iDeckBreite)
            size += Utility.SizeOf(Me.sVerlauf)
            size += Utility.SizeOf(Me.ePreis)
            size += Utility.SizeOf(Me.sStueck)
            size += Utility.SizeOf(Me.sFrei)
            Return size
        End Function
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New ArchiveStream(Me.SizeOf)
            Dim value As Byte() = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(Me.sKennung))
                stream.WriteBytes(Utility.Serialize(Me.iLaufNr))
                stream.WriteBytes(Utility.Serialize(Me.sKurzBez))
                stream.WriteBytes(Utility.Serialize(Me.sBez))
                stream.WriteBytes(Utility.Serialize(Me.iRabstufe))
                stream.WriteBytes(Utility.Serialize(Me.sFolgeGlas))
                stream.WriteBytes(Utility.Serialize(Me.iSkzNr))
                stream.WriteBytes(Utility.Serialize(Me.sFuellkz))
                stream.WriteBytes(Utility.Serialize(Me.sSortkz))
                stream.WriteBytes(Utility.Serialize(Me.eUgWert))
                stream.WriteBytes(Utility.Serialize(Me.ePsiWert))
                stream.WriteBytes(Utility.Serialize(Me.sFiller1))
                stream.WriteBytes(Utility.Serialize(Me.sArtikelNr))
                stream.WriteBytes(Utility.Serialize(Me.iDicke))
                stream.WriteBytes(Utility.Serialize(Me.sKorrekturh))
                stream.WriteBytes(Utility.Serialize(Me.sKorrekturb))
                stream.WriteBytes(Utility.Serialize(Me.iDeckBreite))
                stream.WriteBytes(Utility.Serialize(Me.sVerlauf))
                stream.WriteBytes(Utility.Serialize(Me.ePreis))
                stream.WriteBytes(Utility.Serialize(Me.sStueck))
                stream.WriteBytes(Utility.Serialize(Me.sFrei))
                ' ToArray runs inside Try, so the bytes are taken before Finally closes the
                ' stream. If any of the twenty-one writes throws, the exception propagates and the
                ' Nothing in value is never returned.
                value = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return value
        End Function
#End Region

#End Region

    End Class

End Namespace
