' Holds two fixed-length arrays of five Single values, eBr and eHoe, and converts them to and from
' a byte array through ArchiveStream and the Utility helpers. Serialize writes eBr and then eHoe
' into a stream presized by SizeOf, and Deserialize reads them back in that same order, so the two
' methods must change together. Each array is allocated once by its field initializer and is never
' replaced: the setters and Clone copy values into it. The constructor that takes bytes is
' Deserialize applied to a fresh instance.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.ServiceModel

Imports Telbetra.Framework
Imports Telbetra.Construction.IO
Imports Telbetra.Framework.IO


Namespace Types
''' -------------------------------------------------------------------------------------------------
''' <summary>
'''     Summary of LSRsave.
''' </summary>
''' -------------------------------------------------------------------------------------------------
Public NotInheritable Class LSRsave : Implements ISimpleCloneable(Of LSRsave)
    Implements ITransformable

    ''' <summary>
    ''' Only reported through Version; Serialize never writes it, so the byte layout carries no
    ''' version marker.
    ''' </summary>
    Private Const s_Version As Integer = 1

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    '''     Initialisiert eine neue Instanz der LSRsave-Klasse.
    ''' </summary>
    ''' -------------------------------------------------------------------------------------------------
    Public Sub New()
        MyBase.New()

        ' The field initializers have already run after MyBase.New, so both five-element arrays
        ' exist when they are passed here.
        Utility.Initialize(Of Single)(Me.eBr, 0.0F)
        Utility.Initialize(Of Single)(Me.eHoe, 0.0F)
    End Sub

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    '''     Initialisiert eine neue Instanz der LSRsave-Klasse.
    ''' </summary>
    ''' <param name="transformation">Die serialisierte Instanz.</param>
    ''' <exception cref="System.ArgumentNullException"></exception>
    ''' <exception cref="System.ArgumentOutOfRangeException"></exception>
    ''' <exception cref="System.InvalidOperationException"></exception>
    ''' -------------------------------------------------------------------------------------------------
    Public Sub New(ByVal transformation As Byte())
        MyBase.New()

        ' The arrays come from the field initializers, so they exist before Deserialize copies
        ' into them.
        Deserialize(transformation)
    End Sub


#Region "'eBr'"

    Public Property eBr() As Single()
        Get
            ' Returns the internal array itself, so a caller that writes into the returned array
            ' changes this instance directly.
            Return m_eBr
        End Get

        Set(ByVal value As Single())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If

            ' The length is fixed at five by New Single(4), so only a five-element array is
            ' accepted. A length of 4 or 6 throws here and leaves the stored values unchanged.
            If (m_eBr.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            ' Copies the values into the existing array, so the caller's array is never shared and
            ' later edits to it do not reach this instance.
            Array.Copy(value, m_eBr, value.Length)
        End Set
    End Property : Private m_eBr As Single() = New Single(4) {}

#End Region

#Region "'eHoe'"

    Public Property eHoe() As Single()
        Get
            Return m_eHoe
        End Get

        Set(ByVal value As Single())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If

            ' Same rule as eBr: exactly five elements, otherwise nothing is copied.
            If (m_eHoe.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            Array.Copy(value, m_eHoe, value.Length)
        End Set
    End Property : Private m_eHoe As Single() = New Single(4) {}

#End Region

#Region "'ITransformable'-Implementierung"

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    '''     Ruft die Version der aktuellen Instanz ab. Dieser Member wird nicht serialisiert und kann
    '''     von den abgeleiteten Klassen ausgeblendet werden, um eigene Wertebereiche zu verwenden.
    ''' </summary>
    ''' <value>Die Versionsnummer.</value>
    ''' -------------------------------------------------------------------------------------------------
    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    '''     Rekonstruiert die akutelle Instanz aus einer übergebenen Transformation.
    ''' </summary>
    ''' <param name="transformation">Die serialisierte Instanz.</param>
    ''' <exception cref="System.ArgumentNullException"></exception>
    ''' <exception cref="System.ArgumentOutOfRangeException"></exception>
    ''' <exception cref="System.InvalidOperationException"></exception>
    ''' -------------------------------------------------------------------------------------------------
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
        Dim stream As New ArchiveStream(transformation)

        Try
            ' Reads eBr before eHoe, matching the write order in Serialize; swapping either side
            ' would put each array's bytes into the other.
            Utility.Deserialize(Of Single)(stream, Me.eBr)

            Utility.Deserialize(Of Single)(stream, Me.eHoe)


        Finally
            ' Runs whether or not the reads succeed, so the stream is always closed, and any
            ' exception still reaches the caller afterwards.
            stream.Flush()
            stream.Close()
        End Try
    End Sub

#End Region

#Region "'ISimpleCloneable'-Implementierung"

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    '''     Erzeugt ein Duplikat der aktuellen Instanz.
    ''' </summary>
    ''' <returns>Eine Kopie der aktuellen Instanz.</returns>
    ''' -------------------------------------------------------------------------------------------------
    Public Function Clone() As LSRsave Implements ISimpleCloneable(Of LSRsave).Clone
        ' The new instance already has its own arrays, so copying the elements gives a clone that
        ' shares no array with the original.
        Dim lsrs As New LSRsave

        System.Array.Copy(Me.eBr, lsrs.eBr, Me.eBr.Length)

        System.Array.Copy(Me.eHoe, lsrs.eHoe, Me.eHoe.Length)

        Return lsrs

    End Function

#End Region

#Region "'ITransformable'-Implementierung (Serialisierung)"

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    '''     Ermittlet die Größe (Ausdehnung) der aktuellen Instanz in Bytes.
    ''' </summary>
    ''' <returns>Die Größe der aktuellen Instanz in Bytes.</returns>
    ''' -------------------------------------------------------------------------------------------------
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim s As Integer = 0

        ' The total is the sum of both arrays' serialized sizes and is used by Serialize as the
        ' initial size of its stream.
        s += Utility.SizeOf(Me.eBr)

        s += Utility.SizeOf(Me.eHoe)
        Return s
    End Function

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    '''     Serialisiert die aktuelle Instanz.
    ''' </summary>
    ''' <returns>Die serialisierte Instanz.</returns>
    ''' -------------------------------------------------------------------------------------------------
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim tb As Byte() = Nothing

        ' Presizing with SizeOf means Serialize and SizeOf must cover the same members in the same
        ' way.
        With New ArchiveStream(Me.SizeOf)
            Try
                .WriteBytes(Utility.Serialize(Me.eBr))

                .WriteBytes(Utility.Serialize(Me.eHoe))

                ' tb is set only after both writes succeed; if a write throws, the Finally still
                ' closes the stream and the exception propagates, so Return is not reached.
                tb = .ToArray()

            Finally
                .Flush()
                .Close()
            End Try
        End With

        Return tb
    End Function

#End Region


End Class
End Namespace
