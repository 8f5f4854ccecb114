' Stores a six-field record and converts it to and from a byte array via ArchiveStream and the
' Utility helpers. Serialize, Deserialize and SizeOf all use the same fixed field order. It
' matches UMrolladenansunten except that sAnsUnten is a Byte11X and there is no trailing Byte9
' field, so its layout ends with eSchnittwink. Object fields are created with the instance and
' cannot be set to Nothing, which lets every method use them without checks.
Namespace Types
    Public NotInheritable Class UMrolladenansuntenX
        Implements ISimpleCloneable(Of UMrolladenansuntenX), ITransformable

#Region "Ctor"
        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMrolladenansuntenX"/> class.
        ''' </summary>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMrolladenansuntenX"/> class.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ' Deserialize overwrites the defaults set up by the field initializers; an exception
            ' from it aborts construction.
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
        ''' Byte11X rather than the Byte11 of UMrolladenansunten; every method handles it through
        ''' Utility and its own Clone like the other object fields.
        ''' </summary>
        Private m_sAnsUnten As New Byte11X()
        Public Property sAnsUnten() As Byte11X
            Get
                Return Me.m_sAnsUnten
            End Get
            Set(ByVal value As Byte11X)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sAnsUnten = value
            End Set
        End Property
        ''' <summary>
        ''' Byte with default 0; any value 0 to 255 is accepted and written unchanged.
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
        ''' <summary>
        ''' eSchnittwink is the final field of this layout. Adding a field after it means adding it
        ''' to Deserialize, Clone, SizeOf and Serialize, each in the same position.
        ''' </summary>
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
#End Region

#Region "Methods"
#Region "ITransformable Members"
        Private Const s_Version As Int32 = 1
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' Field order here is the byte layout, iZwNr first and eSchnittwink last, exactly as
            ' Serialize writes them. A mismatch makes each later read take another field's bytes.
            Dim archivestream As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(archivestream, Me.iZwNr)
                Utility.Deserialize(archivestream, Me.sAnsUnten)
                Utility.Deserialize(archivestream, Me.sAnsUntenNr)
                Utility.Deserialize(archivestream, Me.sFormel)
                Utility.Deserialize(archivestream, Me.eKorrektur)
                Utility.Deserialize(archivestream, Me.eSchnittwink)
            Finally
                ' Executed on success and on failure; a failed read leaves earlier fields with the
                ' values already read.
                archivestream.Flush()
                archivestream.Close()
            End Try
        End Sub
#End Region

#Region "ISimpleCloneable Members"
        ''' <summary>
        ''' Setters run for each assignment, so their null checks also apply to the Clone results.
        ''' Object fields get their own Clone result, and the two Byte fields copy by value.
        ''' </summary>
        Public Function Clone() As UMrolladenansuntenX Implements ISimpleCloneable(Of UMrolladenansuntenX).Clone
            Return New UMrolladenansuntenX() With { _
                .iZwNr = Me.iZwNr.Clone, _
                .sAnsUnten = Me.sAnsUnten.Clone, _
                .sAnsUntenNr = Me.sAnsUntenNr, _
                .sFormel = Me.sFormel, _
                .eKorrektur = Me.eKorrektur.Clone, _
                .eSchnittwink = Me.eSchnittwink.Clone _
                }
        End Function

        ''' <summary>
        ''' The 0 terms at both ends keep each field line in the same "+ _" form; the six terms must
        ''' match the six writes in Serialize.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 + _
                Utility.SizeOf(Me.iZwNr) + _
                Utility.SizeOf(Me.sAnsUnten) + _
                Utility.SizeOf(Me.sAnsUntenNr) + _
                Utility.SizeOf(Me.sFormel) + _
                Utility.SizeOf(Me.eKorrektur) + _
                Utility.SizeOf(Me.eSchnittwink) + _
                0
        End Function
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim archivestream As New Framework.IO.ArchiveStream(Me.SizeOf)
            Dim result() As Byte = Nothing
            Try
                archivestream.WriteBytes(Utility.Serialize(Me.iZwNr))
                archivestream.WriteBytes(Utility.Serialize(Me.sAnsUnten))
                archivestream.WriteBytes(Utility.Serialize(Me.sAnsUntenNr))
                archivestream.WriteBytes(Utility.Serialize(Me.sFormel))
                archivestream.WriteBytes(Utility.Serialize(Me.eKorrektur))
                archivestream.WriteBytes(Utility.Serialize(Me.eSchnittwink))
                ' Only reached after all six writes succeed; on an exception Finally runs and the
                ' Return below is skipped.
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
