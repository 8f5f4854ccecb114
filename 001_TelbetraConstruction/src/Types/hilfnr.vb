' Holds two 16-bit numbers, an echtkoord and a single, and converts them to and from a byte array
' via ITransformable. SizeOf, Serialize and Deserialize walk snr, iNr, koord and entf in that
' order, handling koord through its ITransformable form. The byte-array constructor relies on the
' field initializer creating m_koord before the constructor body runs, so Deserialize has an
' object to read into.
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class hilfnr
        Implements ISimpleCloneable(Of hilfnr)
        Implements ITransformable

        Public Sub New()
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub

        Public Property snr() As Int16
            Get
                Return m_snr
            End Get
            Set(ByVal value As Int16)
                m_snr = value
            End Set
        End Property

        Public Property iNr() As Int16
            Get
                Return m_iNr
            End Get
            Set(ByVal value As Int16)
                m_iNr = value
            End Set
        End Property

        Public Property koord() As echtkoord
            Get
                Return m_koord
            End Get
            Set(ByVal value As echtkoord)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Keeps the caller's instance rather than a copy, so both share it afterwards.
                ' Refusing Nothing, together with the field initializer, keeps koord from ever
                ' being Nothing.
                m_koord = value
            End Set
        End Property

        Public Property entf() As Single
            Get
                Return m_entf
            End Get
            Set(ByVal value As Single)
                m_entf = value
            End Set
        End Property

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim ms As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(ms, snr)
                Utility.Deserialize(ms, iNr)
                ' koord sits between iNr and entf in the byte layout, matching the write order in
                ' Serialize.
                Utility.Deserialize(ms, DirectCast(koord, ITransformable))
                Utility.Deserialize(ms, entf)
            Finally
                ms.Flush()
                ms.Close()
            End Try
        End Sub

        ''' <summary>
        ''' koord.Clone() gives the copy its own coordinate object. The other three members are
        ''' value types.
        ''' </summary>
        Public Function Clone() As hilfnr Implements ISimpleCloneable(Of hilfnr).Clone
            Dim tCloned As hilfnr

            tCloned = New hilfnr()
            tCloned.snr = snr
            tCloned.iNr = iNr
            tCloned.koord = koord.Clone()
            tCloned.entf = entf
            Return tCloned

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer
            size = 0
            size += Utility.SizeOf(snr)
            size += Utility.SizeOf(iNr)
            size += Utility.SizeOf(DirectCast(koord, ITransformable))
            size += Utility.SizeOf(entf)
            Return size

        End Function

        ''' <summary>
        ''' The stream is created with SizeOf() as its argument. The array is taken before Finally
        ''' closes the stream, and Finally also runs if a write throws.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ms As New ArchiveStream(SizeOf())
            Dim ar() As Byte = Nothing
            Try
                ms.WriteBytes(Utility.Serialize(snr))
                ms.WriteBytes(Utility.Serialize(iNr))
                ms.WriteBytes(Utility.Serialize(DirectCast(koord, ITransformable)))
                ms.WriteBytes(Utility.Serialize(entf))
                ar = ms.ToArray()
            Finally
                ms.Flush()
                ms.Close()
            End Try
            Return ar

        End Function

        Private Const s_Version As Integer = 1

        Private m_snr As Int16
        Private m_iNr As Int16
        ''' <summary>
        ''' Created here, so every instance has a coordinate before any constructor code runs.
        ''' </summary>
        Private m_koord As New echtkoord()
        Private m_entf As Single

    End Class

End Namespace
