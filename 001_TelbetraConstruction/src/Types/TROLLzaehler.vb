' Holds eight Short values and turns them into and out of a byte array through ArchiveStream and
' the Utility helpers, and also copies them field by field. Serialize asks SizeOf for the buffer
' size and then writes the values in a fixed order. Deserialize reads them back in that same
' order, and the byte-array constructor also reaches it. The field order is the whole format,
' because no field names, no count and no Version value are written. Reordering, adding or
' removing a field in one of these methods without the others breaks reading of existing byte
' arrays.
Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class TROLLzaehler
        Implements ISimpleCloneable(Of TROLLzaehler)
        Implements ITransformable

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Builds the object straight from bytes made by Serialize, and any exception inside
        ''' Deserialize propagates out of the constructor.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

        Private m_iAnzBer As Short
        Public Property iAnzBer() As Short
            Get
                Return m_iAnzBer
            End Get
            Set(ByVal value As Short)
                m_iAnzBer = value
            End Set
        End Property

        Private m_iAnzUrPf As Short
        Public Property iAnzUrPf() As Short
            Get
                Return m_iAnzUrPf
            End Get
            Set(ByVal value As Short)
                m_iAnzUrPf = value
            End Set
        End Property

        Private m_iAnzSonst As Short
        Public Property iAnzSonst() As Short
            Get
                Return m_iAnzSonst
            End Get
            Set(ByVal value As Short)
                m_iAnzSonst = value
            End Set
        End Property

        Private m_iAnzAnsU As Short
        Public Property iAnzAnsU() As Short
            Get
                Return m_iAnzAnsU
            End Get
            Set(ByVal value As Short)
                m_iAnzAnsU = value
            End Set
        End Property

        Private m_iAnzAnsO As Short
        Public Property iAnzAnsO() As Short
            Get
                Return m_iAnzAnsO
            End Get
            Set(ByVal value As Short)
                m_iAnzAnsO = value
            End Set
        End Property

        Private m_iAnzProf As Short
        Public Property iAnzProf() As Short
            Get
                Return m_iAnzProf
            End Get
            Set(ByVal value As Short)
                m_iAnzProf = value
            End Set
        End Property

        Private m_iAnzId As Short
        Public Property iAnzId() As Short
            Get
                Return m_iAnzId
            End Get
            Set(ByVal value As Short)
                m_iAnzId = value
            End Set
        End Property

        Private m_iAnzBedien As Short
        Public Property iAnzBedien() As Short
            Get
                Return m_iAnzBedien
            End Get
            Set(ByVal value As Short)
                m_iAnzBedien = value
            End Set
        End Property

        ''' <summary>
        ''' Version is a compile-time constant reported through ITransformable; Serialize does not
        ''' write it, so incoming bytes are never checked against it here.
        ''' </summary>
        Private Const s_Version As Integer = 1
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the eight values in exactly the order Serialize writes them; what happens with too
        ''' few bytes is decided by ArchiveStream and Utility, not here.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim archivStream = New ArchiveStream(transformation)
            Try
                Utility.Deserialize(archivStream, Me.iAnzBer)
                Utility.Deserialize(archivStream, Me.iAnzUrPf)
                Utility.Deserialize(archivStream, Me.iAnzSonst)
                Utility.Deserialize(archivStream, Me.iAnzAnsU)
                Utility.Deserialize(archivStream, Me.iAnzAnsO)
                Utility.Deserialize(archivStream, Me.iAnzProf)
                Utility.Deserialize(archivStream, Me.iAnzId)
                Utility.Deserialize(archivStream, Me.iAnzBedien)
            Finally
                ' Flush and Close sit in Finally, so the stream is released whether or not a read
                ' throws.
                archivStream.Flush()
                archivStream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Every field is a Short, so plain assignments give a fully independent copy.
        ''' </summary>
        Public Function Clone() As TROLLzaehler Implements ISimpleCloneable(Of TROLLzaehler).Clone
            Dim klon As New TROLLzaehler
            klon.iAnzBer = Me.iAnzBer
            klon.iAnzUrPf = Me.iAnzUrPf
            klon.iAnzSonst = Me.iAnzSonst
            klon.iAnzAnsU = Me.iAnzAnsU
            klon.iAnzAnsO = Me.iAnzAnsO
            klon.iAnzProf = Me.iAnzProf
            klon.iAnzId = Me.iAnzId
            klon.iAnzBedien = Me.iAnzBedien
            Return klon
        End Function

        ''' <summary>
        ''' Sums Utility.SizeOf over the same eight fields that Serialize writes, so the stream is
        ''' sized for exactly its output; if Utility.SizeOf gave 2 for a Short, the result would be
        ''' 8 × 2 = 16. The leading 0 only lets every field line start with a plus.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 + _
                Utility.SizeOf(Me.iAnzBer) + _
                Utility.SizeOf(Me.iAnzUrPf) + _
                Utility.SizeOf(Me.iAnzSonst) + _
                Utility.SizeOf(Me.iAnzAnsU) + _
                Utility.SizeOf(Me.iAnzAnsO) + _
                Utility.SizeOf(Me.iAnzProf) + _
                Utility.SizeOf(Me.iAnzId) + _
                Utility.SizeOf(Me.iAnzBedien)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Preallocates with SizeOf, so a field added to Serialize but not to SizeOf would
            ' leave the preallocated size too small.
            Dim archivStream = New ArchiveStream(Me.SizeOf())
            ' Stays Nothing until every write succeeds; if a write throws, Finally still closes
            ' the stream and the exception leaves before Return.
            Dim transformation As Byte() = Nothing
            Try
                archivStream.WriteBytes(Utility.Serialize(Me.iAnzBer))
                archivStream.WriteBytes(Utility.Serialize(Me.iAnzUrPf))
                archivStream.WriteBytes(Utility.Serialize(Me.iAnzSonst))
                archivStream.WriteBytes(Utility.Serialize(Me.iAnzAnsU))
                archivStream.WriteBytes(Utility.Serialize(Me.iAnzAnsO))
                archivStream.WriteBytes(Utility.Serialize(Me.iAnzProf))
                archivStream.WriteBytes(Utility.Serialize(Me.iAnzId))
                archivStream.WriteBytes(Utility.Serialize(Me.iAnzBedien))
                ' The array is taken inside Try, before Close in Finally runs.
                transformation = archivStream.ToArray()
            Finally
                archivStream.Flush()
                archivStream.Close()
            End Try
            Return transformation
        End Function
    End Class
End Namespace
