' Holds a fixed-width string and a Single, and converts them to and from a byte array. Serialize
' writes sArtNr and then eLfm into an ArchiveStream constructed with the byte count from SizeOf.
' Deserialize reads them back in that same order, and the byte-array constructor also reaches it.
' A field added to one of these three methods has to be added at the same place in the other two.
' Clone builds a separate instance with a cloned string.
Imports Telbetra.Construction.IO
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class TVorlegeband : Implements ISimpleCloneable(Of TVorlegeband), ITransformable

#Region " m_sArtNr - Property "

        Private m_sArtNr As New FixedString(20)

        Public Property sArtNr() As FixedString
            Get
                Return m_sArtNr
            End Get
            Set(value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Passes the existing length, 20 from the initializer, with the new value, so a
                ' new FixedString of the field's own length is stored instead of the caller's
                ' object.
                m_sArtNr = New FixedString(m_sArtNr.Length, value)
            End Set
        End Property

#End Region

#Region " m_eLfm - Property "

        Private m_eLfm As Single

        Public Property eLfm() As Single
            Get
                Return m_eLfm
            End Get
            Set(value As Single)
                m_eLfm = value
            End Set
        End Property

#End Region

#Region " Constructors "

        Public Sub New()
            ' Nothing to do here
        End Sub

        Public Sub New(ByVal transformation As Byte())
            MyBase.New()

            ' The array has to come from Serialize of this same two-field layout, because the
            ' reads follow the write order.
            Deserialize(transformation)
        End Sub

#End Region

#Region " ITransformable Members "

        Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return TVorlegeband.s_Version
            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            Dim stream As New ArchiveStream(transformation)
            Try

                Utility.Deserialize(stream, sArtNr)
                Utility.Deserialize(stream, eLfm)

            Finally

                ' This runs in Finally, so the stream is closed even when a read throws.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Clone() As TVorlegeband Implements ISimpleCloneable(Of TVorlegeband).Clone

            Return New TVorlegeband With { _
              .sArtNr = sArtNr.Clone, _
              .eLfm = eLfm _
            }
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 _
                + Utility.SizeOf(sArtNr) _
                + Utility.SizeOf(eLfm) _
                + 0
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            With New ArchiveStream(SizeOf)
                Dim retv As Byte() = Nothing
                Try

                    .WriteBytes(Utility.Serialize(sArtNr))
                    .WriteBytes(Utility.Serialize(eLfm))

                    ' The bytes are taken inside the Try, before Finally closes the stream. If a
                    ' write throws, the exception propagates and no array is returned.
                    retv = .ToArray

                Finally

                    .Flush()
                    .Close()
                End Try

                Return retv
            End With
        End Function

#End Region

    End Class
End Namespace
