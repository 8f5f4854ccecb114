' Holds a record of three Short values (iTeilNr, iIdx, iVbSnr), an active flag and an echtkoord
' coordinate, and converts it to and from a byte array for ITransformable. Serialize creates an
' ArchiveStream from the byte count SizeOf reports, writes the five fields in a fixed order and
' returns the array. Deserialize, which the byte-array constructor also runs, reads the same five
' fields back in that same order, so Serialize, SizeOf and Deserialize must change together. Clone
' builds a new instance and copies the values, taking tKoord through its own Clone.
Imports Telbetra.Framework.IO


Namespace Types
    ''' <summary>
    ''' auswertestueckliste
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class AuswertungKlinkschiene : Implements ISimpleCloneable(Of AuswertungKlinkschiene), ITransformable

        ''' <summary>
        ''' version number
        ''' </summary>
        ''' <remarks>
        ''' <list type="bullet">
        '''   <item>Version 1: initial implementation</item>
        ''' </list>
        ''' </remarks>
        Private Const s_Version As Integer = 1

#Region "Declarations: Constructor"

        ''' <summary>
        ''' Creating the coordinate object here means tKoord is never Nothing, and the setter keeps
        ''' that rule by throwing ArgumentNullException.
        ''' </summary>
        Public Sub New()

            ' Set initial value
            Me.m_tKoord = New echtkoord

        End Sub

        ''' <summary>
        ''' The coordinate object is created before Deserialize runs, so tKoord, the last of the
        ''' five fields read, already holds an object when the read reaches it.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)

            ' Set initial value
            Me.m_tKoord = New echtkoord

            ' Call Deserialize.
            Me.Deserialize(transformation)

        End Sub

#End Region
        Private m_iTeilNr As Short
        Private m_iIdx As Short
        Private m_iVbSnr As Short
        Private m_bAktiv As Boolean
        Private m_tKoord As echtkoord

        Public Property iTeilNr As Short
            Get
                Return Me.m_iTeilNr
            End Get
            Set(value As Short)
                Me.m_iTeilNr = value
            End Set
        End Property
        Public Property iIdx As Short
            Get
                Return Me.m_iIdx
            End Get
            Set(value As Short)
                Me.m_iIdx = value
            End Set
        End Property
        Public Property iVbSnr As Short
            Get
                Return Me.m_iVbSnr
            End Get
            Set(value As Short)
                Me.m_iVbSnr = value
            End Set
        End Property
        Public Property bAktiv As Boolean
            Get
                Return Me.m_bAktiv
            End Get
            Set(value As Boolean)
                Me.m_bAktiv = value
            End Set
        End Property
        Public Property tKoord() As echtkoord
            Get
                Return Me.m_tKoord
            End Get
            Set(ByVal value As echtkoord)
                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If
                Me.m_tKoord = value
            End Set
        End Property

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads iTeilNr, iIdx, iVbSnr, bAktiv and tKoord in exactly the order Serialize writes
        ''' them, so bytes written in any other order would land in the wrong properties. The
        ''' Finally block flushes and closes the reader even when a read throws.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize

            Dim reader As New ArchiveStream(transformation)
            Try

                Utility.Deserialize(reader, Me.iTeilNr)
                Utility.Deserialize(reader, Me.iIdx)
                Utility.Deserialize(reader, Me.iVbSnr)
                Utility.Deserialize(reader, Me.bAktiv)
                Utility.Deserialize(reader, Me.tKoord)

            Finally
                reader.Flush()
                reader.Close()
            End Try

        End Sub

        ''' <summary>
        ''' The three numbers and the flag are value types and copy over directly. tKoord goes
        ''' through the setter with the result of echtkoord's Clone rather than this instance's
        ''' reference.
        ''' </summary>
        Public Shadows Function Clone() As AuswertungKlinkschiene Implements ISimpleCloneable(Of AuswertungKlinkschiene).Clone

            Dim clonedObj As New AuswertungKlinkschiene

            clonedObj.iTeilNr = Me.iTeilNr
            clonedObj.iIdx = Me.iIdx
            clonedObj.iVbSnr = Me.iVbSnr
            clonedObj.bAktiv = Me.bAktiv
            clonedObj.tKoord = Me.tKoord.Clone

            Return clonedObj
        End Function

        ''' <summary>
        ''' Adds up Utility.SizeOf for the same five fields that Serialize writes. Serialize uses
        ''' this total when it creates its ArchiveStream, so a field added to one method must be
        ''' added to the other.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return 0 _
                + Utility.SizeOf(Me.iTeilNr) _
                + Utility.SizeOf(Me.iIdx) _
                + Utility.SizeOf(Me.iVbSnr) _
                + Utility.SizeOf(Me.bAktiv) _
                + Utility.SizeOf(Me.tKoord)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            Dim writer As New ArchiveStream(SizeOf)
            Try

                writer.WriteBytes(Utility.Serialize(Me.iTeilNr))
                writer.WriteBytes(Utility.Serialize(Me.iIdx))
                writer.WriteBytes(Utility.Serialize(Me.iVbSnr))
                writer.WriteBytes(Utility.Serialize(Me.bAktiv))
                writer.WriteBytes(Utility.Serialize(Me.tKoord))

                ' The array is taken here, before the Finally block flushes and closes the writer,
                ' because the Return expression is evaluated before Finally runs.
                Return writer.ToArray

            Finally
                writer.Flush()
                writer.Close()
            End Try

        End Function
    End Class
End Namespace
