' Holds eleven Short values, one FixedString created with length 2 and two Chars, and converts
' them to and from a byte array. SizeOf adds up the sizes of all fourteen fields so that Serialize
' can allocate its ArchiveStream. Serialize writes the fields in declaration order, and
' Deserialize reads the same order back. Clone copies every field and clones ken, so the two
' objects keep separate FixedString instances. Any change to the field list must be made in
' SizeOf, Serialize, Deserialize and Clone alike.
Namespace Types

	Public NotInheritable Class rasterseite
        Implements ISimpleCloneable(Of rasterseite)
        Implements ITransformable

        ''' <summary>
        ''' Exposed only through Version; no version is stored in the serialized bytes.
        ''' </summary>
        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Allocated before any constructor body runs, so Deserialize and the ken setter always
        ''' have a length to preserve.
        ''' </summary>
        Private m_ken As New Telbetra.Construction.Text.FixedString(2)

        Public Sub New()

        End Sub

        ''' <summary>
        ''' The bytes must follow the fourteen-field order written by Serialize, with ken in seventh
        ''' place.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Deserialize(transformation)
        End Sub

        Property iTgUebGrp As Short

        Property iIdxBogen As Short

        Property ax As Short

        Property ay As Short

        Property ex As Short

        Property ey As Short

        ''' <summary>
        ''' Assignments never change the stored length. Whatever value is given is copied into a new
        ''' FixedString of the current length.
        ''' </summary>
        Property ken As Telbetra.Construction.Text.FixedString
            Get
                Return m_ken
            End Get
            Set(value As Telbetra.Construction.Text.FixedString)
                ' Rejecting Nothing keeps ken from ever being a null reference.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' A fresh instance, so the caller's object and this field stay independent
                ' afterwards.
                m_ken = New Telbetra.Construction.Text.FixedString(Me.m_ken.Length, value)
            End Set
        End Property

        Property mpx As Short

        Property mpy As Short

        Property radius As Short

        Property startwinkel As Short

        Property endwinkel As Short

        Property vorrang As Char

        Property sTypTgUeb As Char


#Region "Interface ITransformable"

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the fields in the order Serialize writes them. If a read throws part way, the
        ''' Finally still closes the stream, and the fields read before the failure are already
        ''' overwritten.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim ar As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(ar, iTgUebGrp)
                Utility.Deserialize(ar, iIdxBogen)
                Utility.Deserialize(ar, ax)
                Utility.Deserialize(ar, ay)
                Utility.Deserialize(ar, ex)
                Utility.Deserialize(ar, ey)
                Utility.Deserialize(ar, ken)
                Utility.Deserialize(ar, mpx)
                Utility.Deserialize(ar, mpy)
                Utility.Deserialize(ar, radius)
                Utility.Deserialize(ar, startwinkel)
                Utility.Deserialize(ar, endwinkel)
                Utility.Deserialize(ar, vorrang)
                Utility.Deserialize(ar, sTypTgUeb)
            Finally
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        ''' <summary>
        ''' ken.Clone and then the setter each produce a new FixedString, so the copy never shares
        ''' ken with the original. The other thirteen fields are value types.
        ''' </summary>
        Public Function Clone() As rasterseite Implements ISimpleCloneable(Of rasterseite).Clone
            Return New rasterseite With {
                .iTgUebGrp = Me.iTgUebGrp,
                .iIdxBogen = Me.iIdxBogen,
                .ax = Me.ax,
                .ay = Me.ay,
                .ex = Me.ex,
                .ey = Me.ey,
                .ken = Me.ken.Clone,
                .mpx = Me.mpx,
                .mpy = Me.mpy,
                .radius = Me.radius,
                .startwinkel = Me.startwinkel,
                .endwinkel = Me.endwinkel,
                .vorrang = Me.vorrang,
                .sTypTgUeb = Me.sTypTgUeb
            }
        End Function

        ''' <summary>
        ''' Must total exactly what Serialize writes, because that method sizes its stream from this
        ''' value.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim iSize As Integer = 0
            iSize += Utility.SizeOf(Me.iTgUebGrp)
            iSize += Utility.SizeOf(Me.iIdxBogen)
            iSize += Utility.SizeOf(Me.ax)
            iSize += Utility.SizeOf(Me.ay)
            iSize += Utility.SizeOf(Me.ex)
            iSize += Utility.SizeOf(Me.ey)
            iSize += Utility.SizeOf(Me.ken)
            iSize += Utility.SizeOf(Me.mpx)
            iSize += Utility.SizeOf(Me.mpy)
            iSize += Utility.SizeOf(Me.radius)
            iSize += Utility.SizeOf(Me.startwinkel)
            iSize += Utility.SizeOf(Me.endwinkel)
            iSize += Utility.SizeOf(Me.vorrang)
            iSize += Utility.SizeOf(Me.sTypTgUeb)
            Return iSize
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim returnValue As Byte() = Nothing

            ' Sized by SizeOf, so the fourteen writes below must be the same fields SizeOf counts.
            Dim ar As New Framework.IO.ArchiveStream(Me.SizeOf)
            Try
                ar.WriteBytes(Utility.Serialize(Me.iTgUebGrp))
                ar.WriteBytes(Utility.Serialize(Me.iIdxBogen))
                ar.WriteBytes(Utility.Serialize(Me.ax))
                ar.WriteBytes(Utility.Serialize(Me.ay))
                ar.WriteBytes(Utility.Serialize(Me.ex))
                ar.WriteBytes(Utility.Serialize(Me.ey))
                ar.WriteBytes(Utility.Serialize(Me.ken))
                ar.WriteBytes(Utility.Serialize(Me.mpx))
                ar.WriteBytes(Utility.Serialize(Me.mpy))
                ar.WriteBytes(Utility.Serialize(Me.radius))
                ar.WriteBytes(Utility.Serialize(Me.startwinkel))
                ar.WriteBytes(Utility.Serialize(Me.endwinkel))
                ar.WriteBytes(Utility.Serialize(Me.vorrang))
                ar.WriteBytes(Utility.Serialize(Me.sTypTgUeb))
                ' Taken while the stream is still open; the Finally closes it afterwards.
                returnValue = ar.ToArray
            Finally
                ar.Flush()
                ar.Close()
            End Try

            Return returnValue
        End Function

#End Region

    End Class

End Namespace
