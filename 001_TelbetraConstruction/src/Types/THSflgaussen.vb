' Holds one fixed-layout record and turns it into bytes and back through ITransformable. The
' record is a character, a short integer, three fixed-length strings, seven Single values and one
' more fixed-length string. Serialize asks SizeOf for the total size, writes each field through
' Utility.Serialize into an ArchiveStream and returns the bytes. Deserialize reads the fields from
' a byte array in the same order through Utility.Deserialize. The field order shared by
' Deserialize, SizeOf and Serialize is the byte layout, so these three and Clone must list the
' same fields in the same order. FixedString fields keep their declared widths, because every
' setter rebuilds the value at the field's current length.
Option Compare Binary
Option Explicit On
Option Strict On
Option Infer Off

Namespace Types

    Public NotInheritable Class THSflgaussen

        Implements ISimpleCloneable(Of THSflgaussen), Global.Telbetra.Construction.ITransformable

        Private m_kz As Global.System.Char

        Private m_iKenn As Global.System.Int16

        ''' <summary>
        ''' Width 11 is chosen only here. The setter passes m_profnr.Length to the new FixedString,
        ''' so this width stays for the life of the object.
        ''' </summary>
        Private m_profnr As Global.Telbetra.Construction.Text.FixedString = New Global.Telbetra.Construction.Text.FixedString(11)

        ''' <summary>
        ''' Width 8, kept by the skizze setter in the same way.
        ''' </summary>
        Private m_skizze As Global.Telbetra.Construction.Text.FixedString = New Global.Telbetra.Construction.Text.FixedString(8)

        ''' <summary>
        ''' Width 3, kept by the sPrgNr setter in the same way.
        ''' </summary>
        Private m_sPrgNr As Global.Telbetra.Construction.Text.FixedString = New Global.Telbetra.Construction.Text.FixedString(3)

        Private m_eZuBrHobel As Global.System.Single

        Private m_ebeschl As Global.System.Single

        Private m_ebld As Global.System.Single

        Private m_estulp As Global.System.Single

        Private m_eVbDiffA As Global.System.Single

        Private m_eVbDiffI As Global.System.Single

        Private m_zakurz As Global.System.Single

        ''' <summary>
        ''' Width 3, kept by the sKantForm setter; this is the last field that the byte methods
        ''' handle.
        ''' </summary>
        Private m_sKantForm As Global.Telbetra.Construction.Text.FixedString = New Global.Telbetra.Construction.Text.FixedString(3)

        ''' <summary>
        ''' Constant returned by Version for every instance. The byte layout comes from the order of
        ''' calls in Deserialize, SizeOf and Serialize, not from this number. A change to that order
        ''' does not change this value unless it is edited here too.
        ''' </summary>
        Private Const s_Version As Global.System.Int32 = 1

        ''' <summary>
        ''' The body is empty, but the field initializers run in this constructor. Every FixedString
        ''' field therefore exists at its declared width, and the numeric fields are zero.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(ByVal transformation As Global.System.Byte())
            ' MyClass.New runs the field initializers before Deserialize. The FixedString fields
            ' therefore already hold instances of widths 11, 8, 3 and 3 when the archive is read
            ' into the properties.
            MyClass.New()
            Me.Deserialize(transformation)
        End Sub

        Public Property kz As Global.System.Char
            Get
                Return Me.m_kz
            End Get
            Set(ByVal value As Global.System.Char)
                Me.m_kz = value
            End Set
        End Property

        Public Property iKenn As Global.System.Int16
            Get
                Return Me.m_iKenn
            End Get
            Set(ByVal value As Global.System.Int16)
                Me.m_iKenn = value
            End Set
        End Property

        Public Property profnr As Global.Telbetra.Construction.Text.FixedString
            Get
                Return Me.m_profnr
            End Get
            Set(ByVal value As Global.Telbetra.Construction.Text.FixedString)
                ' Nothing is rejected before the field is touched, so a failed set leaves the old
                ' value in place.
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If

                ' A new FixedString is built at the existing length instead of storing value. An
                ' 11-wide field stays 11 wide whatever width the caller's string has. The getter,
                ' by contrast, hands back the field instance itself.
                Me.m_profnr = New Global.Telbetra.Construction.Text.FixedString(Me.m_profnr.Length, value)
            End Set
        End Property

        Public Property skizze As Global.Telbetra.Construction.Text.FixedString
            Get
                Return Me.m_skizze
            End Get
            Set(ByVal value As Global.Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If

                ' Same rule as profnr, so the field stays 8 wide.
                Me.m_skizze = New Global.Telbetra.Construction.Text.FixedString(Me.m_skizze.Length, value)
            End Set
        End Property

        Public Property sPrgNr As Global.Telbetra.Construction.Text.FixedString
            Get
                Return Me.m_sPrgNr
            End Get
            Set(ByVal value As Global.Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If

                ' Same rule, so the field stays 3 wide.
                Me.m_sPrgNr = New Global.Telbetra.Construction.Text.FixedString(Me.m_sPrgNr.Length, value)
            End Set
        End Property

        Public Property eZuBrHobel As Global.System.Single
            Get
                Return Me.m_eZuBrHobel
            End Get
            Set(ByVal value As Global.System.Single)
                Me.m_eZuBrHobel = value
            End Set
        End Property

        Public Property ebeschl As Global.System.Single
            Get
                Return Me.m_ebeschl
            End Get
            Set(ByVal value As Global.System.Single)
                Me.m_ebeschl = value
            End Set
        End Property

        Public Property ebld As Global.System.Single
            Get
                Return Me.m_ebld
            End Get
            Set(ByVal value As Global.System.Single)
                Me.m_ebld = value
            End Set
        End Property

        Public Property estulp As Global.System.Single
            Get
                Return Me.m_estulp
            End Get
            Set(ByVal value As Global.System.Single)
                Me.m_estulp = value
            End Set
        End Property

        Public Property eVbDiffA As Global.System.Single
            Get
                Return Me.m_eVbDiffA
            End Get
            Set(ByVal value As Global.System.Single)
                Me.m_eVbDiffA = value
            End Set
        End Property

        Public Property eVbDiffI As Global.System.Single
            Get
                Return Me.m_eVbDiffI
            End Get
            Set(ByVal value As Global.System.Single)
                Me.m_eVbDiffI = value
            End Set
        End Property

        Public Property zakurz As Global.System.Single
            Get
                Return Me.m_zakurz
            End Get
            Set(ByVal value As Global.System.Single)
                Me.m_zakurz = value
            End Set
        End Property

        Public Property sKantForm As Global.Telbetra.Construction.Text.FixedString
            Get
                Return Me.m_sKantForm
            End Get
            Set(ByVal value As Global.Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If

                ' Same rule, so the field stays 3 wide.
                Me.m_sKantForm = New Global.Telbetra.Construction.Text.FixedString(Me.m_sKantForm.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Reports s_Version through ITransformable and reads no instance data.
        ''' </summary>
        Public ReadOnly Property Version As Global.System.Int32 Implements ITransformable.Version
            Get
                Return THSflgaussen.s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the fields from transformation in exactly the order Serialize writes them. Each
        ''' call takes the next value from the same ArchiveStream. Swapping, adding or dropping a
        ''' line here without the same change in Serialize and SizeOf shifts every later field onto
        ''' the wrong bytes.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Global.System.Byte()) Implements ITransformable.Deserialize
            Dim _reader As New Global.Telbetra.Framework.IO.ArchiveStream(transformation)
            Try
                Call Global.Telbetra.Construction.Utility.Deserialize(Of Global.System.Char)(_reader, Me.kz)
                Call Global.Telbetra.Construction.Utility.Deserialize(Of Global.System.Int16)(_reader, Me.iKenn)
                ' Three consecutive FixedString values follow: profnr, skizze and sPrgNr, declared
                ' at widths 11, 8 and 3.
                Call Global.Telbetra.Construction.Utility.Deserialize(_reader, Me.profnr)
                Call Global.Telbetra.Construction.Utility.Deserialize(_reader, Me.skizze)
                Call Global.Telbetra.Construction.Utility.Deserialize(_reader, Me.sPrgNr)
                ' Seven Single values follow in fixed order, eZuBrHobel through zakurz, before the
                ' last FixedString.
                Call Global.Telbetra.Construction.Utility.Deserialize(Of Global.System.Single)(_reader, Me.eZuBrHobel)
                Call Global.Telbetra.Construction.Utility.Deserialize(Of Global.System.Single)(_reader, Me.ebeschl)
                Call Global.Telbetra.Construction.Utility.Deserialize(Of Global.System.Single)(_reader, Me.ebld)
                Call Global.Telbetra.Construction.Utility.Deserialize(Of Global.System.Single)(_reader, Me.estulp)
                Call Global.Telbetra.Construction.Utility.Deserialize(Of Global.System.Single)(_reader, Me.eVbDiffA)
                Call Global.Telbetra.Construction.Utility.Deserialize(Of Global.System.Single)(_reader, Me.eVbDiffI)
                Call Global.Telbetra.Construction.Utility.Deserialize(Of Global.System.Single)(_reader, Me.zakurz)
                Call Global.Telbetra.Construction.Utility.Deserialize(_reader, Me.sKantForm)

            Finally
                ' The Finally flushes and closes the reader even when a read throws, so the
                ' exception leaves the method with the stream already closed.
                _reader.Flush()
                _reader.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Builds a new instance and assigns every field through the setters. Value fields are
        ''' copied directly. Each FixedString is cloned and then wrapped by the setter in a new
        ''' FixedString of the target's own width, so the copy holds none of the source's
        ''' FixedString instances.
        ''' </summary>
        Public Function Clone() As THSflgaussen Implements ISimpleCloneable(Of THSflgaussen).Clone
            Dim retval As Types.THSflgaussen = New Types.THSflgaussen

            retval.kz = Me.kz
            retval.iKenn = Me.iKenn
            retval.profnr = Me.profnr.Clone
            retval.skizze = Me.skizze.Clone
            retval.sPrgNr = Me.sPrgNr.Clone
            retval.eZuBrHobel = Me.eZuBrHobel
            retval.ebeschl = Me.ebeschl
            retval.ebld = Me.ebld
            retval.estulp = Me.estulp
            retval.eVbDiffA = Me.eVbDiffA
            retval.eVbDiffI = Me.eVbDiffI
            retval.zakurz = Me.zakurz
            retval.sKantForm = Me.sKantForm.Clone

            Return retval
        End Function

        Public Function SizeOf() As Global.System.Int32 Implements ITransformable.SizeOf
            ' An Int32 set from Nothing is 0, so the sum starts at zero.
            Dim retval As Global.System.Int32 = Nothing

            ' Adds the serialized size of each field in the same order that Serialize writes them.
            ' Serialize sizes its stream from this total, so both methods must cover the same
            ' fields.
            retval += Global.Telbetra.Construction.Utility.SizeOf(Of Global.System.Char)(Me.kz)
            retval += Global.Telbetra.Construction.Utility.SizeOf(Of Global.System.Int16)(Me.iKenn)
            retval += Global.Telbetra.Construction.Utility.SizeOf(Me.profnr)
            retval += Global.Telbetra.Construction.Utility.SizeOf(Me.skizze)
            retval += Global.Telbetra.Construction.Utility.SizeOf(Me.sPrgNr)
            retval += Global.Telbetra.Construction.Utility.SizeOf(Of Global.System.Single)(Me.eZuBrHobel)
            retval += Global.Telbetra.Construction.Utility.SizeOf(Of Global.System.Single)(Me.ebeschl)
            retval += Global.Telbetra.Construction.Utility.SizeOf(Of Global.System.Single)(Me.ebld)
            retval += Global.Telbetra.Construction.Utility.SizeOf(Of Global.System.Single)(Me.estulp)
            retval += Global.Telbetra.Construction.Utility.SizeOf(Of Global.System.Single)(Me.eVbDiffA)
            retval += Global.Telbetra.Construction.Utility.SizeOf(Of Global.System.Single)(Me.eVbDiffI)
            retval += Global.Telbetra.Construction.Utility.SizeOf(Of Global.System.Single)(Me.zakurz)
            retval += Global.Telbetra.Construction.Utility.SizeOf(Me.sKantForm)

            Return retval
        End Function

        Public Function Serialize() As Global.System.Byte() Implements ITransformable.Serialize
            ' The stream is created from the SizeOf total, which is computed once before any bytes
            ' are written.
            Dim _writer As New Framework.IO.ArchiveStream(Me.SizeOf)
            Dim retval As Global.System.Byte() = Nothing
            Try
                ' Each field is turned into bytes by Utility.Serialize and appended in the order
                ' that Deserialize reads them back.
                _writer.WriteBytes(Global.Telbetra.Construction.Utility.Serialize(Of Global.System.Char)(Me.kz))
                _writer.WriteBytes(Global.Telbetra.Construction.Utility.Serialize(Of Global.System.Int16)(Me.iKenn))
                _writer.WriteBytes(Global.Telbetra.Construction.Utility.Serialize(Me.profnr))
                _writer.WriteBytes(Global.Telbetra.Construction.Utility.Serialize(Me.skizze))
                _writer.WriteBytes(Global.Telbetra.Construction.Utility.Serialize(Me.sPrgNr))
                _writer.WriteBytes(Global.Telbetra.Construction.Utility.Serialize(Of Global.System.Single)(Me.eZuBrHobel))
                _writer.WriteBytes(Global.Telbetra.Construction.Utility.Serialize(Of Global.System.Single)(Me.ebeschl))
                _writer.WriteBytes(Global.Telbetra.Construction.Utility.Serialize(Of Global.System.Single)(Me.ebld))
                _writer.WriteBytes(Global.Telbetra.Construction.Utility.Serialize(Of Global.System.Single)(Me.estulp))
                _writer.WriteBytes(Global.Telbetra.Construction.Utility.Serialize(Of Global.System.Single)(Me.eVbDiffA))
                _writer.WriteBytes(Global.Telbetra.Construction.Utility.Serialize(Of Global.System.Single)(Me.eVbDiffI))
                _writer.WriteBytes(Global.Telbetra.Construction.Utility.Serialize(Of Global.System.Single)(Me.zakurz))
                _writer.WriteBytes(Global.Telbetra.Construction.Utility.Serialize(Me.sKantForm))

                ' ToArray is taken inside the Try, before the Finally closes the writer. If a
                ' write throws, retval is never assigned and the exception leaves the method, so
                ' no partial array is returned.
                retval = _writer.ToArray
            Finally
                _writer.Flush()
                _writer.Close()
            End Try
            Return retval
        End Function

    End Class

End Namespace
