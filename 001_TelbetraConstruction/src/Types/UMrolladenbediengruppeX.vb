' Holds a four-field record (two Byte11X, a Byte2 and a Byte4) and converts it to and from a byte
' array through ArchiveStream and Utility, writing and reading the fields in declaration order. It
' has the first four fields of UMrolladenbediengruppe, with Byte11X in place of Byte11 and without
' the two trailing Byte9 fields. Fields are created with the instance and their setters refuse
' Nothing, so every method can use them directly.
Namespace Types
    Public NotInheritable Class UMrolladenbediengruppeX
        Implements ISimpleCloneable(Of UMrolladenbediengruppeX), ITransformable

#Region "Ctor"
        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMrolladenbediengruppeX"/> class.
        ''' </summary>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMrolladenbediengruppeX"/> class.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ' Fills the freshly initialized field objects from the array; if a read throws,
            ' construction fails.
            Me.Deserialize(transformation)
        End Sub
#End Region

#Region "Properties"
        Private m_sBediensystem As New Byte11X()
        Public Property sBediensystem() As Byte11X
            Get
                Return Me.m_sBediensystem
            End Get
            Set(ByVal value As Byte11X)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBediensystem = value
            End Set
        End Property
        Private m_sBedienung As New Byte11X()
        Public Property sBedienung() As Byte11X
            Get
                Return Me.m_sBedienung
            End Get
            Set(ByVal value As Byte11X)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBedienung = value
            End Set
        End Property
        Private m_iBedienSeite As New Byte2()
        Public Property iBedienSeite() As Byte2
            Get
                Return Me.m_iBedienSeite
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_iBedienSeite = value
            End Set
        End Property
        ''' <summary>
        ''' eGurthoehe is the last field of this layout, so it is the last item read, written and
        ''' sized.
        ''' </summary>
        Private m_eGurthoehe As New Byte4()
        Public Property eGurthoehe() As Byte4
            Get
                Return Me.m_eGurthoehe
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_eGurthoehe = value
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
            ' Reads follow the write order in Serialize exactly; reordering either side would make
            ' each field read another field's bytes.
            Dim archivestream As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(archivestream, Me.sBediensystem)
                Utility.Deserialize(archivestream, Me.sBedienung)
                Utility.Deserialize(archivestream, Me.iBedienSeite)
                Utility.Deserialize(archivestream, Me.eGurthoehe)
            Finally
                ' Runs whether or not a read fails; fields read before a failure are not restored.
                archivestream.Flush()
                archivestream.Close()
            End Try
        End Sub
#End Region

#Region "ISimpleCloneable Members"
        ''' <summary>
        ''' All four values come from the fields' own Clone calls and pass through the setters,
        ''' whose null checks apply to each Clone result.
        ''' </summary>
        Public Function Clone() As UMrolladenbediengruppeX Implements ISimpleCloneable(Of UMrolladenbediengruppeX).Clone
            Return New UMrolladenbediengruppeX() With { _
                .sBediensystem = Me.sBediensystem.Clone, _
                .sBedienung = Me.sBedienung.Clone, _
                .iBedienSeite = Me.iBedienSeite.Clone, _
                .eGurthoehe = Me.eGurthoehe.Clone _
                }
        End Function

        ''' <summary>
        ''' Sums the four fields Serialize writes; the outer 0 terms keep every field line in the
        ''' same "+ _" form.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 + _
                Utility.SizeOf(Me.sBediensystem) + _
                Utility.SizeOf(Me.sBedienung) + _
                Utility.SizeOf(Me.iBedienSeite) + _
                Utility.SizeOf(Me.eGurthoehe) + _
                0
        End Function
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Created with SizeOf, so SizeOf has to cover all four fields before any write.
            Dim archivestream As New Framework.IO.ArchiveStream(Me.SizeOf)
            Dim result() As Byte = Nothing
            Try
                archivestream.WriteBytes(Utility.Serialize(Me.sBediensystem))
                archivestream.WriteBytes(Utility.Serialize(Me.sBedienung))
                archivestream.WriteBytes(Utility.Serialize(Me.iBedienSeite))
                archivestream.WriteBytes(Utility.Serialize(Me.eGurthoehe))
                ' Reached only when all four writes succeed; otherwise the exception leaves after
                ' Finally and the Return below is skipped.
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
