' Holds a single position record of three Int16/Char pairs plus a Single, and converts it to and
' from a byte array through ArchiveStream. Serialize sizes the stream with SizeOf and writes the
' seven fields in a fixed order. Deserialize, which the byte-array constructor also calls, reads
' them back in exactly that order, so the three member lists must be changed together. Version
' reports the constant 1 for this layout, and Clone makes a field-by-field copy that is fully
' independent because every field is a value type.
Namespace Types

    '=======================================================================================
    '	SprosseEinzelPosition
    '=======================================================================================
    Public NotInheritable Class SprosseEinzelPosition
        Inherits Object
        Implements ISimpleCloneable(Of SprosseEinzelPosition)
        Implements ITransformable

        '-----------------------------------------------------------------------------------
        '   Klassenspezifische Konstanten
        '-----------------------------------------------------------------------------------
        Private Const s_Version As Int32 = 1

        '-----------------------------------------------------------------------------------
        '   Member
        '-----------------------------------------------------------------------------------
        Dim m_iWas As Int16
        Dim m_sWasNr As Char
        Dim m_iWasBer As Int16
        Dim m_sWasBerNr As Char
        Dim m_iSnr As Int16
        Dim m_sSnrNr As Char
        Dim m_eRelAbst As Single

        '-----------------------------------------------------------------------------------
        '   Konstruktoren
        '-----------------------------------------------------------------------------------
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Fills every field from the given bytes; the bytes must have been produced by Serialize
        ''' in the same field order, otherwise values land in the wrong properties.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Me.Deserialize(transformation)
        End Sub

        '-----------------------------------------------------------------------------------
        '   Eigenschaften
        '-----------------------------------------------------------------------------------
        Public Property iWas() As Int16
            Get
                Return m_iWas
            End Get
            Set(ByVal Value As Int16)
                m_iWas = Value
            End Set
        End Property

        Public Property sWasNr() As Char
            Get
                Return m_sWasNr
            End Get
            Set(ByVal Value As Char)
                m_sWasNr = Value
            End Set
        End Property

        Public Property iWasBer() As Int16
            Get
                Return m_iWasBer
            End Get
            Set(ByVal Value As Int16)
                m_iWasBer = Value
            End Set
        End Property

        Public Property sWasBerNr() As Char
            Get
                Return m_sWasBerNr
            End Get
            Set(ByVal Value As Char)
                m_sWasBerNr = Value
            End Set
        End Property

        Public Property iSnr() As Int16
            Get
                Return m_iSnr
            End Get
            Set(ByVal Value As Int16)
                m_iSnr = Value
            End Set
        End Property

        Public Property sSnrNr() As Char
            Get
                Return m_sSnrNr
            End Get
            Set(ByVal Value As Char)
                m_sSnrNr = Value
            End Set
        End Property

        Public Property eRelAbst() As Single
            Get
                Return m_eRelAbst
            End Get
            Set(ByVal Value As Single)
                m_eRelAbst = Value
            End Set
        End Property

        '-----------------------------------------------------------------------------------
        '   Member von ITransformable
        '-----------------------------------------------------------------------------------
        Public ReadOnly Property Version() As Int32 Implements ITransformable.Version
            Get
                ' The layout read and written below is tied to this constant, so changing the
                ' field order or types leaves it at 1 unless it is raised here.
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim data As Telbetra.Framework.IO.ArchiveStream = New Telbetra.Framework.IO.ArchiveStream(transformation)
            Try
                ' Each property is passed as the target argument; when that parameter is ByRef,
                ' Visual Basic writes the read value back through the property setter after the
                ' call returns. The order Int16, Char, Int16, Char, Int16, Char, Single matches
                ' Serialize.
                Utility.Deserialize(Of Int16)(data, Me.iWas)
                Utility.Deserialize(Of Char)(data, Me.sWasNr)
                Utility.Deserialize(Of Int16)(data, Me.iWasBer)
                Utility.Deserialize(Of Char)(data, Me.sWasBerNr)
                Utility.Deserialize(Of Int16)(data, Me.iSnr)
                Utility.Deserialize(Of Char)(data, Me.sSnrNr)
                Utility.Deserialize(Of Single)(data, Me.eRelAbst)

            Finally
                ' Runs whether or not a read throws, so the stream is closed even on truncated or
                ' malformed input; the exception itself still propagates to the caller.
                data.Flush()
                data.Close()
            End Try
        End Sub

        '-----------------------------------------------------------------------------------
        '   Members von ISimpleCloneable(Of SprosseEinzelPosition)
        '-----------------------------------------------------------------------------------
        Public Function Clone() As SprosseEinzelPosition Implements ISimpleCloneable(Of SprosseEinzelPosition).Clone
            ' Goes through the public setters, which store values unchanged, so the copy holds the
            ' same seven values as the original.
            Dim data As New SprosseEinzelPosition()

            data.iWas = Me.iWas
            data.sWasNr = Me.sWasNr
            data.iWasBer = Me.iWasBer
            data.sWasBerNr = Me.sWasBerNr
            data.iSnr = Me.iSnr
            data.sSnrNr = Me.sSnrNr
            data.eRelAbst = Me.eRelAbst

            Return data
        End Function

        '-----------------------------------------------------------------------------------
        '   Members von ITransformable
        '-----------------------------------------------------------------------------------

        Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
            ' Serialize uses this sum as the stream's initial size, so it must cover the same
            ' fields, in the same types, that Serialize writes.
            Dim size As Int32 = 0

            size += Utility.SizeOf(Of Int16)(Me.iWas)
            size += Utility.SizeOf(Of Char)(Me.sWasNr)
            size += Utility.SizeOf(Of Int16)(Me.iWasBer)
            size += Utility.SizeOf(Of Char)(Me.sWasBerNr)
            size += Utility.SizeOf(Of Int16)(Me.iSnr)
            size += Utility.SizeOf(Of Char)(Me.sSnrNr)
            size += Utility.SizeOf(Of Single)(Me.eRelAbst)

            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim data As Telbetra.Framework.IO.ArchiveStream = New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf)
            Dim result As Byte() = Nothing
            Try
                ' The write order must stay identical to the read order in Deserialize; swapping a
                ' pair here would make Deserialize fill the wrong properties.
                data.WriteBytes(Utility.Serialize(Of Int16)(Me.iWas))
                data.WriteBytes(Utility.Serialize(Of Char)(Me.sWasNr))
                data.WriteBytes(Utility.Serialize(Of Int16)(Me.iWasBer))
                data.WriteBytes(Utility.Serialize(Of Char)(Me.sWasBerNr))
                data.WriteBytes(Utility.Serialize(Of Int16)(Me.iSnr))
                data.WriteBytes(Utility.Serialize(Of Char)(Me.sSnrNr))
                data.WriteBytes(Utility.Serialize(Of Single)(Me.eRelAbst))

                ' result is set only after all seven writes succeed; if a write throws, the
                ' Finally block still closes the stream and the exception leaves the method, so
                ' Nothing is never returned normally.
                result = data.ToArray
            Finally
                data.Flush()
                data.Close()
            End Try
            Return result
        End Function

    End Class 'SprosseEinzelPosition

End Namespace
