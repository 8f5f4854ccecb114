' Holds a fixed-layout record of seven leading fields followed by three Btrievekey sub-records,
' and turns it into a byte array and back. Serialize asks SizeOf for the total size, opens an
' ArchiveStream of that size, and appends each field through Utility.Serialize. Deserialize, which
' the byte-array constructor calls, reads the same fields back in the same sequence. The field
' lists in Deserialize, SizeOf and Serialize must therefore stay in step. Clone builds a copy
' whose Byte4, Byte2 and key objects come from their own Clone calls rather than being shared.
Imports Telbetra.Framework

Namespace Types
    Public NotInheritable Class BtrieveCreate
        Implements ISimpleCloneable(Of BtrieveCreate)
        Implements ITransformable

        ' Constants
        Private Const s_Version As Integer = 1

        ' Fields
        Private m_recordlength As Short
        Private m_pagesize As Short
        Private m_numberofindex As Short
        ''' <summary>
        ''' Reference-typed fields start with fresh instances, so a new object can be sized,
        ''' serialized and cloned at once. The setters below refuse Nothing, so these fields stay
        ''' non-null.
        ''' </summary>
        Private m_filenotused As New Byte4
        Private m_fileflags As Short
        Private m_Reserved As New Byte2
        Private m_allocation As Short
        Private m_keys1 As New Btrievekey
        Private m_keys2 As New Btrievekey
        Private m_keys3 As New Btrievekey

        ' Properties
        Public Property recordlength As Short
            Get
                Return m_recordlength
            End Get
            Set(ByVal value As Short)
                m_recordlength = value
            End Set
        End Property

        Public Property pagesize As Short
            Get
                Return m_pagesize
            End Get
            Set(ByVal value As Short)
                m_pagesize = value
            End Set
        End Property

        Public Property numberofindex As Short
            Get
                Return m_numberofindex
            End Get
            Set(ByVal value As Short)
                m_numberofindex = value
            End Set
        End Property

        ''' <summary>
        ''' The setter stores the given Byte4 itself, not a copy, so the caller and this record
        ''' share that instance afterwards.
        ''' </summary>
        Public Property filenotused As Byte4
            Get
                Return m_filenotused
            End Get
            Set(value As Byte4)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_filenotused = value
            End Set
        End Property

        Public Property fileflags As Short
            Get
                Return m_fileflags
            End Get
            Set(ByVal value As Short)
                m_fileflags = value
            End Set
        End Property

        Public Property Reserved As Byte2
            Get
                Return m_Reserved
            End Get
            Set(value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_Reserved = value
            End Set
        End Property

        Public Property allocation As Short
            Get
                Return m_allocation
            End Get
            Set(ByVal value As Short)
                m_allocation = value
            End Set
        End Property

        ''' <summary>
        ''' keys1, keys2 and keys3 follow the same rule: Nothing is rejected and the given instance
        ''' is stored by reference.
        ''' </summary>
        Public Property keys1 As Btrievekey
            Get
                Return m_keys1
            End Get
            Set(value As Btrievekey)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_keys1 = value
            End Set
        End Property

        Public Property keys2 As Btrievekey
            Get
                Return m_keys2
            End Get
            Set(value As Btrievekey)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_keys2 = value
            End Set
        End Property

        Public Property keys3 As Btrievekey
            Get
                Return m_keys3
            End Get
            Set(value As Btrievekey)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_keys3 = value
            End Set
        End Property

        ' Constructor
        Public Sub New()
            ' do nothing
        End Sub

        ''' <summary>
        ''' Field initializers run before this body, so the Byte4, Byte2 and Btrievekey objects
        ''' already exist when Deserialize reads into them. The bytes are read in the layout that
        ''' Serialize writes.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Me.Deserialize(transformation)
        End Sub

        ' ITransformable -------------------------------------------------------

        Public ReadOnly Property Version As Integer _
            Implements ITransformable.Version

            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) _
            Implements ITransformable.Deserialize

            ' Each call takes the next field from the stream. Moving one line here without the
            ' same move in Serialize shifts every later field onto the wrong bytes. Finally closes
            ' the stream whether or not a read throws.
            Dim stream As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, Me.recordlength)
                Utility.Deserialize(stream, Me.pagesize)
                Utility.Deserialize(stream, Me.numberofindex)
                Utility.Deserialize(stream, Me.filenotused)
                Utility.Deserialize(stream, Me.fileflags)
                Utility.Deserialize(stream, Me.Reserved)
                Utility.Deserialize(stream, Me.allocation)
                Utility.Deserialize(stream, Me.keys1)
                Utility.Deserialize(stream, Me.keys2)
                Utility.Deserialize(stream, Me.keys3)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Clone() As BtrieveCreate _
            Implements ISimpleCloneable(Of BtrieveCreate).Clone

            ' Scalar Short values copy by value. Byte4, Byte2 and the three keys go through their
            ' own Clone, so the copy does not hold this instance's sub-objects.
            Clone = New BtrieveCreate
            Clone.recordlength = Me.recordlength
            Clone.pagesize = Me.pagesize
            Clone.numberofindex = Me.numberofindex
            Clone.filenotused = Me.filenotused.Clone
            Clone.fileflags = Me.fileflags
            Clone.Reserved = Me.Reserved.Clone
            Clone.allocation = Me.allocation
            Clone.keys1 = Me.keys1.Clone
            Clone.keys2 = Me.keys2.Clone
            Clone.keys3 = Me.keys3.Clone

        End Function

        Public Function SizeOf() As Integer _
            Implements ITransformable.SizeOf

            ' Sums Utility.SizeOf for each field, including each nested key, in the same sequence
            ' as Serialize. Serialize passes the total to the ArchiveStream constructor.
            SizeOf = 0 +
            Utility.SizeOf(Me.recordlength) +
            Utility.SizeOf(Me.pagesize) +
            Utility.SizeOf(Me.numberofindex) +
            Utility.SizeOf(Me.filenotused) +
            Utility.SizeOf(Me.fileflags) +
            Utility.SizeOf(Me.Reserved) +
            Utility.SizeOf(Me.allocation) +
            Utility.SizeOf(Me.keys1) +
            Utility.SizeOf(Me.keys2) +
            Utility.SizeOf(Me.keys3)
        End Function

        Public Function Serialize() As Byte() _
            Implements ITransformable.Serialize

            ' Writes fields in the order Deserialize reads them. Return sits inside Try, so
            ' ToArray takes the bytes before the Finally block flushes and closes the stream.
            Dim stream As New Framework.IO.ArchiveStream(Me.SizeOf)
            Serialize = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(Me.recordlength))
                stream.WriteBytes(Utility.Serialize(Me.pagesize))
                stream.WriteBytes(Utility.Serialize(Me.numberofindex))
                stream.WriteBytes(Utility.Serialize(Me.filenotused))
                stream.WriteBytes(Utility.Serialize(Me.fileflags))
                stream.WriteBytes(Utility.Serialize(Me.Reserved))
                stream.WriteBytes(Utility.Serialize(Me.allocation))
                stream.WriteBytes(Utility.Serialize(Me.keys1))
                stream.WriteBytes(Utility.Serialize(Me.keys2))
                stream.WriteBytes(Utility.Serialize(Me.keys3))

                Return stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try

        End Function

    End Class
End Namespace
