' Holds one record of ten single fields plus a twelve-element reserved array and converts it to
' and from bytes through ITransformable. SizeOf, Serialize and Deserialize walk the fields in
' declaration order, which therefore defines the byte layout, and Serialize creates its stream
' from the SizeOf total. The byte-array constructor chains to the default one, which prepares the
' reserved array, and then deserializes. Clone fills a new instance, but it clones only some
' fields and shares the rest.
Option Explicit On
Option Strict On

Imports System
Imports System.IO
Imports Telbetra.Framework
Imports Telbetra.Framework.Interop
Imports Telbetra.Framework.IO

Namespace Types
''' <summary>
''' Typ UmLesenKastenProfil
''' </summary>
Public NotInheritable Class UmLesenKastenProfil
    Implements ISimpleCloneable(Of UmLesenKastenProfil)
    Implements ITransformable

#Region " Fields "

    ''' <summary>
    ''' Seven fields here are Byte1; their setters store whatever they are given, Nothing included,
    ''' while the Byte5 and Byte11 setters throw ArgumentNullException.
    ''' </summary>
    Private m_sProfArt As Byte1 = New Byte1
    Private m_sKbez As Byte11 = New Byte11
    Private m_sMenge As Byte5 = New Byte5
    Private m_sLaengenKorrektur As Byte5 = New Byte5
    Private m_sProfilDurchgehend As Byte1 = New Byte1
    Private m_sNurBeiWellenteilung As Byte1 = New Byte1
    Private m_sBedienSeite As Byte1 = New Byte1
    Private m_sBedienKennzeichen As Byte1 = New Byte1
    Private m_sBedienungAmKastenende As Byte1 = New Byte1
    Private m_sAusfuehrungBlende As Byte1 = New Byte1
    ''' <summary>
    ''' Upper bound 11 gives twelve elements, all Nothing until the constructor calls
    ''' Utility.Initialize.
    ''' </summary>
    Private m_sFrei(11) As Byte1

    ''' <summary>
    ''' Version reports this value; Deserialize does not check incoming data against it.
    ''' </summary>
    Private Const s_Version As Int32 = 1

#End Region

#Region " Constructors "

    ''' <summary>
    ''' This must run before any serialization, because SizeOf, Serialize and Deserialize all hand
    ''' m_sFrei to Utility.
    ''' </summary>
    Public Sub New()
        ' initialize fixed length array fields
        Utility.Initialize(sFrei)
    End Sub ' New

    Public Sub New(ByVal transformation As Byte())
        ' Me.New() runs first so the reserved array is initialized before Deserialize fills it in
        ' place.
        Me.New()
        Deserialize(transformation)
    End Sub ' New

#End Region

#Region " Properties "

    Public Property sProfArt() As Byte1
        Get
            Return m_sProfArt
        End Get

        Set(ByVal value As Byte1)
            ' The given instance is stored as is, with no copy and no null check; the other Byte1
            ' setters below work the same way.
            m_sProfArt = value
        End Set
    End Property ' sProfArt

    ''' <summary>
    ''' The setter rejects Nothing and stores the given instance rather than a copy; sMenge and
    ''' sLaengenKorrektur follow the same rule.
    ''' </summary>
    Public Property sKbez() As Byte11
        Get
            Return m_sKbez
        End Get

        Set(ByVal value As Byte11)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sKbez = value
        End Set
    End Property ' sKbez

    Public Property sMenge() As Byte5
        Get
            Return m_sMenge
        End Get

        Set(ByVal value As Byte5)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sMenge = value
        End Set
    End Property ' sMenge

    Public Property sLaengenKorrektur() As Byte5
        Get
            Return m_sLaengenKorrektur
        End Get

        Set(ByVal value As Byte5)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sLaengenKorrektur = value
        End Set
    End Property ' sLaengenKorrektur

    Public Property sProfilDurchgehend() As Byte1
        Get
            Return m_sProfilDurchgehend
        End Get

        Set(ByVal value As Byte1)
            m_sProfilDurchgehend = value
        End Set
    End Property ' sProfilDurchgehend

    Public Property sNurBeiWellenteilung() As Byte1
        Get
            Return m_sNurBeiWellenteilung
        End Get

        Set(ByVal value As Byte1)
            m_sNurBeiWellenteilung = value
        End Set
    End Property ' sNurBeiWellenteilung

    Public Property sBedienSeite() As Byte1
        Get
            Return m_sBedienSeite
        End Get

        Set(ByVal value As Byte1)
            m_sBedienSeite = value
        End Set
    End Property ' sBedienSeite

    Public Property sBedienKennzeichen() As Byte1
        Get
            Return m_sBedienKennzeichen
        End Get

        Set(ByVal value As Byte1)
            m_sBedienKennzeichen = value
        End Set
    End Property ' sBedienKennzeichen

    Public Property sBedienungAmKastenende() As Byte1
        Get
            Return m_sBedienungAmKastenende
        End Get

        Set(ByVal value As Byte1)
            m_sBedienungAmKastenende = value
        End Set
    End Property ' sBedienungAmKastenende

    Public Property sAusfuehrungBlende() As Byte1
        Get
            Return m_sAusfuehrungBlende
        End Get

        Set(ByVal value As Byte1)
            m_sAusfuehrungBlende = value
        End Set
    End Property ' sAusfuehrungBlende

    ''' <summary>
    ''' The getter returns the internal array itself. The setter requires exactly twelve elements,
    ''' otherwise it throws ArgumentOutOfRangeException, and it copies element references into the
    ''' existing array, so the caller's elements become shared.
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
        ' Fields are read in declaration order to match Serialize; a changed order or a missing
        ' field shifts every later field.
        Dim stream As New ArchiveStream(transformation)

        Try
            Utility.Deserialize(stream, Me.m_sProfArt)
            Utility.Deserialize(stream, Me.m_sKbez)
            Utility.Deserialize(stream, Me.m_sMenge)
            Utility.Deserialize(stream, Me.m_sLaengenKorrektur)
            Utility.Deserialize(stream, Me.m_sProfilDurchgehend)
            Utility.Deserialize(stream, Me.m_sNurBeiWellenteilung)
            Utility.Deserialize(stream, Me.m_sBedienSeite)
            Utility.Deserialize(stream, Me.m_sBedienKennzeichen)
            Utility.Deserialize(stream, Me.m_sBedienungAmKastenende)
            Utility.Deserialize(stream, Me.m_sAusfuehrungBlende)
            ' DirectCast gives an ITransformable() view of the same array through covariance, so
            ' the twelve initialized elements are filled in place.
            Utility.Deserialize(stream, DirectCast(Me.m_sFrei, ITransformable()))
        Finally
            ' This runs even when a read throws; in that case the fields read so far already hold
            ' new values and the later ones keep their old values.
            stream.Flush()
            stream.Close()
        End Try
    End Sub ' Deserialize
#End Region

#Region " ICloneable implementation "
    ''' <summary>
    ''' Only sKbez, sMenge and sLaengenKorrektur are cloned. The seven Byte1 fields are assigned as
    ''' references, so the copy and the original share those objects, and a change made through one
    ''' is visible through the other.
    ''' </summary>
    Public Function Clone() As UmLesenKastenProfil Implements ISimpleCloneable(Of UmLesenKastenProfil).Clone
        Dim value As New UmLesenKastenProfil

        value.sProfArt = sProfArt
        value.sKbez = sKbez.Clone
        value.sMenge = sMenge.Clone
        value.sLaengenKorrektur = sLaengenKorrektur.Clone
        value.sProfilDurchgehend = sProfilDurchgehend
        value.sNurBeiWellenteilung = sNurBeiWellenteilung
        value.sBedienSeite = sBedienSeite
        value.sBedienKennzeichen = sBedienKennzeichen
        value.sBedienungAmKastenende = sBedienungAmKastenende
        value.sAusfuehrungBlende = sAusfuehrungBlende
        ' Array.Copy copies element references into the new record's initialized array, so the
        ' twelve reserved elements are shared too; both lengths are twelve because both arrays
        ' come from the same declaration.
        Array.Copy(sFrei, value.sFrei, sFrei.Length)

        Return value
    End Function ' Clone
#End Region

#Region " Methods "

    ''' <summary>
    ''' Sums each field's serialized size in the same order Serialize writes them; Serialize uses
    ''' this total to create its stream.
    ''' </summary>
    Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
        Return 0 _
            + Utility.SizeOf(Me.m_sProfArt) _
            + Utility.SizeOf(Me.m_sKbez) _
            + Utility.SizeOf(Me.m_sMenge) _
            + Utility.SizeOf(Me.m_sLaengenKorrektur) _
            + Utility.SizeOf(Me.m_sProfilDurchgehend) _
            + Utility.SizeOf(Me.m_sNurBeiWellenteilung) _
            + Utility.SizeOf(Me.m_sBedienSeite) _
            + Utility.SizeOf(Me.m_sBedienKennzeichen) _
            + Utility.SizeOf(Me.m_sBedienungAmKastenende) _
            + Utility.SizeOf(Me.m_sAusfuehrungBlende) _
            + Utility.SizeOf(DirectCast(Me.m_sFrei, ITransformable()))
    End Function ' SizeOf

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2202:Eine Objekt-Dispose-Methode mehrmals aufrufen.")> _
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' The stream is created with the SizeOf total before any bytes are appended.
        Dim stream As New ArchiveStream(Me.SizeOf())
        ' This is set only after every write succeeds; when a write throws, the exception
        ' propagates after the Finally block and the Return is never reached.
        Dim value As Byte() = Nothing

        Try
            stream.WriteBytes(Utility.Serialize(Me.m_sProfArt))
            stream.WriteBytes(Utility.Serialize(Me.m_sKbez))
            stream.WriteBytes(Utility.Serialize(Me.m_sMenge))
            stream.WriteBytes(Utility.Serialize(Me.m_sLaengenKorrektur))
            stream.WriteBytes(Utility.Serialize(Me.m_sProfilDurchgehend))
            stream.WriteBytes(Utility.Serialize(Me.m_sNurBeiWellenteilung))
            stream.WriteBytes(Utility.Serialize(Me.m_sBedienSeite))
            stream.WriteBytes(Utility.Serialize(Me.m_sBedienKennzeichen))
            stream.WriteBytes(Utility.Serialize(Me.m_sBedienungAmKastenende))
            stream.WriteBytes(Utility.Serialize(Me.m_sAusfuehrungBlende))
            stream.WriteBytes(Utility.Serialize(DirectCast(Me.m_sFrei, ITransformable())))

            value = stream.ToArray
        Finally
            stream.Flush()
            stream.Close()
        End Try

        Return value
    End Function ' Serialize
#End Region

End Class ' UmLesenKastenProfil
End Namespace
