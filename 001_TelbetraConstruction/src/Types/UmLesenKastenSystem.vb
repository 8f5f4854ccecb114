' Holds one record made of eight single fields, an eleven-element reserved array and a ten-element
' array of UmLesenKasten records, and converts it to and from bytes through ITransformable.
' SizeOf, Serialize and Deserialize process the members in declaration order, so the bytes of the
' nested records come after everything else. The default constructor prepares both arrays before
' any of this runs; the byte-array constructor chains to it and then deserializes. Clone fills a
' new instance, sharing its two Byte1 fields.
Option Explicit On
Option Strict On

Imports System
Imports System.IO
Imports Telbetra.Framework
Imports Telbetra.Framework.Interop
Imports Telbetra.Framework.IO

Namespace Types
''' <summary>
''' Typ UmLesenKastenSystem
''' </summary>
Public NotInheritable Class UmLesenKastenSystem
    Implements ISimpleCloneable(Of UmLesenKastenSystem)
    Implements ITransformable

#Region " Fields "

    Private m_sSchluessel As Byte24 = New Byte24
    Private m_sBez As Byte30 = New Byte30
    Private m_sLieferant As Byte15 = New Byte15
    Private m_sSkizze As Byte8S = New Byte8S
    ''' <summary>
    ''' The two Byte1 fields, this one and m_sGrenzmassBezug, have setters with no null check, and
    ''' Clone shares them instead of cloning them.
    ''' </summary>
    Private m_sKastenlaengeBezug As Byte1 = New Byte1
    Private m_sKorrLgLiRe As Byte5 = New Byte5
    Private m_sGrenzmassBezug As Byte1 = New Byte1
    Private m_sAbzugVerst As Byte5 = New Byte5
    ''' <summary>
    ''' Upper bound 10 gives eleven elements.
    ''' </summary>
    Private m_sFrei2(10) As Byte1
    ''' <summary>
    ''' Upper bound 9 gives ten UmLesenKasten records, handled after every other member in SizeOf,
    ''' Serialize and Deserialize.
    ''' </summary>
    Private m_tKasten(9) As UmLesenKasten

    Private Const s_Version As Int32 = 1

#End Region

#Region " Constructors "

    Public Sub New()
        ' initialize fixed length array fields
        Utility.Initialize(sFrei2)
        ' Both arrays are initialized here, because the declarations only size them and later code
        ' hands them to Utility as ITransformable() arrays.
        Utility.Initialize(tKasten)
    End Sub ' New

    Public Sub New(ByVal transformation As Byte())
        ' Me.New() comes first so that both arrays are initialized before Deserialize fills them.
        Me.New()
        Deserialize(transformation)
    End Sub ' New

#End Region

#Region " Properties "

    Public Property sSchluessel() As Byte24
        Get
            Return m_sSchluessel
        End Get

        Set(ByVal value As Byte24)
            ' Like every null-checking setter here, this one throws ArgumentNullException on
            ' Nothing and otherwise stores the caller's instance, not a copy.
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

    Public Property sKastenlaengeBezug() As Byte1
        Get
            Return m_sKastenlaengeBezug
        End Get

        Set(ByVal value As Byte1)
            m_sKastenlaengeBezug = value
        End Set
    End Property ' sKastenlaengeBezug

    Public Property sKorrLgLiRe() As Byte5
        Get
            Return m_sKorrLgLiRe
        End Get

        Set(ByVal value As Byte5)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sKorrLgLiRe = value
        End Set
    End Property ' sKorrLgLiRe

    Public Property sGrenzmassBezug() As Byte1
        Get
            Return m_sGrenzmassBezug
        End Get

        Set(ByVal value As Byte1)
            m_sGrenzmassBezug = value
        End Set
    End Property ' sGrenzmassBezug

    Public Property sAbzugVerst() As Byte5
        Get
            Return m_sAbzugVerst
        End Get

        Set(ByVal value As Byte5)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sAbzugVerst = value
        End Set
    End Property ' sAbzugVerst

    Public Property sFrei2() As Byte1()
        Get
            Return m_sFrei2
        End Get

        Set(ByVal value As Byte1())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            If m_sFrei2.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            Array.Copy(value, m_sFrei2, value.Length)
        End Set
    End Property ' sFrei2

    ''' <summary>
    ''' The setter needs exactly ten elements, otherwise it throws ArgumentOutOfRangeException;
    ''' Array.Copy copies references, so the records placed here are the caller's objects, not
    ''' copies.
    ''' </summary>
    Public Property tKasten() As UmLesenKasten()
        Get
            Return m_tKasten
        End Get

        Set(ByVal value As UmLesenKasten())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            If m_tKasten.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            Array.Copy(value, m_tKasten, value.Length)
        End Set
    End Property ' tKasten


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
        ' Members are read in declaration order, matching Serialize; any change in order or
        ' membership shifts every later field, including the nested records.
        Dim stream As New ArchiveStream(transformation)

        Try
            Utility.Deserialize(stream, Me.m_sSchluessel)
            Utility.Deserialize(stream, Me.m_sBez)
            Utility.Deserialize(stream, Me.m_sLieferant)
            Utility.Deserialize(stream, Me.m_sSkizze)
            Utility.Deserialize(stream, Me.m_sKastenlaengeBezug)
            Utility.Deserialize(stream, Me.m_sKorrLgLiRe)
            Utility.Deserialize(stream, Me.m_sGrenzmassBezug)
            Utility.Deserialize(stream, Me.m_sAbzugVerst)
            Utility.Deserialize(stream, DirectCast(Me.m_sFrei2, ITransformable()))
            ' This is read last. DirectCast views the existing UmLesenKasten() as ITransformable()
            ' without copying, so the ten records created by the constructor are filled in place.
            Utility.Deserialize(stream, DirectCast(Me.m_tKasten, ITransformable()))
        Finally
            ' This runs on failure too; if a read throws, members read earlier already hold new
            ' values and later ones keep their old values.
            stream.Flush()
            stream.Close()
        End Try
    End Sub ' Deserialize
#End Region

#Region " ICloneable implementation "
    ''' <summary>
    ''' The Byte-typed fields are cloned, but sKastenlaengeBezug and sGrenzmassBezug are assigned
    ''' directly, so the copy shares those two objects with this record.
    ''' </summary>
    Public Function Clone() As UmLesenKastenSystem Implements ISimpleCloneable(Of UmLesenKastenSystem).Clone
        Dim value As New UmLesenKastenSystem

        value.sSchluessel = sSchluessel.Clone
        value.sBez = sBez.Clone
        value.sLieferant = sLieferant.Clone
        value.sSkizze = sSkizze.Clone
        value.sKastenlaengeBezug = sKastenlaengeBezug
        value.sKorrLgLiRe = sKorrLgLiRe.Clone
        value.sGrenzmassBezug = sGrenzmassBezug
        value.sAbzugVerst = sAbzugVerst.Clone
        Utility.Clone(sFrei2, value.sFrei2)
        ' The call is made with the explicit type argument UmLesenKasten; the source and target
        ' arrays both have ten elements because they come from the same declaration.
        Utility.Clone(Of UmLesenKasten)(Me.tKasten, value.tKasten)

        Return value
    End Function ' Clone
#End Region

#Region " Methods "

    ''' <summary>
    ''' Sums each member's serialized size in the order Serialize writes them; Serialize creates its
    ''' stream from this total.
    ''' </summary>
    Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
        Return 0 _
            + Utility.SizeOf(Me.m_sSchluessel) _
            + Utility.SizeOf(Me.m_sBez) _
            + Utility.SizeOf(Me.m_sLieferant) _
            + Utility.SizeOf(Me.m_sSkizze) _
            + Utility.SizeOf(Me.m_sKastenlaengeBezug) _
            + Utility.SizeOf(Me.m_sKorrLgLiRe) _
            + Utility.SizeOf(Me.m_sGrenzmassBezug) _
            + Utility.SizeOf(Me.m_sAbzugVerst) _
            + Utility.SizeOf(DirectCast(Me.m_sFrei2, ITransformable())) _
            + Utility.SizeOf(DirectCast(Me.m_tKasten, ITransformable()))
    End Function ' SizeOf

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2202:Eine Objekt-Dispose-Methode mehrmals aufrufen.")> _
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' The stream is created from the SizeOf total before any bytes are appended.
        Dim stream As New ArchiveStream(Me.SizeOf())
        ' This is set only once all ten writes succeed; otherwise the exception propagates after
        ' the Finally block and the Return is never reached.
        Dim value As Byte() = Nothing

        Try
            stream.WriteBytes(Utility.Serialize(Me.m_sSchluessel))
            stream.WriteBytes(Utility.Serialize(Me.m_sBez))
            stream.WriteBytes(Utility.Serialize(Me.m_sLieferant))
            stream.WriteBytes(Utility.Serialize(Me.m_sSkizze))
            stream.WriteBytes(Utility.Serialize(Me.m_sKastenlaengeBezug))
            stream.WriteBytes(Utility.Serialize(Me.m_sKorrLgLiRe))
            stream.WriteBytes(Utility.Serialize(Me.m_sGrenzmassBezug))
            stream.WriteBytes(Utility.Serialize(Me.m_sAbzugVerst))
            stream.WriteBytes(Utility.Serialize(DirectCast(Me.m_sFrei2, ITransformable())))
            stream.WriteBytes(Utility.Serialize(DirectCast(Me.m_tKasten, ITransformable())))

            value = stream.ToArray
        Finally
            stream.Flush()
            stream.Close()
        End Try

        Return value
    End Function ' Serialize
#End Region

End Class ' UmLesenKastenSystem
End Namespace
