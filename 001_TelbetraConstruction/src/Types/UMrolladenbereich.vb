' Holds a ten-member record whose fifth member, eMasse, is a fixed array of ten Byte4 objects, and
' converts it to and from a byte array through ArchiveStream and Utility. Both constructors call
' Utility.Initialize on eMasse first. Deserialize then reads the members in declaration order, and
' Serialize writes them in the same order into a stream sized by SizeOf. The eMasse array object
' is never replaced: its setter copies into it, and Clone passes the new instance's own array to
' Utility.Clone. Other object fields start as new instances and their setters refuse Nothing.
Namespace Types
    Public NotInheritable Class UMrolladenbereich
        Implements ISimpleCloneable(Of UMrolladenbereich), ITransformable

#Region "Ctor"
        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMrolladenbereich"/> class.
        ''' </summary>
        Public Sub New()
            ' m_eMasse is an array of a class type, so its elements start as Nothing; Initialize
            ' is called on it here for that reason. The byte-array constructor makes the same
            ' call.
            Utility.Initialize(Me.eMasse)
        End Sub
        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMrolladenbereich"/> class.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ' Comes before Deserialize so that Initialize has already run on eMasse when
            ' Deserialize hands it to Utility. Swapping the two lines would pass the array before
            ' it is set up.
            Utility.Initialize(Me.eMasse)
            Me.Deserialize(transformation)
        End Sub
#End Region

#Region "Properties"
        ''' <summary>
        ''' First member read and written; a plain Byte, default 0, any value 0 to 255.
        ''' </summary>
        Private m_sKz As Byte
        Public Property sKz() As Byte
            Get
                Return Me.m_sKz
            End Get
            Set(ByVal value As Byte)
                Me.m_sKz = value
            End Set
        End Property
        Private m_iUrNr As New Byte2()
        Public Property iUrNr() As Byte2
            Get
                Return Me.m_iUrNr
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_iUrNr = value
            End Set
        End Property
        Private m_iIdL As New Byte2()
        Public Property iIdL() As Byte2
            Get
                Return Me.m_iIdL
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_iIdL = value
            End Set
        End Property
        Private m_iIdR As New Byte2()
        Public Property iIdR() As Byte2
            Get
                Return Me.m_iIdR
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_iIdR = value
            End Set
        End Property
        ''' <summary>
        ''' Declared with upper bound 9, so it has ten elements, indices 0 to 9. This one array
        ''' object lives as long as the instance, since the setter copies into it instead of
        ''' replacing it.
        ''' </summary>
        Private m_eMasse(9) As Byte4
        ''' <summary>
        ''' The getter returns the live array, so assigning an element through it, such as eMasse(3)
        ''' = x, changes this object directly with no null or length check.
        ''' </summary>
        Public Property eMasse() As Byte4()
            Get
                Return Me.m_eMasse
            End Get
            Set(ByVal value As Byte4())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Length must equal the ten elements already allocated: a 9- or 11-element array
                ' throws ArgumentOutOfRangeException before anything is copied.
                If Not (Me.m_eMasse.Length = value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Array.Copy copies the element references into the existing array, so both arrays
                ' then point at the same Byte4 objects. Replacing an element of the caller's array
                ' later does not affect this one.
                Array.Copy(value, Me.m_eMasse, value.Length)
            End Set
        End Property
        Private m_sPanzer As New Byte11()
        Public Property sPanzer() As Byte11
            Get
                Return Me.m_sPanzer
            End Get
            Set(ByVal value As Byte11)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sPanzer = value
            End Set
        End Property
        Private m_iBedienGruppe As New Byte2()
        Public Property iBedienGruppe() As Byte2
            Get
                Return Me.m_iBedienGruppe
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_iBedienGruppe = value
            End Set
        End Property
        Private m_iBedienBereich As New Byte2()
        Public Property iBedienBereich() As Byte2
            Get
                Return Me.m_iBedienBereich
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_iBedienBereich = value
            End Set
        End Property
        Private m_iLieferArtPanzer As New Byte2()
        Public Property iLieferArtPanzer() As Byte2
            Get
                Return Me.m_iLieferArtPanzer
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_iLieferArtPanzer = value
            End Set
        End Property
        Private m_sPanzerErw As New Byte9()
        Public Property sPanzerErw() As Byte9
            Get
                Return Me.m_sPanzerErw
            End Get
            Set(ByVal value As Byte9)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sPanzerErw = value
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
            ' Read order is the layout: sKz, iUrNr, iIdL, iIdR, the ten-element eMasse, then the
            ' five remaining fields. Serialize and SizeOf follow the same sequence.
            Dim archivestream As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(archivestream, Me.sKz)
                Utility.Deserialize(archivestream, Me.iUrNr)
                Utility.Deserialize(archivestream, Me.iIdL)
                Utility.Deserialize(archivestream, Me.iIdR)
                ' The whole array is passed in one call, at the same position as in Serialize, so
                ' its bytes sit between iIdR and sPanzer.
                Utility.Deserialize(archivestream, Me.eMasse)
                Utility.Deserialize(archivestream, Me.sPanzer)
                Utility.Deserialize(archivestream, Me.iBedienGruppe)
                Utility.Deserialize(archivestream, Me.iBedienBereich)
                Utility.Deserialize(archivestream, Me.iLieferArtPanzer)
                Utility.Deserialize(archivestream, Me.sPanzerErw)
            Finally
                ' Flush and Close run on every path; members read before a failing read are not
                ' restored.
                archivestream.Flush()
                archivestream.Close()
            End Try
        End Sub
#End Region

#Region "ISimpleCloneable Members"
        Public Function Clone() As UMrolladenbereich Implements ISimpleCloneable(Of UMrolladenbereich).Clone
            ' The parameterless constructor has already called Utility.Initialize on
            ' result.eMasse, so that array is set up before Utility.Clone receives it below.
            Dim result As New UMrolladenbereich()
            result.sKz = Me.sKz
            result.iUrNr = Me.iUrNr.Clone
            result.iIdL = Me.iIdL.Clone
            result.iIdR = Me.iIdR.Clone
            ' eMasse is not assigned through its setter; the getter hands Utility.Clone the new
            ' instance's own array as the second argument.
            Utility.Clone(Me.eMasse, result.eMasse)
            result.sPanzer = Me.sPanzer.Clone
            result.iBedienGruppe = Me.iBedienGruppe.Clone
            result.iBedienBereich = Me.iBedienBereich.Clone
            result.iLieferArtPanzer = Me.iLieferArtPanzer.Clone
            result.sPanzerErw = Me.sPanzerErw.Clone
            Return result
        End Function

        ''' <summary>
        ''' Sums the ten members in the same order as Serialize, with eMasse counted as one term;
        ''' the outer 0 terms keep each field line in the same "+ _" form.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 + _
                Utility.SizeOf(Me.sKz) + _
                Utility.SizeOf(Me.iUrNr) + _
                Utility.SizeOf(Me.iIdL) + _
                Utility.SizeOf(Me.iIdR) + _
                Utility.SizeOf(Me.eMasse) + _
                Utility.SizeOf(Me.sPanzer) + _
                Utility.SizeOf(Me.iBedienGruppe) + _
                Utility.SizeOf(Me.iBedienBereich) + _
                Utility.SizeOf(Me.iLieferArtPanzer) + _
                Utility.SizeOf(Me.sPanzerErw) + _
                0
        End Function
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Created with the total from SizeOf before any write, so SizeOf must already cover
            ' every member Serialize writes.
            Dim archivestream As New Framework.IO.ArchiveStream(Me.SizeOf)
            Dim result() As Byte = Nothing
            Try
                archivestream.WriteBytes(Utility.Serialize(Me.sKz))
                archivestream.WriteBytes(Utility.Serialize(Me.iUrNr))
                archivestream.WriteBytes(Utility.Serialize(Me.iIdL))
                archivestream.WriteBytes(Utility.Serialize(Me.iIdR))
                archivestream.WriteBytes(Utility.Serialize(Me.eMasse))
                archivestream.WriteBytes(Utility.Serialize(Me.sPanzer))
                archivestream.WriteBytes(Utility.Serialize(Me.iBedienGruppe))
                archivestream.WriteBytes(Utility.Serialize(Me.iBedienBereich))
                archivestream.WriteBytes(Utility.Serialize(Me.iLieferArtPanzer))
                archivestream.WriteBytes(Utility.Serialize(Me.sPanzerErw))
                ' Reached only after all ten writes succeed. A failing write skips it and the
                ' exception leaves after Finally, so the initial Nothing is not returned.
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
