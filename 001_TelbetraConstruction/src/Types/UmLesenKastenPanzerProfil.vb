' Holds one record of sixteen fields and converts it to and from a byte array through
' ITransformable. SizeOf, Serialize and Deserialize all visit the fields in declaration order, so
' that order is the byte layout. Serialize creates its stream with the total from SizeOf and
' appends each field's bytes; Deserialize reads them back in the same sequence from the buffer it
' is given. The byte-array constructor chains to the parameterless one, which prepares the
' reserved array, and then deserializes. Clone builds a new instance and fills it through the
' property setters.
Option Explicit On
Option Strict On

Imports System
Imports System.IO
Imports Telbetra.Framework
Imports Telbetra.Framework.Interop
Imports Telbetra.Framework.IO

Namespace Types
''' <summary>
''' Typ UmLesenKastenPanzerProfil
''' </summary>
Public NotInheritable Class UmLesenKastenPanzerProfil
    Implements ISimpleCloneable(Of UmLesenKastenPanzerProfil)
    Implements ITransformable

#Region " Fields "

    ''' <summary>
    ''' Each field starts as its own fresh instance, so a new record holds no Nothing in these
    ''' slots, and the null-checking setters below keep it that way.
    ''' </summary>
    Private m_sSchluessel As Byte24 = New Byte24
    Private m_sBez As Byte30 = New Byte30
    Private m_sLieferant As Byte15 = New Byte15
    Private m_sSkizzeBereich As Byte2S = New Byte2S
    Private m_sSkizze As Byte8S = New Byte8S
    Private m_sEinheit As Byte4S = New Byte4S
    Private m_sKzEinheit As Byte2S = New Byte2S
    Private m_sFarbKz As Byte2S = New Byte2S
    Private m_sBreite As Byte5 = New Byte5
    Private m_sDicke As Byte5 = New Byte5
    Private m_sDeckBreite As Byte5 = New Byte5
    Private m_sMechAbw As Byte5 = New Byte5
    Private m_sTechAbw As Byte5 = New Byte5
    Private m_sKgLfm As Byte7 = New Byte7
    Private m_sSchnittMenge As Byte5 = New Byte5
    ''' <summary>
    ''' Upper bound 7 gives eight elements; the declaration only sizes the array, so every element
    ''' is Nothing until the constructor calls Utility.Initialize.
    ''' </summary>
    Private m_sFrei(7) As Byte1

    ''' <summary>
    ''' Version reports this value, but Deserialize neither reads nor compares it, so no incoming
    ''' buffer is checked against it here.
    ''' </summary>
    Private Const s_Version As Int32 = 1

#End Region

#Region " Constructors "

    ''' <summary>
    ''' This must run before SizeOf, Serialize or Deserialize, because each of them hands the
    ''' m_sFrei array to Utility.
    ''' </summary>
    Public Sub New()
        ' initialize fixed length array fields
        Utility.Initialize(sFrei)
    End Sub ' New

    Public Sub New(ByVal transformation As Byte())
        ' Me.New() must come first so that m_sFrei is initialized before Deserialize fills it; the
        ' result is a default record that is then overwritten field by field from transformation.
        Me.New()
        Deserialize(transformation)
    End Sub ' New

#End Region

#Region " Properties "

    ''' <summary>
    ''' The setter rejects Nothing with ArgumentNullException and stores the given instance itself,
    ''' not a copy, so later changes to that object show up in this record; every other single-value
    ''' property of this class follows the same pattern.
    ''' </summary>
    Public Property sSchluessel() As Byte24
        Get
            Return m_sSchluessel
        End Get

        Set(ByVal value As Byte24)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sSchluessel = value
        End Set
    End Property ' sSchluessel

    Public Property sBez() As Byte30
        Get
            Return m_sBez
        End Get

        Set(ByVal value As Byte30)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sBez = value
        End Set
    End Property ' sBez

    Public Property sLieferant() As Byte15
        Get
            Return m_sLieferant
        End Get

        Set(ByVal value As Byte15)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sLieferant = value
        End Set
    End Property ' sLieferant

    Public Property sSkizzeBereich() As Byte2S
        Get
            Return m_sSkizzeBereich
        End Get

        Set(ByVal value As Byte2S)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sSkizzeBereich = value
        End Set
    End Property ' sSkizzeBereich

    Public Property sSkizze() As Byte8S
        Get
            Return m_sSkizze
        End Get

        Set(ByVal value As Byte8S)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sSkizze = value
        End Set
    End Property ' sSkizze

    Public Property sEinheit() As Byte4S
        Get
            Return m_sEinheit
        End Get

        Set(ByVal value As Byte4S)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sEinheit = value
        End Set
    End Property ' sEinheit

    Public Property sKzEinheit() As Byte2S
        Get
            Return m_sKzEinheit
        End Get

        Set(ByVal value As Byte2S)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sKzEinheit = value
        End Set
    End Property ' sKzEinheit

    Public Property sFarbKz() As Byte2S
        Get
            Return m_sFarbKz
        End Get

        Set(ByVal value As Byte2S)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sFarbKz = value
        End Set
    End Property ' sFarbKz

    Public Property sBreite() As Byte5
        Get
            Return m_sBreite
        End Get

        Set(ByVal value As Byte5)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sBreite = value
        End Set
    End Property ' sBreite

    Public Property sDicke() As Byte5
        Get
            Return m_sDicke
        End Get

        Set(ByVal value As Byte5)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sDicke = value
        End Set
    End Property ' sDicke

    Public Property sDeckBreite() As Byte5
        Get
            Return m_sDeckBreite
        End Get

        Set(ByVal value As Byte5)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sDeckBreite = value
        End Set
    End Property ' sDeckBreite

    Public Property sMechAbw() As Byte5
        Get
            Return m_sMechAbw
        End Get

        Set(ByVal value As Byte5)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sMechAbw = value
        End Set
    End Property ' sMechAbw

    Public Property sTechAbw() As Byte5
        Get
            Return m_sTechAbw
        End Get

        Set(ByVal value As Byte5)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sTechAbw = value
        End Set
    End Property ' sTechAbw

    Public Property sKgLfm() As Byte7
        Get
            Return m_sKgLfm
        End Get

        Set(ByVal value As Byte7)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sKgLfm = value
        End Set
    End Property ' sKgLfm

    Public Property sSchnittMenge() As Byte5
        Get
            Return m_sSchnittMenge
        End Get

        Set(ByVal value As Byte5)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sSchnittMenge = value
        End Set
    End Property ' sSchnittMenge

    ''' <summary>
    ''' The getter hands out the internal array, so writing an element changes this record directly.
    ''' The setter keeps the same array instance and its length of eight: any other length throws
    ''' ArgumentOutOfRangeException, and Array.Copy then copies element references, so the elements
    ''' are shared with the caller's array.
    ''' </summary>
    Public Property sFrei() As Byte1()
        Get
            Return m_sFrei
        End Get

        Set(ByVal value As Byte1())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            If m_sFrei.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            Array.Copy(value, m_sFrei, value.Length)
        End Set
    End Property ' sFrei

#End Region

#Region " ITransformable implementation "
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary>
    ''' Suppresses code-analysis rule CA2202, about disposing an object more than once, for the
    ''' Flush and Close in the Finally block.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2202:Eine Objekt-Dispose-Methode mehrmals aufrufen.")> _
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        ' Reading starts at the beginning of transformation, and each call consumes the next
        ' field's bytes, so this sequence must match Serialize exactly; a reordered or missing
        ' field shifts every field after it.
        Dim stream As New ArchiveStream(transformation)

        Try
            Utility.Deserialize(stream, Me.m_sSchluessel)
            Utility.Deserialize(stream, Me.m_sBez)
            Utility.Deserialize(stream, Me.m_sLieferant)
            Utility.Deserialize(stream, Me.m_sSkizzeBereich)
            Utility.Deserialize(stream, Me.m_sSkizze)
            Utility.Deserialize(stream, Me.m_sEinheit)
            Utility.Deserialize(stream, Me.m_sKzEinheit)
            Utility.Deserialize(stream, Me.m_sFarbKz)
            Utility.Deserialize(stream, Me.m_sBreite)
            Utility.Deserialize(stream, Me.m_sDicke)
            Utility.Deserialize(stream, Me.m_sDeckBreite)
            Utility.Deserialize(stream, Me.m_sMechAbw)
            Utility.Deserialize(stream, Me.m_sTechAbw)
            Utility.Deserialize(stream, Me.m_sKgLfm)
            Utility.Deserialize(stream, Me.m_sSchnittMenge)
            ' DirectCast views the Byte1() as ITransformable() through array covariance without
            ' copying, so the same eight initialized elements are filled in place.
            Utility.Deserialize(stream, DirectCast(Me.m_sFrei, ITransformable()))
        Finally
            ' This runs on success and on failure alike; if a read throws, the fields read before
            ' it already hold new values and the rest keep their old ones.
            stream.Flush()
            stream.Close()
        End Try
    End Sub ' Deserialize
#End Region

#Region " ICloneable implementation "
    ''' <summary>
    ''' Each single field gets its own Clone through the property setter, so the copy does not share
    ''' those instances with this record. The reserved array goes through Utility.Clone into the new
    ''' record's already initialized array, and both arrays have eight elements.
    ''' </summary>
    Public Function Clone() As UmLesenKastenPanzerProfil Implements ISimpleCloneable(Of UmLesenKastenPanzerProfil).Clone
        Dim value As New UmLesenKastenPanzerProfil

        value.sSchluessel = sSchluessel.Clone
        value.sBez = sBez.Clone
        value.sLieferant = sLieferant.Clone
        value.sSkizzeBereich = sSkizzeBereich.Clone
        value.sSkizze = sSkizze.Clone
        value.sEinheit = sEinheit.Clone
        value.sKzEinheit = sKzEinheit.Clone
        value.sFarbKz = sFarbKz.Clone
        value.sBreite = sBreite.Clone
        value.sDicke = sDicke.Clone
        value.sDeckBreite = sDeckBreite.Clone
        value.sMechAbw = sMechAbw.Clone
        value.sTechAbw = sTechAbw.Clone
        value.sKgLfm = sKgLfm.Clone
        value.sSchnittMenge = sSchnittMenge.Clone
        Utility.Clone(sFrei, value.sFrei)

        Return value
    End Function ' Clone
#End Region

#Region " Methods "

    ''' <summary>
    ''' Adds up the serialized size of every field in the same order Serialize writes them.
    ''' Serialize creates its stream from this total, so a field added to or removed from one of
    ''' SizeOf, Serialize and Deserialize must change in all three. The leading 0 only lets every
    ''' line start with a plus.
    ''' </summary>
    Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
        Return 0 _
            + Utility.SizeOf(Me.m_sSchluessel) _
            + Utility.SizeOf(Me.m_sBez) _
            + Utility.SizeOf(Me.m_sLieferant) _
            + Utility.SizeOf(Me.m_sSkizzeBereich) _
            + Utility.SizeOf(Me.m_sSkizze) _
            + Utility.SizeOf(Me.m_sEinheit) _
            + Utility.SizeOf(Me.m_sKzEinheit) _
            + Utility.SizeOf(Me.m_sFarbKz) _
            + Utility.SizeOf(Me.m_sBreite) _
            + Utility.SizeOf(Me.m_sDicke) _
            + Utility.SizeOf(Me.m_sDeckBreite) _
            + Utility.SizeOf(Me.m_sMechAbw) _
            + Utility.SizeOf(Me.m_sTechAbw) _
            + Utility.SizeOf(Me.m_sKgLfm) _
            + Utility.SizeOf(Me.m_sSchnittMenge) _
            + Utility.SizeOf(DirectCast(Me.m_sFrei, ITransformable()))
    End Function ' SizeOf

    ''' <summary>
    ''' Same CA2202 suppression as Deserialize, covering the Flush and Close in the Finally block.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2202:Eine Objekt-Dispose-Methode mehrmals aufrufen.")> _
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' The stream is created from the SizeOf total before anything is written.
        Dim stream As New ArchiveStream(Me.SizeOf())
        ' This is assigned only after all sixteen writes succeed; if any write throws, the Finally
        ' block closes the stream and the exception propagates, so the Return is never reached.
        Dim value As Byte() = Nothing

        Try
            stream.WriteBytes(Utility.Serialize(Me.m_sSchluessel))
            stream.WriteBytes(Utility.Serialize(Me.m_sBez))
            stream.WriteBytes(Utility.Serialize(Me.m_sLieferant))
            stream.WriteBytes(Utility.Serialize(Me.m_sSkizzeBereich))
            stream.WriteBytes(Utility.Serialize(Me.m_sSkizze))
            stream.WriteBytes(Utility.Serialize(Me.m_sEinheit))
            stream.WriteBytes(Utility.Serialize(Me.m_sKzEinheit))
            stream.WriteBytes(Utility.Serialize(Me.m_sFarbKz))
            stream.WriteBytes(Utility.Serialize(Me.m_sBreite))
            stream.WriteBytes(Utility.Serialize(Me.m_sDicke))
            stream.WriteBytes(Utility.Serialize(Me.m_sDeckBreite))
            stream.WriteBytes(Utility.Serialize(Me.m_sMechAbw))
            stream.WriteBytes(Utility.Serialize(Me.m_sTechAbw))
            stream.WriteBytes(Utility.Serialize(Me.m_sKgLfm))
            stream.WriteBytes(Utility.Serialize(Me.m_sSchnittMenge))
            ' The reserved array is written last, through the same covariant ITransformable() view
            ' that Deserialize reads last.
            stream.WriteBytes(Utility.Serialize(DirectCast(Me.m_sFrei, ITransformable())))

            value = stream.ToArray
        Finally
            stream.Flush()
            stream.Close()
        End Try

        Return value
    End Function ' Serialize
#End Region

End Class ' UmLesenKastenPanzerProfil
End Namespace
