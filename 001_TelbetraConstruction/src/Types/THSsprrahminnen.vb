' Holds one record of four fixed-width strings and two Single values, and turns it into a byte
' array and back through the ITransformable members. Serialize creates an ArchiveStream from
' SizeOf and writes the fields in declaration order. Deserialize reads them back from the given
' bytes in that same order. The field lists in SizeOf, Serialize and Deserialize must therefore
' change together whenever a field is added, removed or reordered.
Namespace Types

    Public NotInheritable Class THSsprrahminnen
        Implements ITransformable
        Implements ISimpleCloneable(Of THSsprrahminnen)

        ''' <summary>
        ''' Each FixedString gets its width here (11, 8, 3 and 3). The setters below reuse that
        ''' Length, so no width changes after construction.
        ''' </summary>
        Private m_profnr As New Text.FixedString(11)
        Private m_skizze As New Text.FixedString(8)
        Private m_sPrgNr As New Text.FixedString(3)
        Private m_eZuBrHobel As Single
        Private m_emkette As Single
        Private m_sKantForm As New Text.FixedString(3)

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Field initializers run before this body, so every FixedString field already exists at
        ''' its width when Deserialize fills it from the bytes.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

        Public Property profnr As Text.FixedString
            Get
                Return m_profnr
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The value is wrapped in a new FixedString built with the current field's Length.
                ' An assigned value of another width therefore leaves this field at 11.
                m_profnr = New Text.FixedString(m_profnr.Length, value)
            End Set
        End Property

        Public Property skizze As Text.FixedString
            Get
                Return m_skizze
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_skizze = New Text.FixedString(m_skizze.Length, value)
            End Set
        End Property

        Public Property sPrgNr As Text.FixedString
            Get
                Return m_sPrgNr
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sPrgNr = New Text.FixedString(m_sPrgNr.Length, value)
            End Set
        End Property

        Public Property eZuBrHobel As Single
            Get
                Return m_eZuBrHobel
            End Get
            Set(ByVal value As Single)
                m_eZuBrHobel = value
            End Set
        End Property

        Public Property emkette As Single
            Get
                Return m_emkette
            End Get
            Set(ByVal value As Single)
                m_emkette = value
            End Set
        End Property

        Public Property sKantForm As Text.FixedString
            Get
                Return m_sKantForm
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sKantForm = New Text.FixedString(m_sKantForm.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Returned by Version. Serialize does not write it into the bytes.
        ''' </summary>
        Private Const s_Version As Integer = 1
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim _stream As Framework.IO.ArchiveStream = New Framework.IO.ArchiveStream(transformation)
            ' Reads must follow the write order in Serialize exactly: profnr, skizze, sPrgNr,
            ' eZuBrHobel, emkette, sKantForm. Swapping two lines would put one field's bytes into
            ' another.
            Try
                Utility.Deserialize(_stream, profnr)
                Utility.Deserialize(_stream, skizze)
                Utility.Deserialize(_stream, sPrgNr)
                Utility.Deserialize(_stream, eZuBrHobel)
                Utility.Deserialize(_stream, emkette)
                Utility.Deserialize(_stream, sKantForm)
            Finally
                _stream.Flush()
                _stream.Close()
            End Try
        End Sub

        Public Function Clone() As THSsprrahminnen Implements ISimpleCloneable(Of THSsprrahminnen).Clone
            ' The With initializer goes through each setter, so every cloned FixedString is
            ' re-wrapped at this class's field width. The Singles are copied by value.
            Return New THSsprrahminnen With {.profnr = Me.profnr.Clone, .skizze = Me.skizze.Clone, .sPrgNr = Me.sPrgNr.Clone, .eZuBrHobel = Me.eZuBrHobel, _
                                            .emkette = Me.emkette, .sKantForm = Me.sKantForm.Clone}
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim _sizeOf As Integer = 0

            ' Covers the same fields, in the same order, that Serialize writes. Serialize passes
            ' this total to the stream constructor.
            _sizeOf += Utility.SizeOf(profnr)
            _sizeOf += Utility.SizeOf(skizze)
            _sizeOf += Utility.SizeOf(sPrgNr)
            _sizeOf += Utility.SizeOf(eZuBrHobel)
            _sizeOf += Utility.SizeOf(emkette)
            _sizeOf += Utility.SizeOf(sKantForm)

            Return _sizeOf
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim _stream As Framework.IO.ArchiveStream = New Framework.IO.ArchiveStream(SizeOf)
            Dim _returnValue As Byte() = Nothing
            Try
                _stream.WriteBytes(Utility.Serialize(profnr))
                _stream.WriteBytes(Utility.Serialize(skizze))
                _stream.WriteBytes(Utility.Serialize(sPrgNr))
                _stream.WriteBytes(Utility.Serialize(eZuBrHobel))
                _stream.WriteBytes(Utility.Serialize(emkette))
                _stream.WriteBytes(Utility.Serialize(sKantForm))

                ' ToArray is taken before Close runs in Finally. If a write throws, the exception
                ' propagates and Return is never reached.
                _returnValue = _stream.ToArray
            Finally
                _stream.Flush()
                _stream.Close()
            End Try
            Return _returnValue
        End Function
    End Class

End Namespace
