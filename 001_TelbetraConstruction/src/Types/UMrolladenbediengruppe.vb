' Holds a six-field record made only of object fields (two Byte11, a Byte2, a Byte4 and two Byte9)
' and converts it to and from a byte array via ArchiveStream and Utility. Serialize sizes the
' stream with SizeOf and writes the fields from sBediensystem to sBedienungErw. Deserialize reads
' them back in that order into the existing field objects. Every field is created with the
' instance and every setter refuses Nothing, so no field is ever Nothing. The X variant keeps the
' first four fields, but uses Byte11X for the first two and omits both Byte9 fields.
Namespace Types
    Public NotInheritable Class UMrolladenbediengruppe
        Implements ISimpleCloneable(Of UMrolladenbediengruppe), ITransformable

#Region "Ctor"
        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMrolladenbediengruppe"/> class.
        ''' </summary>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMrolladenbediengruppe"/> class.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ' Runs after the field initializers, so all six field objects exist before Deserialize
            ' reads into them.
            Me.Deserialize(transformation)
        End Sub
#End Region

#Region "Properties"
        ''' <summary>
        ''' Each of the six fields follows the same pattern: created on construction and replaced
        ''' only through a setter that throws ArgumentNullException on Nothing.
        ''' </summary>
        Private m_sBediensystem As New Byte11()
        Public Property sBediensystem() As Byte11
            Get
                Return Me.m_sBediensystem
            End Get
            Set(ByVal value As Byte11)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBediensystem = value
            End Set
        End Property
        Private m_sBedienung As New Byte11()
        Public Property sBedienung() As Byte11
            Get
                Return Me.m_sBedienung
            End Get
            Set(ByVal value As Byte11)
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
        ''' <summary>
        ''' The two Byte9 fields come last in the layout, after eGurthoehe; they are the part the X
        ''' variant does not have.
        ''' </summary>
        Private m_sBediensystemErw As New Byte9()
        Public Property sBediensystemErw() As Byte9
            Get
                Return Me.m_sBediensystemErw
            End Get
            Set(ByVal value As Byte9)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBediensystemErw = value
            End Set
        End Property
        Private m_sBedienungErw As New Byte9()
        Public Property sBedienungErw() As Byte9
            Get
                Return Me.m_sBedienungErw
            End Get
            Set(ByVal value As Byte9)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBedienungErw = value
            End Set
        End Property
#End Region

#Region "Methods"
#Region "ITransformable Members"
        ''' <summary>
        ''' Returned by Version as 1; not part of the bytes produced by Serialize.
        ''' </summary>
        Private Const s_Version As Int32 = 1
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' Order is the layout: sBediensystem, sBedienung, iBedienSeite, eGurthoehe, then the
            ' two Byte9 fields. Serialize must write in exactly this order, or reads land on
            ' another field's bytes.
            Dim archivestream As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(archivestream, Me.sBediensystem)
                Utility.Deserialize(archivestream, Me.sBedienung)
                Utility.Deserialize(archivestream, Me.iBedienSeite)
                Utility.Deserialize(archivestream, Me.eGurthoehe)
                Utility.Deserialize(archivestream, Me.sBediensystemErw)
                Utility.Deserialize(archivestream, Me.sBedienungErw)
            Finally
                ' Flush and Close happen on every path, including a read that throws; already read
                ' fields are not restored.
                archivestream.Flush()
                archivestream.Close()
            End Try
        End Sub
#End Region

#Region "ISimpleCloneable Members"
        ''' <summary>
        ''' With no Byte fields here, every value in the copy comes from a Clone call, and each
        ''' assignment passes the setter's null check.
        ''' </summary>
        Public Function Clone() As UMrolladenbediengruppe Implements ISimpleCloneable(Of UMrolladenbediengruppe).Clone
            Return New UMrolladenbediengruppe() With { _
                .sBediensystem = Me.sBediensystem.Clone, _
                .sBedienung = Me.sBedienung.Clone, _
                .iBedienSeite = Me.iBedienSeite.Clone, _
                .eGurthoehe = Me.eGurthoehe.Clone, _
                .sBediensystemErw = Me.sBediensystemErw.Clone, _
                .sBedienungErw = Me.sBedienungErw.Clone _
                }
        End Function

        ''' <summary>
        ''' Must list the same six fields as Serialize, since its sum is the size the stream is
        ''' created with.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 + _
                Utility.SizeOf(Me.sBediensystem) + _
                Utility.SizeOf(Me.sBedienung) + _
                Utility.SizeOf(Me.iBedienSeite) + _
                Utility.SizeOf(Me.eGurthoehe) + _
                Utility.SizeOf(Me.sBediensystemErw) + _
                Utility.SizeOf(Me.sBedienungErw) + _
                0
        End Function
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim archivestream As New Framework.IO.ArchiveStream(Me.SizeOf)
            Dim result() As Byte = Nothing
            Try
                archivestream.WriteBytes(Utility.Serialize(Me.sBediensystem))
                archivestream.WriteBytes(Utility.Serialize(Me.sBedienung))
                archivestream.WriteBytes(Utility.Serialize(Me.iBedienSeite))
                archivestream.WriteBytes(Utility.Serialize(Me.eGurthoehe))
                archivestream.WriteBytes(Utility.Serialize(Me.sBediensystemErw))
                archivestream.WriteBytes(Utility.Serialize(Me.sBedienungErw))
                ' Reached only after all six writes. A failing write skips it and the exception
                ' propagates after Finally, so the initial Nothing is never returned.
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
