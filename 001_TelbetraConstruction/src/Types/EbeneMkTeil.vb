' Holds ten parameters (two Char codes, an Integer and seven Single measures) and converts them to
' and from a byte array. Serialize sizes an ArchiveStream with SizeOf and writes the fields from
' sKenn to sBock. Deserialize, used by the byte-array constructor, reads them back in that same
' order, and Clone copies them one by one. Adding or moving a field means changing Deserialize,
' SizeOf, Serialize and Clone together.
Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Parameter für die Anlage einer Ebene/Stulpgeradensegment (Blendrahmen/Flügel)
    ''' </summary>
    ''' <remarks>EE-Fall 12416</remarks>
    Public NotInheritable Class EbeneMkTeil
        Implements ISimpleCloneable(Of EbeneMkTeil)
        Implements ITransformable

        ''' <summary>
        ''' Exposed only through Version; the bytes Serialize produces carry no version number.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public Sub New()
        End Sub ' New

        ''' <summary>
        ''' Expects the layout Serialize produces. A buffer written in another field order puts
        ''' values into the wrong fields.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub ' New

        Public Property sKenn As Char

        Public Property lLSPnr As Integer

        Public Property eAchse As Single

        Public Property eBreite As Single

        Public Property eFalzL As Single

        Public Property eFalzR As Single

        Public Property eKoppl As Single

        Public Property eKoordL As Single

        Public Property eKoordR As Single

        Public Property sBock As Char

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' The read order is the byte layout: sKenn, then lLSPnr, then the seven Single values from
        ''' eAchse to eKoordR, then sBock. Finally flushes and closes the stream even when a read
        ''' throws.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim strm As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(strm, sKenn)
                Utility.Deserialize(strm, lLSPnr)
                Utility.Deserialize(strm, eAchse)
                Utility.Deserialize(strm, eBreite)
                Utility.Deserialize(strm, eFalzL)
                Utility.Deserialize(strm, eFalzR)
                Utility.Deserialize(strm, eKoppl)
                Utility.Deserialize(strm, eKoordL)
                Utility.Deserialize(strm, eKoordR)
                Utility.Deserialize(strm, sBock)
            Finally
                strm.Flush()
                strm.Close()
            End Try
        End Sub ' Deserialize

        ''' <summary>
        ''' Every field is a value type, so this member-wise copy shares nothing with the source.
        ''' </summary>
        Public Function Clone() As EbeneMkTeil Implements ISimpleCloneable(Of EbeneMkTeil).Clone
            Return New EbeneMkTeil() With {
                .sKenn = sKenn,
                .lLSPnr = lLSPnr,
                .eAchse = eAchse,
                .eBreite = eBreite,
                .eFalzL = eFalzL,
                .eFalzR = eFalzR,
                .eKoppl = eKoppl,
                .eKoordL = eKoordL,
                .eKoordR = eKoordR,
                .sBock = sBock
            }
        End Function ' Clone

        ''' <summary>
        ''' Sizes every field Serialize writes, in the same order. The total becomes the initial
        ''' size of the stream there.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 +
                   Utility.SizeOf(sKenn) +
                   Utility.SizeOf(lLSPnr) +
                   Utility.SizeOf(eAchse) +
                   Utility.SizeOf(eBreite) +
                   Utility.SizeOf(eFalzL) +
                   Utility.SizeOf(eFalzR) +
                   Utility.SizeOf(eKoppl) +
                   Utility.SizeOf(eKoordL) +
                   Utility.SizeOf(eKoordR) +
                   Utility.SizeOf(sBock)
        End Function ' SizeOf

        ''' <summary>
        ''' Any exception still closes the stream in Finally and propagates past Return.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim strm As New ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing
            Try
                strm.WriteBytes(Utility.Serialize(sKenn))
                strm.WriteBytes(Utility.Serialize(lLSPnr))
                strm.WriteBytes(Utility.Serialize(eAchse))
                strm.WriteBytes(Utility.Serialize(eBreite))
                strm.WriteBytes(Utility.Serialize(eFalzL))
                strm.WriteBytes(Utility.Serialize(eFalzR))
                strm.WriteBytes(Utility.Serialize(eKoppl))
                strm.WriteBytes(Utility.Serialize(eKoordL))
                strm.WriteBytes(Utility.Serialize(eKoordR))
                strm.WriteBytes(Utility.Serialize(sBock))
                result = strm.ToArray()
            Finally
                strm.Flush()
                strm.Close()
            End Try
            Return result
        End Function ' Serialize

    End Class ' EbeneMkTeil

End Namespace ' Telbetra.Construction.Types
