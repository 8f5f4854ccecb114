' Holds one record of a Char, four fixed-width strings and four Single values, and converts it to
' and from a byte array through the ITransformable members. SizeOf adds up the per-field sizes.
' Serialize passes that total to a new ArchiveStream and writes the nine fields in declaration
' order. Deserialize reads the same nine fields back in the same order. Clone rebuilds an
' independent copy through the setters. The field sequence in SizeOf, Serialize and Deserialize is
' the byte layout, so all three must be edited together.
Namespace Types

    Public NotInheritable Class THSstockabdeckung
        Implements ITransformable
        Implements ISimpleCloneable(Of THSstockabdeckung)

        Private m_kz As Char
        ''' <summary>
        ''' Widths are fixed here: 11 for kurzbez, 30 for bez, 5 for abzug and 20 for artnr. Every
        ''' setter rebuilds its value at the field's existing Length.
        ''' </summary>
        Private m_kurzbez As New Text.FixedString(11)
        Private m_bez As New Text.FixedString(30)
        Private m_breite As Single
        Private m_elprf As Single
        Private m_abzug As New Text.FixedString(5)
        Private m_artnr As New Text.FixedString(20)
        Private m_Verschnitt As Single
        Private m_Preis As Single

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The FixedString fields are created by their initializers before this body runs, so
        ''' Deserialize finds them at their declared widths.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

        Public Property kz As Char
            Get
                Return m_kz
            End Get
            Set(ByVal value As Char)
                m_kz = value
            End Set
        End Property

        Public Property kurzbez As Text.FixedString
            Get
                Return m_kurzbez
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Using m_kurzbez.Length rather than the incoming value's length keeps the field
                ' at 11 characters whatever width the caller passes.
                m_kurzbez = New Text.FixedString(m_kurzbez.Length, value)
            End Set
        End Property

        Public Property bez As Text.FixedString
            Get
                Return m_bez
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_bez = New Text.FixedString(m_bez.Length, value)
            End Set
        End Property

        Public Property breite As Single
            Get
                Return m_breite
            End Get
            Set(ByVal value As Single)
                m_breite = value
            End Set
        End Property

        Public Property elprf As Single
            Get
                Return m_elprf
            End Get
            Set(ByVal value As Single)
                m_elprf = value
            End Set
        End Property

        Public Property abzug As Text.FixedString
            Get
                Return m_abzug
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_abzug = New Text.FixedString(m_abzug.Length, value)
            End Set
        End Property

        Public Property artnr As Text.FixedString
            Get
                Return m_artnr
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_artnr = New Text.FixedString(m_artnr.Length, value)
            End Set
        End Property

        Public Property Verschnitt As Single
            Get
                Return m_Verschnitt
            End Get
            Set(ByVal value As Single)
                m_Verschnitt = value
            End Set
        End Property

        Public Property Preis As Single
            Get
                Return m_Preis
            End Get
            Set(ByVal value As Single)
                m_Preis = value
            End Set
        End Property

        ''' <summary>
        ''' Returned by Version only. Neither Serialize nor Deserialize reads or writes it.
        ''' </summary>
        Private Const s_Version As Integer = 1
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim _stream As Framework.IO.ArchiveStream = New Framework.IO.ArchiveStream(transformation)
            ' The order kz, kurzbez, bez, breite, elprf, abzug, artnr, Verschnitt, Preis mirrors
            ' Serialize. Inserting a read elsewhere would shift every later field onto the wrong
            ' bytes.
            Try
                Utility.Deserialize(_stream, kz)
                Utility.Deserialize(_stream, kurzbez)
                Utility.Deserialize(_stream, bez)
                Utility.Deserialize(_stream, breite)
                Utility.Deserialize(_stream, elprf)
                Utility.Deserialize(_stream, abzug)
                Utility.Deserialize(_stream, artnr)
                Utility.Deserialize(_stream, Verschnitt)
                Utility.Deserialize(_stream, Preis)
            Finally
                _stream.Flush()
                _stream.Close()
            End Try
        End Sub

        Public Function Clone() As THSstockabdeckung Implements ISimpleCloneable(Of THSstockabdeckung).Clone
            ' Setting the FixedString values through the With initializer calls each setter, so
            ' the clones are re-wrapped at this class's widths. kz and the Singles are value types
            ' and copy directly.
            Return New THSstockabdeckung With {.kz = Me.kz, .kurzbez = Me.kurzbez.Clone, .bez = Me.bez.Clone, .breite = Me.breite, .elprf = Me.elprf, _
                                               .abzug = Me.abzug.Clone, .artnr = Me.artnr.Clone, .Verschnitt = Me.Verschnitt, .Preis = Me.Preis}
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim _sizeOf As Integer = 0

            ' Must list exactly the fields Serialize writes. Serialize hands this total to the
            ' stream constructor before writing.
            _sizeOf += Utility.SizeOf(kz)
            _sizeOf += Utility.SizeOf(kurzbez)
            _sizeOf += Utility.SizeOf(bez)
            _sizeOf += Utility.SizeOf(breite)
            _sizeOf += Utility.SizeOf(elprf)
            _sizeOf += Utility.SizeOf(abzug)
            _sizeOf += Utility.SizeOf(artnr)
            _sizeOf += Utility.SizeOf(Verschnitt)
            _sizeOf += Utility.SizeOf(Preis)

            Return _sizeOf
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' SizeOf is evaluated here, before any field is written.
            Dim _stream As Framework.IO.ArchiveStream = New Framework.IO.ArchiveStream(SizeOf)
            Dim _returnValue As Byte() = Nothing
            Try
                _stream.WriteBytes(Utility.Serialize(kz))
                _stream.WriteBytes(Utility.Serialize(kurzbez))
                _stream.WriteBytes(Utility.Serialize(bez))
                _stream.WriteBytes(Utility.Serialize(breite))
                _stream.WriteBytes(Utility.Serialize(elprf))
                _stream.WriteBytes(Utility.Serialize(abzug))
                _stream.WriteBytes(Utility.Serialize(artnr))
                _stream.WriteBytes(Utility.Serialize(Verschnitt))
                _stream.WriteBytes(Utility.Serialize(Preis))

                ' Taken inside Try so the bytes are read out before Finally closes the stream. On
                ' a failed write, the exception skips the Return.
                _returnValue = _stream.ToArray
            Finally
                _stream.Flush()
                _stream.Close()
            End Try
            Return _returnValue
        End Function
    End Class

End Namespace
