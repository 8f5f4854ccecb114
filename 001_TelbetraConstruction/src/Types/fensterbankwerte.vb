' Holds five Single values and converts them to and from a byte array through ArchiveStream,
' besides copying them. Serialize allocates the stream from SizeOf and writes the values in
' declaration order. Deserialize reads them back in that same order, and SizeOf counts the same
' five, so the three lists must be kept in step. The byte constructor is a new instance plus
' Deserialize, and the default constructor leaves every value at 0.
Imports Telbetra.Framework.IO


Namespace Types
    ''' <summary>
    ''' Provides values originally from FIX directory for each defined Nut- und Rollenbank type.
    ''' </summary>
    Public NotInheritable Class fensterbankwerte
        Implements ITransformable, ISimpleCloneable(Of fensterbankwerte)


#Region "Private Fields"
        Private m_hoeheaussen As Single
        Private m_tiefeaussen As Single
        Private m_hoeheinnen As Single
        Private m_tiefeinnen As Single
        Private m_nuttiefe As Single
        ''' <summary>
        ''' Reported by Version; not part of the bytes written by Serialize.
        ''' </summary>
        Private Const s_Version As Integer = 1
#End Region


#Region "Public Properties"
        Public Property hoeheaussen() As Single
            Get
                Return m_hoeheaussen
            End Get

            Set(ByVal value As Single)
                m_hoeheaussen = value
            End Set
        End Property


        Public Property tiefeaussen() As Single
            Get
                Return m_tiefeaussen
            End Get

            Set(ByVal value As Single)
                m_tiefeaussen = value
            End Set
        End Property


        Public Property hoeheinnen() As Single
            Get
                Return m_hoeheinnen
            End Get

            Set(ByVal value As Single)
                m_hoeheinnen = value
            End Set
        End Property


        Public Property tiefeinnen() As Single
            Get
                Return m_tiefeinnen
            End Get

            Set(ByVal value As Single)
                m_tiefeinnen = value
            End Set
        End Property


        Public Property nuttiefe() As Single
            Get
                Return m_nuttiefe
            End Get

            Set(ByVal value As Single)
                m_nuttiefe = value
            End Set
        End Property
#End Region


#Region "Public Constructors"
        Public Sub New()
        End Sub


        Public Sub New(ByVal transformation() As Byte)
            ' Fills the new instance from the bytes; anything Deserialize throws surfaces from
            ' this constructor.
            Deserialize(transformation)
        End Sub
#End Region


#Region "Implemented Interfaces"

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property


        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim archive As New ArchiveStream(transformation)

            ' All five values share the Single type, so a read-order mistake would not fail but
            ' would put values into the wrong property; keep this order equal to Serialize.
            Try
                Utility.Deserialize(archive, hoeheaussen)
                Utility.Deserialize(archive, tiefeaussen)
                Utility.Deserialize(archive, hoeheinnen)
                Utility.Deserialize(archive, tiefeinnen)
                Utility.Deserialize(archive, nuttiefe)
            Finally
                ' Runs on success and on failure, releasing the stream before any exception moves
                ' on.
                archive.Flush()
                archive.Close()
            End Try
        End Sub

#End Region


#Region "Public Methods"
        Public Function Clone() As fensterbankwerte Implements ISimpleCloneable(Of fensterbankwerte).Clone
            Dim result As New fensterbankwerte

            ' Every field is a value type, so these assignments give a fully independent copy.
            result.hoeheaussen = hoeheaussen
            result.tiefeaussen = tiefeaussen
            result.hoeheinnen = hoeheinnen
            result.tiefeinnen = tiefeinnen
            result.nuttiefe = nuttiefe

            Return result
        End Function


        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Counts the same five fields written by Serialize; the sum is the stream capacity
            ' there.
            Dim result As Integer = 0

            result += Utility.SizeOf(hoeheaussen)
            result += Utility.SizeOf(tiefeaussen)
            result += Utility.SizeOf(hoeheinnen)
            result += Utility.SizeOf(tiefeinnen)
            result += Utility.SizeOf(nuttiefe)

            Return result
        End Function


        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim archive As New ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing

            Try
                archive.WriteBytes(Utility.Serialize(hoeheaussen))
                archive.WriteBytes(Utility.Serialize(tiefeaussen))
                archive.WriteBytes(Utility.Serialize(hoeheinnen))
                archive.WriteBytes(Utility.Serialize(tiefeinnen))
                archive.WriteBytes(Utility.Serialize(nuttiefe))
                ' Taken only after all five writes; an exception skips it, and the function then
                ' returns nothing.
                result = archive.ToArray()
            Finally
                archive.Flush()
                archive.Close()
            End Try

            Return result
        End Function
#End Region

    End Class
End Namespace
