Namespace Types
    ''' <summary>
    ''' Production time record with a fixed byte layout. Its text fields have fixed widths of 8, 8,
    ''' 5, 30 and 2, set where they are declared. Equals is not overridden, so two records compare
    ''' by reference.
    ''' </summary>
    Public NotInheritable Class zeitrecord
        Implements ISimpleCloneable(Of zeitrecord)
        Implements ITransformable

        ''' <summary>
        ''' Version returns this constant, but no version value is written into the bytes.
        ''' Deserialize reads one fixed layout without checking any version, so a layout change
        ''' cannot be detected from the data alone.
        ''' </summary>
        Private Const s_Version As Integer = 1

#Region "Public-Properties"
#End Region

#Region "Public-Interface"
        ''' <summary>
        ''' No setter runs here. Every number and char stays at zero, and every text field is the
        ''' instance its field initializer built at the declared width.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' The field initializers have already created the fixed strings when Deserialize runs, so
        ''' the text setters can read their widths.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            ' Any exception thrown by Deserialize escapes the constructor, so the caller never
            ' receives a record that was only partly read.
            Deserialize(transformation)
        End Sub

        ''' <summary>
        ''' Like every number and char property in this class, this stores any value with no range
        ''' check. For an Int16 that means anything from -32768 to 32767.
        ''' </summary>
        Public Property satzkz() As Int16
            Get
                Return m_satzkz
            End Get
            Set(ByVal value As Int16)
                m_satzkz = value
            End Set
        End Property

        Public Property projektnr() As Text.FixedString
            Get
                Return m_projektnr
            End Get
            Set(ByVal value As Text.FixedString)
                ' Nothing is refused before m_projektnr.Length is read, so the field keeps its old
                ' instance when this throws.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Like every text setter here, this keeps the declared width, eight for projektnr,
                ' and builds a new instance instead of storing value. Nothing is rejected, so a
                ' text field is never Nothing.
                m_projektnr = New Text.FixedString(m_projektnr.Length, value)
            End Set
        End Property

        Public Property posnr() As Text.FixedString
            Get
                Return m_posnr
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Reading m_posnr.Length depends on the field never being Nothing. The field
                ' initializer and the Nothing check above together guarantee that.
                m_posnr = New Text.FixedString(m_posnr.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Serialize writes this single Char with Utility.Serialize(Of Char), and SizeOf counts it
        ''' with Utility.SizeOf(Of Char). Its byte count is therefore whatever Utility assigns to a
        ''' Char, and JumboOffset, JumboFlag and Sortkz are handled the same way.
        ''' </summary>
        Public Property posken() As Char
            Get
                Return m_posken
            End Get
            Set(ByVal value As Char)
                m_posken = value
            End Set
        End Property

        Public Property posind() As Int16
            Get
                Return m_posind
            End Get
            Set(ByVal value As Int16)
                m_posind = value
            End Set
        End Property

        ''' <summary>
        ''' lfnr and lsssatznr are the only Integer fields. Every other number is Int16 or Single,
        ''' so a type change here alters the byte count and shifts every later field.
        ''' </summary>
        Public Property lfnr() As Integer
            Get
                Return m_lfnr
            End Get
            Set(ByVal value As Integer)
                m_lfnr = value
            End Set
        End Property

        Public Property lauf() As Int16
            Get
                Return m_lauf
            End Get
            Set(ByVal value As Int16)
                m_lauf = value
            End Set
        End Property

        ''' <summary>
        ''' A Single keeps about seven significant digits, so a value such as 12345678.9 is rounded
        ''' on assignment. zeit is stored the same way.
        ''' </summary>
        Public Property stck() As Single
            Get
                Return m_stck
            End Get
            Set(ByVal value As Single)
                m_stck = value
            End Set
        End Property

        Public Property feld() As Int16
            Get
                Return m_feld
            End Get
            Set(ByVal value As Int16)
                m_feld = value
            End Set
        End Property

        Public Property poszubnr() As Int16
            Get
                Return m_poszubnr
            End Get
            Set(ByVal value As Int16)
                m_poszubnr = value
            End Set
        End Property

        Public Property JumboOffset() As Char
            Get
                Return m_JumboOffset
            End Get
            Set(ByVal value As Char)
                m_JumboOffset = value
            End Set
        End Property

        Public Property ZubehoerFlag() As Int16
            Get
                Return m_ZubehoerFlag
            End Get
            Set(ByVal value As Int16)
                m_ZubehoerFlag = value
            End Set
        End Property

        Public Property JumboFlag() As Char
            Get
                Return m_JumboFlag
            End Get
            Set(ByVal value As Char)
                m_JumboFlag = value
            End Set
        End Property

        Public Property preisflag() As Int16
            Get
                Return m_preisflag
            End Get
            Set(ByVal value As Int16)
                m_preisflag = value
            End Set
        End Property

        Public Property beschl() As Text.FixedString
            Get
                Return m_beschl
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The width is five, taken from the field initializer. The same setter pattern
                ' applies to berrechmod at 30 and frei at 2.
                m_beschl = New Text.FixedString(m_beschl.Length, value)
            End Set
        End Property

        Public Property anzteil() As Int16
            Get
                Return m_anzteil
            End Get
            Set(ByVal value As Int16)
                m_anzteil = value
            End Set
        End Property

        Public Property zeit() As Single
            Get
                Return m_zeit
            End Get
            Set(ByVal value As Single)
                m_zeit = value
            End Set
        End Property

        Public Property platz() As Int16
            Get
                Return m_platz
            End Get
            Set(ByVal value As Int16)
                m_platz = value
            End Set
        End Property

        Public Property berrechmod() As Text.FixedString
            Get
                Return m_berrechmod
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_berrechmod = New Text.FixedString(m_berrechmod.Length, value)
            End Set
        End Property

        Public Property lsssatznr() As Integer
            Get
                Return m_lsssatznr
            End Get
            Set(ByVal value As Integer)
                m_lsssatznr = value
            End Set
        End Property

        Public Property Sortkz() As Char
            Get
                Return m_Sortkz
            End Get
            Set(ByVal value As Char)
                m_Sortkz = value
            End Set
        End Property

        Public Property iNichtAuswerten() As Int16
            Get
                Return m_iNichtAuswerten
            End Get
            Set(ByVal value As Int16)
                m_iNichtAuswerten = value
            End Set
        End Property

        Public Property frei() As Text.FixedString
            Get
                Return m_frei
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_frei = New Text.FixedString(m_frei.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Always returns s_Version, which is 1.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads in exactly the order Serialize writes. Text fields are read at their fixed widths,
        ''' so moving or resizing one shifts every later field. For example, widening berrechmod
        ''' from 30 would move lsssatznr, Sortkz, iNichtAuswerten and frei.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' The byte array goes straight into the stream, and the reads below consume it front
            ' to back. Each read starts where the previous one ended.
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
            Try
                ' Each call receives a property, not a field. If Utility.Deserialize takes this
                ' argument ByRef, VB copies the result back through the property setter, which is
                ' how the text setters keep their declared widths.
                Utility.Deserialize(Of Int16)(stream, satzkz)
                Utility.Deserialize(stream, projektnr)
                Utility.Deserialize(stream, posnr)
                Utility.Deserialize(Of Char)(stream, posken)
                Utility.Deserialize(Of Int16)(stream, posind)
                Utility.Deserialize(Of Integer)(stream, lfnr)
                Utility.Deserialize(Of Int16)(stream, lauf)
                Utility.Deserialize(Of Single)(stream, stck)
                Utility.Deserialize(Of Int16)(stream, feld)
                Utility.Deserialize(Of Int16)(stream, poszubnr)
                Utility.Deserialize(Of Char)(stream, JumboOffset)
                Utility.Deserialize(Of Int16)(stream, ZubehoerFlag)
                Utility.Deserialize(Of Char)(stream, JumboFlag)
                Utility.Deserialize(Of Int16)(stream, preisflag)
                Utility.Deserialize(stream, beschl)
                Utility.Deserialize(Of Int16)(stream, anzteil)
                Utility.Deserialize(Of Single)(stream, zeit)
                Utility.Deserialize(Of Int16)(stream, platz)
                Utility.Deserialize(stream, berrechmod)
                Utility.Deserialize(Of Integer)(stream, lsssatznr)
                Utility.Deserialize(Of Char)(stream, Sortkz)
                Utility.Deserialize(Of Int16)(stream, iNichtAuswerten)
                ' frei is read last. Any bytes left in the array after it are not read by this
                ' method.
                Utility.Deserialize(stream, frei)
            Finally
                ' Flush and Close run in Finally, so the stream is closed even when a read throws
                ' partway. Nothing here restores fields that were already read before the failure.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Text fields are cloned and then copied again by their setters, so the copy shares no
        ''' FixedString with the original. Numbers and chars are copied by value.
        ''' </summary>
        Public Function Clone() As zeitrecord Implements ISimpleCloneable(Of zeitrecord).Clone
            ' The clone gets its widths from its own field initializers, which match the original
            ' because both use the same declarations. Each setter then copies the cloned text into
            ' a fresh instance at that width.
            Return New zeitrecord With {
                .satzkz = Me.satzkz,
                .projektnr = Me.projektnr.Clone, .posnr = Me.posnr.Clone, .posken = Me.posken, .posind = Me.posind,
                .lfnr = Me.lfnr, .lauf = Me.lauf, .stck = Me.stck, .feld = Me.feld, .poszubnr = Me.poszubnr,
                .JumboOffset = Me.JumboOffset, .ZubehoerFlag = Me.ZubehoerFlag, .JumboFlag = Me.JumboFlag,
                .preisflag = Me.preisflag, .beschl = Me.beschl.Clone, .anzteil = Me.anzteil, .zeit = Me.zeit,
                .platz = Me.platz, .berrechmod = Me.berrechmod.Clone, .lsssatznr = Me.lsssatznr, .Sortkz = Me.Sortkz,
                .iNichtAuswerten = Me.iNichtAuswerten, .frei = Me.frei.Clone}
        End Function

        ''' <summary>
        ''' Must list the same fields as Serialize and Deserialize, because its result sizes the
        ''' output stream.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' There are 10 Int16, 2 Integer, 2 Single and 4 Char fields, plus 8 + 8 + 5 + 30 + 2 =
            ' 53 text characters. If Utility uses 2 bytes per Int16 and 4 per Integer or Single,
            ' the numbers take 20 + 8 + 8 = 36 bytes; the chars and text add whatever Utility
            ' gives them.
            Return 0 + Utility.SizeOf(Of Int16)(Me.satzkz) + Utility.SizeOf(Me.projektnr) + _
                Utility.SizeOf(Me.posnr) + Utility.SizeOf(Of Char)(Me.posken) + _
                Utility.SizeOf(Of Int16)(Me.posind) + Utility.SizeOf(Of Integer)(Me.lfnr) + _
                Utility.SizeOf(Of Int16)(Me.lauf) + Utility.SizeOf(Of Single)(Me.stck) + _
                Utility.SizeOf(Of Int16)(Me.feld) + Utility.SizeOf(Of Int16)(Me.poszubnr) + _
                Utility.SizeOf(Of Char)(Me.JumboOffset) + Utility.SizeOf(Of Int16)(Me.ZubehoerFlag) + _
                Utility.SizeOf(Of Char)(Me.JumboFlag) + Utility.SizeOf(Of Int16)(Me.preisflag) + _
                Utility.SizeOf(Me.beschl) + Utility.SizeOf(Of Int16)(Me.anzteil) + _
                Utility.SizeOf(Of Single)(Me.zeit) + Utility.SizeOf(Of Int16)(Me.platz) + _
                Utility.SizeOf(Me.berrechmod) + Utility.SizeOf(Of Integer)(Me.lsssatznr) + _
                Utility.SizeOf(Of Char)(Me.Sortkz) + Utility.SizeOf(Of Int16)(Me.iNichtAuswerten) + _
                Utility.SizeOf(Me.frei)
        End Function

        ''' <summary>
        ''' Writes the fields in declaration order, ending with frei. Any change here needs the same
        ''' change in SizeOf and Deserialize.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' SizeOf runs once, before any byte is written, so the stream is sized from the field
            ' values at this moment.
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf)
            ' This stays Nothing only until ToArray succeeds. If a write throws, the exception
            ' leaves after the Finally block and this placeholder is never returned.
            Dim transformation() As Byte = Nothing
            Try
                ' Each write pairs with the read at the same position in Deserialize. A record
                ' serialized here and passed to New(bytes) is therefore read back field by field
                ' in step.
                stream.WriteBytes(Utility.Serialize(Of Int16)(satzkz))
                stream.WriteBytes(Utility.Serialize(projektnr))
                stream.WriteBytes(Utility.Serialize(posnr))
                stream.WriteBytes(Utility.Serialize(Of Char)(posken))
                stream.WriteBytes(Utility.Serialize(Of Int16)(posind))
                stream.WriteBytes(Utility.Serialize(Of Integer)(lfnr))
                stream.WriteBytes(Utility.Serialize(Of Int16)(lauf))
                stream.WriteBytes(Utility.Serialize(Of Single)(stck))
                stream.WriteBytes(Utility.Serialize(Of Int16)(feld))
                stream.WriteBytes(Utility.Serialize(Of Int16)(poszubnr))
                stream.WriteBytes(Utility.Serialize(Of Char)(JumboOffset))
                stream.WriteBytes(Utility.Serialize(Of Int16)(ZubehoerFlag))
                stream.WriteBytes(Utility.Serialize(Of Char)(JumboFlag))
                stream.WriteBytes(Utility.Serialize(Of Int16)(preisflag))
                stream.WriteBytes(Utility.Serialize(beschl))
                stream.WriteBytes(Utility.Serialize(Of Int16)(anzteil))
                stream.WriteBytes(Utility.Serialize(Of Single)(zeit))
                stream.WriteBytes(Utility.Serialize(Of Int16)(platz))
                stream.WriteBytes(Utility.Serialize(berrechmod))
                stream.WriteBytes(Utility.Serialize(Of Integer)(lsssatznr))
                stream.WriteBytes(Utility.Serialize(Of Char)(Sortkz))
                stream.WriteBytes(Utility.Serialize(Of Int16)(iNichtAuswerten))
                stream.WriteBytes(Utility.Serialize(frei))
                ' ToArray is taken inside Try, while the stream is still open, before the Finally
                ' block closes it.
                transformation = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return transformation
        End Function
#End Region

#Region "Non-Public Interface"
        ''' <summary>
        ''' Every number and char field starts at zero, so a record built with New() serializes
        ''' those positions as zeros.
        ''' </summary>
        Private m_satzkz As Int16
        ''' <summary>
        ''' Created here so they exist before any constructor body or Deserialize call. These widths
        ''' fix the byte layout of the record.
        ''' </summary>
        Private m_projektnr As New Text.FixedString(8)
        Private m_posnr As New Text.FixedString(8)
        Private m_posken As Char
        Private m_posind As Int16
        Private m_lfnr As Integer
        Private m_lauf As Int16
        Private m_stck As Single
        Private m_feld As Int16
        Private m_poszubnr As Int16
        Private m_JumboOffset As Char
        Private m_ZubehoerFlag As Int16
        Private m_JumboFlag As Char
        Private m_preisflag As Int16
        ''' <summary>
        ''' beschl has width 5. Its setter copies this Length into every new value assigned to it.
        ''' </summary>
        Private m_beschl As New Text.FixedString(5)
        Private m_anzteil As Int16
        Private m_zeit As Single
        Private m_platz As Int16
        ''' <summary>
        ''' berrechmod has width 30, the widest text field. It holds 30 of the 53 text characters in
        ''' the record.
        ''' </summary>
        Private m_berrechmod As New Text.FixedString(30)
        Private m_lsssatznr As Integer
        Private m_Sortkz As Char
        Private m_iNichtAuswerten As Int16
        ''' <summary>
        ''' frei closes the layout, so resizing it changes the record size but moves no other field.
        ''' </summary>
        Private m_frei As New Text.FixedString(2)
#End Region
    End Class

End Namespace
