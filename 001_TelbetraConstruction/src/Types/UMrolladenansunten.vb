' Stores a seven-field record and converts it to and from bytes with ArchiveStream and the Utility
' helpers. Serialize, Deserialize and SizeOf all walk the fields in one shared order, from iZwNr
' to sAnsUntenErw, and that order is the byte layout. Object fields are created with the instance
' and their setters refuse Nothing, so each method can use them directly. Compared with
' UMrolladenansuntenX, sAnsUnten is a Byte11 here, and an extra Byte9 field, sAnsUntenErw, closes
' the layout.
Namespace Types
    Public NotInheritable Class UMrolladenansunten
        Implements ISimpleCloneable(Of UMrolladenansunten), ITransformable

#Region "Ctor"
        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMrolladenansunten"/> class.
        ''' </summary>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMrolladenansunten"/> class.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ' Deserialize fills the field objects the initializers have just created; construction
            ' fails if any read throws.
            Me.Deserialize(transformation)
        End Sub
#End Region

#Region "Properties"
        Private m_iZwNr As New Byte2()
        Public Property iZwNr() As Byte2
            Get
                Return Me.m_iZwNr
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_iZwNr = value
            End Set
        End Property
        ''' <summary>
        ''' Replaced only through the setter, which refuses Nothing, so Serialize and Clone never
        ''' meet a missing value here.
        ''' </summary>
        Private m_sAnsUnten As New Byte11()
        Public Property sAnsUnten() As Byte11
            Get
                Return Me.m_sAnsUnten
            End Get
            Set(ByVal value As Byte11)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sAnsUnten = value
            End Set
        End Property
        ''' <summary>
        ''' Byte fields need no null check; they start at 0 and take any value from 0 to 255.
        ''' </summary>
        Private m_sAnsUntenNr As Byte
        Public Property sAnsUntenNr() As Byte
            Get
                Return Me.m_sAnsUntenNr
            End Get
            Set(ByVal value As Byte)
                Me.m_sAnsUntenNr = value
            End Set
        End Property
        Private m_sFormel As Byte
        Public Property sFormel() As Byte
            Get
                Return Me.m_sFormel
            End Get
            Set(ByVal value As Byte)
                Me.m_sFormel = value
            End Set
        End Property
        Private m_eKorrektur As New Byte4()
        Public Property eKorrektur() As Byte4
            Get
                Return Me.m_eKorrektur
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_eKorrektur = value
            End Set
        End Property
        Private m_eSchnittwink As New Byte4()
        Public Property eSchnittwink() As Byte4
            Get
                Return Me.m_eSchnittwink
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_eSchnittwink = value
            End Set
        End Property
        ''' <summary>
        ''' Last field of the layout: it is read, written and sized after eSchnittwink, so records
        ''' from this type end with it.
        ''' </summary>
        Private m_sAnsUntenErw As New Byte9()
        Public Property sAnsUntenErw() As Byte9
            Get
                Return Me.m_sAnsUntenErw
            End Get
            Set(ByVal value As Byte9)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sAnsUntenErw = value
            End Set
        End Property
#End Region

#Region "Methods"
#Region "ITransformable Members"
        ''' <summary>
        ''' Fixed at 1 and exposed only through Version; the serialized bytes contain no copy of it.
        ''' </summary>
        Private Const s_Version As Int32 = 1
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' Each read consumes the next bytes of the array, so this order has to match Serialize
            ' line for line. A field moved in one method but not the other would be filled with
            ' another field's bytes.
            Dim archivestream As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(archivestream, Me.iZwNr)
                Utility.Deserialize(archivestream, Me.sAnsUnten)
                Utility.Deserialize(archivestream, Me.sAnsUntenNr)
                Utility.Deserialize(archivestream, Me.sFormel)
                Utility.Deserialize(archivestream, Me.eKorrektur)
                Utility.Deserialize(archivestream, Me.eSchnittwink)
                Utility.Deserialize(archivestream, Me.sAnsUntenErw)
            Finally
                ' Runs even when a read throws, so the stream is flushed and closed on every path;
                ' fields already read are not put back.
                archivestream.Flush()
                archivestream.Close()
            End Try
        End Sub
#End Region

#Region "ISimpleCloneable Members"
        ''' <summary>
        ''' The copy holds whatever each field's Clone returns rather than this object's instances,
        ''' while sAnsUntenNr and sFormel, being Byte, copy by value. Every assignment runs through
        ''' a setter, so a Clone that returned Nothing would raise ArgumentNullException.
        ''' </summary>
        Public Function Clone() As UMrolladenansunten Implements ISimpleCloneable(Of UMrolladenansunten).Clone
            Return New UMrolladenansunten() With { _
                .iZwNr = Me.iZwNr.Clone, _
                .sAnsUnten = Me.sAnsUnten.Clone, _
                .sAnsUntenNr = Me.sAnsUntenNr, _
                .sFormel = Me.sFormel, _
                .eKorrektur = Me.eKorrektur.Clone, _
                .eSchnittwink = Me.eSchnittwink.Clone, _
                .sAnsUntenErw = Me.sAnsUntenErw.Clone _
                }
        End Function

        ''' <summary>
        ''' Adds the size of each of the seven fields; it is only correct while it lists the same
        ''' fields as Serialize.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 + _
                Utility.SizeOf(Me.iZwNr) + _
                Utility.SizeOf(Me.sAnsUnten) + _
                Utility.SizeOf(Me.sAnsUntenNr) + _
                Utility.SizeOf(Me.sFormel) + _
                Utility.SizeOf(Me.eKorrektur) + _
                Utility.SizeOf(Me.eSchnittwink) + _
                Utility.SizeOf(Me.sAnsUntenErw) + _
                0
        End Function
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created from SizeOf before any write, so SizeOf must already reflect
            ' all seven fields.
            Dim archivestream As New Framework.IO.ArchiveStream(Me.SizeOf)
            Dim result() As Byte = Nothing
            Try
                archivestream.WriteBytes(Utility.Serialize(Me.iZwNr))
                archivestream.WriteBytes(Utility.Serialize(Me.sAnsUnten))
                archivestream.WriteBytes(Utility.Serialize(Me.sAnsUntenNr))
                archivestream.WriteBytes(Utility.Serialize(Me.sFormel))
                archivestream.WriteBytes(Utility.Serialize(Me.eKorrektur))
                archivestream.WriteBytes(Utility.Serialize(Me.eSchnittwink))
                archivestream.WriteBytes(Utility.Serialize(Me.sAnsUntenErw))
                ' Reached only when every write succeeds; an exception skips it and propagates
                ' after Finally, so Nothing is never returned.
                result = archivestream.ToArray()
            Finally
                archivestream.Flush()
                archivestream.Close()
            End Try
            Return result
        End Function
#End Region
#End Region
    End Class
End Namespace
