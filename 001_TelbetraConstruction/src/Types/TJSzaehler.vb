' Holds four Short values for a system entry number, its variant, an operating type and a colour,
' and converts them to and from a byte buffer through ArchiveStream. Serialize creates its stream
' with the size from SizeOf and writes the fields in a fixed order. Deserialize, which the
' byte-array constructor also calls, reads them back in that same order. SizeOf, Serialize and
' Deserialize must therefore list the same fields in the same sequence. Clone copies the four
' values into a new instance.
Option Strict On
Option Explicit On

Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Zähler zu jalousie ausf
    ''' </summary>
    Public NotInheritable Class TJSzaehler
        Implements ISimpleCloneable(Of TJSzaehler)
        Implements ITransformable

        ''' <summary>
        ''' Nummer zugehöriges jalousie system item
        ''' </summary>
        Private m_iSys As Short

        ''' <summary>
        ''' Nummer zugehörige jalousie system item ausf
        ''' </summary>
        Private m_iSysAusf As Short

        ''' <summary>
        ''' Bedienart (0=keine, 1=Gurt, 2=Kettenwiderstand, 3=Stellnocken) (VALUES?)
        ''' </summary>
        Private m_iBedArt As Short

        ''' <summary>
        ''' Farbe
        ''' </summary>
        Private m_iFarbe As Short

        ''' <summary>
        ''' All four fields keep the Short default of zero.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Decoding depends entirely on the buffer having been laid out by Serialize, field by
        ''' field in its order.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

        ''' <summary>
        ''' Item
        ''' </summary>
        ''' <value>Nummer zugehöriges jalousie system item</value>
        ''' <returns>Nummer zugehöriges jalousie system item</returns>
        Public Property iSys() As Short
            Get
                Return m_iSys
            End Get
            Set(ByVal value As Short)
                m_iSys = value
            End Set
        End Property

        ''' <summary>
        ''' Unteritem
        ''' </summary>
        ''' <value>Nummer zugehörige jalousie system item ausf</value>
        ''' <returns>Nummer zugehörige jalousie system item ausf</returns>
        Public Property iSysAusf() As Short
            Get
                Return m_iSysAusf
            End Get
            Set(ByVal value As Short)
                m_iSysAusf = value
            End Set
        End Property

        ''' <summary>
        ''' Bedienart (0=keine, 1=Gurt, 2=Kettenwiderstand, 3=Stellnocken) (VALUES?)
        ''' </summary>
        Public Property iBedArt() As Short
            Get
                Return m_iBedArt
            End Get
            Set(ByVal value As Short)
                m_iBedArt = value
            End Set
        End Property

        ''' <summary>
        ''' Farbe
        ''' </summary>
        Public Property iFarbe() As Short
            Get
                Return m_iFarbe
            End Get
            Set(ByVal value As Short)
                m_iFarbe = value
            End Set
        End Property

#Region "IVersionable Members"


        ''' <summary>
        ''' This number is reported only through Version. The bytes written by Serialize carry no
        ''' version of their own.
        ''' </summary>
        Private Const s_Version As Integer = 1


        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

#End Region

#Region "ITransformatable Members"

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                ' The fields are read in the order Serialize writes them: iSys, iSysAusf, iBedArt,
                ' iFarbe. Swapping two lines here would put one field's value into another.
                Utility.Deserialize(stream, iSys)
                Utility.Deserialize(stream, iSysAusf)
                Utility.Deserialize(stream, iBedArt)
                Utility.Deserialize(stream, iFarbe)
            Finally
                ' Runs whether or not reading succeeds, so the stream is flushed and closed even
                ' when an exception leaves later fields unread. The exception still reaches the
                ' caller.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

#End Region

        Public Function Clone() As TJSzaehler Implements ISimpleCloneable(Of TJSzaehler).Clone
            ' Every field is a value type, so copying them one by one in an object initializer
            ' yields a fully independent copy.
            Return New TJSzaehler() With { _
                .iSys = Me.iSys, _
                .iSysAusf = Me.iSysAusf, _
                .iBedArt = Me.iBedArt, _
                .iFarbe = Me.iFarbe _
            }
        End Function

        Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' The result is four times the size Utility.SizeOf reports for one Short, since all
            ' four fields are Short. Serialize uses this total as its stream size.
            Return 0 + _
                   Utility.SizeOf(iSys) + _
                   Utility.SizeOf(iSysAusf) + _
                   Utility.SizeOf(iBedArt) + _
                   Utility.SizeOf(iFarbe)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created with the size SizeOf expects for exactly the four fields
            ' written below.
            Dim stream As New ArchiveStream(SizeOf())
            Dim buffer As Byte() = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(iSys))
                stream.WriteBytes(Utility.Serialize(iSysAusf))
                stream.WriteBytes(Utility.Serialize(iBedArt))
                stream.WriteBytes(Utility.Serialize(iFarbe))
                ' The bytes are taken out before the Finally block closes the stream. If writing
                ' throws, the exception propagates and the Return is never reached.
                buffer = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return buffer
        End Function
    End Class

End Namespace
