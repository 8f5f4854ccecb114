' Reduced variant of the function entry that holds only the function number, six related item
' numbers and the position code, and converts them to and from bytes through ArchiveStream.
' SizeOf, Serialize and Deserialize all handle the same three fields in the same order: iWas, iId,
' iLage. The byte-array constructor simply runs Deserialize. Clone copies the Short values and the
' contents of iId into a new instance.
Option Strict On
Option Explicit On

Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Enthält Informationen zu einem konfiguratorfunktion item ein.
    ''' </summary>
    Public NotInheritable Class TKBFItemEin
        Implements ISimpleCloneable(Of TKBFItemEin)
        Implements ITransformable


#Region "Private Members"

        ''' <summary>
        ''' Nummer Funktion
        ''' </summary>
        Private m_iWas As Short

        ''' <summary>
        ''' Nummer relevante profile.item (Profil 1,2, Dichtung,PWA,Bauteil,Griff,decken, usw.)
        ''' </summary>
        Private m_iId(5) As Short

        ''' <summary>
        ''' Lage relevante item (0=links,1=rechts,2=oben,3=unten)
        ''' </summary>
        Private m_iLage As Short

#End Region

        ''' <summary>
        ''' Hands the six-element iId array to Initialize with a start value of zero.
        ''' </summary>
        Public Sub New()
            Initialize(iId, CType(0, Short))
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub


#Region "Public Properties"

        ''' <summary>
        ''' Nummer Funktion
        ''' </summary>
        Public Property iWas() As Short
            Get
                Return m_iWas
            End Get
            Set(ByVal value As Short)
                m_iWas = value
            End Set
        End Property

        ''' <summary>
        ''' Nummer relevante profile.item (Profil 1,2, Dichtung,PWA,Bauteil,Griff,decken, usw.)
        ''' </summary>
        <CLSCompliant(False)>
        Public Property iId() As Short()
            Get
                Return m_iId
            End Get
            Set(ByVal value As Short())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Rejects any array that does not have exactly six elements, so the field keeps
                ' its declared size.
                If (m_iId.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iId, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Lage relevante item (0=links,1=rechts,2=oben,3=unten)
        ''' </summary>
        Public Property iLage() As Short
            Get
                Return m_iLage
            End Get
            Set(ByVal value As Short)
                m_iLage = value
            End Set
        End Property

#End Region

#Region "IVersionable Members"


        Private Const s_Version As Integer = 1


        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

#End Region

#Region "ITransformatable Members"

        ''' <summary>
        ''' Reads iWas, iId and iLage in the order Serialize writes them. iId keeps its six
        ''' elements, because its setter accepts no other length.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, iWas)
                Utility.Deserialize(stream, iId)
                Utility.Deserialize(stream, iLage)
            Finally
                ' Runs whether or not reading succeeds, so the stream is closed before any
                ' exception propagates.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

#End Region

        Public Function Clone() As TKBFItemEin Implements ISimpleCloneable(Of TKBFItemEin).Clone
            Dim other As New TKBFItemEin()
            other.iWas = Me.iWas
            ' Copies the contents into the array the new instance already owns, so the two items
            ' never share iId.
            Array.Copy(Me.iId, other.iId, Me.iId.Length)
            other.iLage = Me.iLage
            Return other
        End Function

        Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' The size is that of two Shorts plus the whole six-element iId array, matching the
            ' three writes in Serialize.
            Return 0 + _
                   Utility.SizeOf(iWas) + _
                   Utility.SizeOf(iId) + _
                   Utility.SizeOf(iLage)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created with the size SizeOf computes for the three fields written
            ' below.
            Dim stream As New ArchiveStream(SizeOf())
            Dim buffer As Byte() = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(iWas))
                stream.WriteBytes(Utility.Serialize(iId))
                stream.WriteBytes(Utility.Serialize(iLage))
                ' The bytes are taken out before the Finally block closes the stream.
                buffer = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return buffer
        End Function

    End Class

End Namespace
