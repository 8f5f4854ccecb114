' Holds a fixed record of nine fields and turns it into a byte array and back through
' ArchiveStream and the Utility helpers. Serialize sizes the stream with SizeOf and writes each
' field in declaration order. Deserialize reads the same order back into the existing field
' objects, and the byte-array constructor is a new instance followed by Deserialize. Object fields
' start as new instances and their setters refuse Nothing, so SizeOf, Serialize and Clone use them
' without null tests. Clone gives the copy its own field objects.
Namespace Types
    Public NotInheritable Class UMrolladenansobenX
        Implements ISimpleCloneable(Of UMrolladenansobenX), ITransformable

#Region "Ctor"
        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMrolladenansobenX"/> class.
        ''' </summary>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMrolladenansobenX"/> class.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ' VB runs the field initializers before this body, so Deserialize works on freshly
            ' created field objects rather than on Nothing. If it throws, construction fails and
            ' no half-read instance is handed out.
            Me.Deserialize(transformation)
        End Sub
#End Region

#Region "Properties"
        ''' <summary>
        ''' Created up front so iZwNr never starts as Nothing; with the setter's check it stays
        ''' non-null for the life of the object.
        ''' </summary>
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
        Private m_sAnsOben As New Byte11X()
        Public Property sAnsOben() As Byte11X
            Get
                Return Me.m_sAnsOben
            End Get
            Set(ByVal value As Byte11X)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sAnsOben = value
            End Set
        End Property
        ''' <summary>
        ''' Plain Byte, default 0, with no validation: every value from 0 to 255 is stored and
        ''' written unchanged.
        ''' </summary>
        Private m_sAnsObenNr As Byte
        Public Property sAnsObenNr() As Byte
            Get
                Return Me.m_sAnsObenNr
            End Get
            Set(ByVal value As Byte)
                Me.m_sAnsObenNr = value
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
        Private m_sFormelFl As Byte
        Public Property sFormelFl() As Byte
            Get
                Return Me.m_sFormelFl
            End Get
            Set(ByVal value As Byte)
                Me.m_sFormelFl = value
            End Set
        End Property
        Private m_eKorrFl As New Byte4()
        Public Property eKorrFl() As Byte4
            Get
                Return Me.m_eKorrFl
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_eKorrFl = value
            End Set
        End Property
        Private m_sFormelAb As Byte
        Public Property sFormelAb() As Byte
            Get
                Return Me.m_sFormelAb
            End Get
            Set(ByVal value As Byte)
                Me.m_sFormelAb = value
            End Set
        End Property
        Private m_eKorrAb As New Byte4()
        Public Property eKorrAb() As Byte4
            Get
                Return Me.m_eKorrAb
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_eKorrAb = value
            End Set
        End Property
#End Region

#Region "Methods"
#Region "ITransformable Members"
        ''' <summary>
        ''' Version always returns this constant 1. Neither Serialize nor Deserialize writes or
        ''' reads it, so the bytes themselves carry no version mark.
        ''' </summary>
        Private Const s_Version As Int32 = 1
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' The reads below must keep exactly the order of the writes in Serialize. Swapping two
            ' of them, say sFormel and eKorrektur, would make each read consume bytes that
            ' Serialize wrote for a different field.
            Dim archivestream As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(archivestream, Me.iZwNr)
                Utility.Deserialize(archivestream, Me.sAnsOben)
                Utility.Deserialize(archivestream, Me.sAnsObenNr)
                Utility.Deserialize(archivestream, Me.sFormel)
                Utility.Deserialize(archivestream, Me.eKorrektur)
                Utility.Deserialize(archivestream, Me.sFormelFl)
                Utility.Deserialize(archivestream, Me.eKorrFl)
                Utility.Deserialize(archivestream, Me.sFormelAb)
                Utility.Deserialize(archivestream, Me.eKorrAb)
            Finally
                ' Flush and Close run whether the reads succeed or throw; nothing here restores
                ' fields that earlier reads already changed.
                archivestream.Flush()
                archivestream.Close()
            End Try
        End Sub
#End Region

#Region "ISimpleCloneable Members"
        ''' <summary>
        ''' The With initializer assigns through the property setters, so their null checks also
        ''' guard each Clone result. Object fields get what their own Clone returns instead of this
        ''' instance's objects, and Byte fields are copied by value.
        ''' </summary>
        Public Function Clone() As UMrolladenansobenX Implements ISimpleCloneable(Of UMrolladenansobenX).Clone
            Return New UMrolladenansobenX() With { _
                .iZwNr = Me.iZwNr.Clone, _
                .sAnsOben = Me.sAnsOben.Clone, _
                .sAnsObenNr = Me.sAnsObenNr, _
                .sFormel = Me.sFormel, _
                .eKorrektur = Me.eKorrektur.Clone, _
                .sFormelFl = Me.sFormelFl, _
                .eKorrFl = Me.eKorrFl.Clone, _
                .sFormelAb = Me.sFormelAb, _
                .eKorrAb = Me.eKorrAb.Clone _
                }
        End Function

        ''' <summary>
        ''' Covers exactly the nine fields that Serialize writes. The leading and trailing 0 let
        ''' every field line end the same way with "+ _", so a field line can be added or removed
        ''' alone. A field written in Serialize but left out here would make the size handed to
        ''' ArchiveStream disagree with the bytes written.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 + _
                Utility.SizeOf(Me.iZwNr) + _
                Utility.SizeOf(Me.sAnsOben) + _
                Utility.SizeOf(Me.sAnsObenNr) + _
                Utility.SizeOf(Me.sFormel) + _
                Utility.SizeOf(Me.eKorrektur) + _
                Utility.SizeOf(Me.sFormelFl) + _
                Utility.SizeOf(Me.eKorrFl) + _
                Utility.SizeOf(Me.sFormelAb) + _
                Utility.SizeOf(Me.eKorrAb) + _
                0
        End Function
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim archivestream As New Framework.IO.ArchiveStream(Me.SizeOf)
            Dim result() As Byte = Nothing
            Try
                archivestream.WriteBytes(Utility.Serialize(Me.iZwNr))
                archivestream.WriteBytes(Utility.Serialize(Me.sAnsOben))
                archivestream.WriteBytes(Utility.Serialize(Me.sAnsObenNr))
                archivestream.WriteBytes(Utility.Serialize(Me.sFormel))
                archivestream.WriteBytes(Utility.Serialize(Me.eKorrektur))
                archivestream.WriteBytes(Utility.Serialize(Me.sFormelFl))
                archivestream.WriteBytes(Utility.Serialize(Me.eKorrFl))
                archivestream.WriteBytes(Utility.Serialize(Me.sFormelAb))
                archivestream.WriteBytes(Utility.Serialize(Me.eKorrAb))
                ' ToArray is reached only after all nine writes succeed. If one throws, the
                ' exception passes through Finally and the Return below never runs, so the initial
                ' Nothing in result is not returned.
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
