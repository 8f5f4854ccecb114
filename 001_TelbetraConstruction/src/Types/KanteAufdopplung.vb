' Holds one edge record made of a coordinate, a short and a character, and converts it to and from
' a byte array through ArchiveStream. Serialize sizes its stream with SizeOf and writes the three
' members in a fixed order. Deserialize reads them back in that same order, so both lists must
' stay aligned. Clone copies the coordinate through its own Clone.
#Region "Imports directives"
Imports Telbetra.Framework.IO
#End Region

Namespace Types
    Public NotInheritable Class KanteAufdopplung
        Implements ISimpleCloneable(Of KanteAufdopplung)
        Implements ITransformable

#Region "Constants & Variables"

        ''' <summary>
        ''' Starts as a fresh coordinate so tKoord is never Nothing, and the setter keeps that rule.
        ''' </summary>
        Private m_tKoord As New echtkoord()

        Private Const s_Version As Integer = 1

#End Region

#Region "Properties"

        Public Property tKoord As echtkoord
            Get
                Return m_tKoord
            End Get
            Set(value As echtkoord)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_tKoord = value
            End Set
        End Property

        Public Property iPtr As Short
        Public Property sTyp As Char

#End Region

#Region "Constructors"

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Fills the members from bytes made by Serialize; field initializers have already run, so
        ''' tKoord exists when Deserialize uses it.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Deserialize(transformation)
        End Sub


#End Region

#Region "ITransformable Members"

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize

            Dim strm As New ArchiveStream(transformation)

            ' Read order must match Serialize: coordinate, then iPtr, then sTyp. Finally closes
            ' the stream even when a read throws.
            Try
                Utility.Deserialize(strm, tKoord)
                Utility.Deserialize(strm, iPtr)
                Utility.Deserialize(strm, sTyp)
            Finally
                strm.Flush()
                strm.Close()
            End Try

        End Sub

#End Region

#Region "ISimpleCloneable(Of KanteAufdopplung) Members"

        Public Function Clone() As KanteAufdopplung Implements ISimpleCloneable(Of KanteAufdopplung).Clone
            Dim neu As New KanteAufdopplung() With {
                .tKoord = tKoord.Clone(),
                .iPtr = iPtr,
                .sTyp = sTyp
            }
            Return neu
        End Function

#End Region

#Region "ITransformable Methods"

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 +
                Utility.SizeOf(tKoord) +
                Utility.SizeOf(iPtr) +
                Utility.SizeOf(sTyp)
        End Function


        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            ' The stream starts with the capacity from SizeOf, which is the sum of the three
            ' member sizes.
            Dim strm As New ArchiveStream(SizeOf())
            Dim data As Byte() = Nothing

            Try
                strm.WriteBytes(Utility.Serialize(tKoord))
                strm.WriteBytes(Utility.Serialize(iPtr))
                strm.WriteBytes(Utility.Serialize(sTyp))
                data = strm.ToArray()
            Finally
                strm.Flush()
                strm.Close()
            End Try

            Return data
        End Function


#End Region
    End Class
End Namespace
