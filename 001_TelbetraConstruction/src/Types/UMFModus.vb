Option Explicit On
Option Infer Off
Option Strict On

Imports Telbetra.Framework.IO

Namespace Types
''' <summary>
''' Option setting record made only of five Byte2 fields stored back to back, with no tags.
''' Deserialize, SizeOf, Serialize and Clone name them in the same order, and all four must change
''' together.
''' </summary>
Public NotInheritable Class UMFModus
    Implements ISimpleCloneable(Of UMFModus), ITransformable

    ''' <summary> Nummer (0-i) top level </summary>
    Private m_iNr As New Byte2

    ''' <summary> Bezugsart (0 Textvariable, 1 Variable, 2 Formel 3 Objekt) top level </summary>
    Private m_iBezugsArt As New Byte2

    ''' <summary> Default </summary>
    Private m_iDefault As New Byte2

    ''' <summary> Auswahl 0 aus 1 </summary>
    Private m_iAuswahl As New Byte2

    ''' <summary> Anzahl Optionen 2 oder 3  </summary>
    Private m_iAnzI As New Byte2

    Private Const s_Version As Integer = 1

    ''' <summary> Create new instance of <see cref='UMFModus'/> </summary>
    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary> Create new instance of <see cref='UMFModus'/> </summary>
    ''' <param name="transformation"><see cref='Byte'/>() to deserialize <see cref='UMFModus'/> from</param>
    Public Sub New(ByVal transformation() As Byte)
        MyBase.New
        ' Fills the Byte2 instances created by the field initializers.
        Deserialize(transformation)
    End Sub

    ''' <summary> Nummer (0-i) top level </summary>
    Public Property iNr() As Byte2
        Get
            ' Returns the live instance, so modifying it changes this record.
            Return m_iNr
        End Get
        Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            ' Keeps the caller's instance without copying, so both sides share it.
            m_iNr = value
        End Set
    End Property

    ''' <summary> Bezugsart (0 Textvariable, 1 Variable, 2 Formel 3 Objekt) top level </summary>
    Public Property iBezugsArt() As Byte2
        Get
            Return m_iBezugsArt
        End Get
        Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            m_iBezugsArt = value
        End Set
    End Property

    ''' <summary> Default </summary>
    Public Property iDefault() As Byte2
        Get
            Return m_iDefault
        End Get
        Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            m_iDefault = value
        End Set
    End Property

    ''' <summary> Auswahl 0 aus 1  </summary>
    Public Property iAuswahl() As Byte2
        Get
            Return m_iAuswahl
        End Get
        Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            m_iAuswahl = value
        End Set
    End Property

    ''' <summary> Anzahl Optionen 2 oder 3  </summary>
    Public Property iAnzI() As Byte2
        Get
            Return m_iAnzI
        End Get
        Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New System.ArgumentNullException("value")
            ' The documented count of 2 or 3 is not enforced. Any Byte2 value is accepted.
            m_iAnzI = value
        End Set
    End Property

    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary> Initialize current instance of <see cref='UMFModus'/> with values from <see cref='Byte'/>() </summary>
    ''' <param name="transformation"><see cref='Byte'/>() to deserialize <see cref='UMFModus'/> from</param>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim zStream As New ArchiveStream(transformation)
        Try
            ' Each cast value is filled in place, because a CType result cannot receive a new
            ' object.
            Utility.Deserialize(zStream, CType(iNr, ITransformable))
            Utility.Deserialize(zStream, CType(iBezugsArt, ITransformable))
            Utility.Deserialize(zStream, CType(iDefault, ITransformable))
            Utility.Deserialize(zStream, CType(iAuswahl, ITransformable))
            Utility.Deserialize(zStream, CType(iAnzI, ITransformable))
        Finally
            zStream.Flush()
            zStream.Close()
        End Try
    End Sub

    ''' <summary> Clone current instance of <see cref="UMFModus"/></summary>
    Public Shadows Function Clone() As UMFModus Implements ISimpleCloneable(Of UMFModus).Clone
        ' Every field is cloned, so the copy shares no Byte2 with the original.
        Return New UMFModus() With {.iNr = iNr.Clone(), .iBezugsArt = iBezugsArt.Clone(), .iDefault = iDefault.Clone(), .iAuswahl = iAuswahl.Clone(), .iAnzI = iAnzI.Clone()}
    End Function

    ''' <summary> Evaluate resulting size of current instance of <see cref='UMFModus'/> </summary>
    ''' <returns><see cref='Integer'/> </returns>
    ''' <remarks>implements on more level below the top-level</remarks>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' Must cover the same fields as Serialize, because the sum sizes the stream there.
        Dim iLength As Integer = 0

        ' base initialization
        iLength += Utility.SizeOf(CType(iNr, ITransformable))
        iLength += Utility.SizeOf(CType(iBezugsArt, ITransformable))
        iLength += Utility.SizeOf(CType(iDefault, ITransformable))
        iLength += Utility.SizeOf(CType(iAuswahl, ITransformable))
        iLength += Utility.SizeOf(CType(iAnzI, ITransformable))
        ' return resulting size
        Return iLength
    End Function

    ''' <summary> Transform current instance of <see cref='UMFModus'/> to <see cref='Byte'/>() </summary>
    ''' <returns><see cref='Byte'/>() from current <see cref='UMFModus'/></returns>
    ''' <remarks>transformation code to binary format</remarks>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As New ArchiveStream(SizeOf())
        Dim buffer() As Byte = Nothing
        Try
            ' basic reflection
            stream.WriteBytes(Utility.Serialize(CType(iNr, ITransformable)))
            stream.WriteBytes(Utility.Serialize(CType(iBezugsArt, ITransformable)))
            stream.WriteBytes(Utility.Serialize(CType(iDefault, ITransformable)))
            stream.WriteBytes(Utility.Serialize(CType(iAuswahl, ITransformable)))
            stream.WriteBytes(Utility.Serialize(CType(iAnzI, ITransformable)))
            ' Taken before the Finally block closes the stream.
            buffer = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return buffer
    End Function

End Class
End Namespace
