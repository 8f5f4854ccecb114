' Holds one fixed-layout binary record as eight fields and converts it to and from a byte array
' through the ITransformable members. Serialize writes the fields into an ArchiveStream built from
' SizeOf, and Deserialize reads them back in the same order. The field order in Serialize,
' Deserialize, SizeOf and Clone is therefore the record layout, and all four must change together.
' The four array fields are created with two elements each and never replaced, because their
' setters copy into the existing arrays, so their length stays fixed for the life of the instance.
Option Explicit On

Namespace Types
	''' <summary>
	'''  Wrapper für struct UMTMKflgaufBld von Metiwin.
	''' </summary>
	Public NotInheritable Class UMTMKflgaufBld
		Implements ISimpleCloneable(Of UMTMKflgaufBld), ITransformable
        
        Private m_satzart As Byte2
        Private m_lgtype As Byte2
        ''' <summary>
        ''' m_x, m_vs, m_awinkel and m_lspnr are each allocated with upper bound 1, that is two
        ''' elements, and keep that length because their setters copy into them instead of swapping
        ''' the array.
        ''' </summary>
        Private m_x As Byte4()
        Private m_vs As Byte4()
        Private m_awinkel As Byte4()
        Private m_lspnr As Byte4()
        Private m_feldnr As Byte2
        Private m_system As Byte11
        
		Public Sub New()
            MyBase.New()
            
            m_satzart = New Byte2
            m_lgtype = New Byte2
            m_x = New Byte4(1) {}
            m_vs = New Byte4(1) {}
            m_awinkel = New Byte4(1) {}
            m_lspnr = New Byte4(1) {}
            m_feldnr = New Byte2
            m_system = New Byte11
            ' Only the parameterless constructor passes the arrays to Utility.Initialize; the
            ' byte-array constructor hands the freshly allocated arrays straight to Deserialize.
            Utility.Initialize(Of Byte4)(x)
            Utility.Initialize(Of Byte4)(vs)
            Utility.Initialize(Of Byte4)(awinkel)
            Utility.Initialize(Of Byte4)(lspnr)
        End Sub
        
		Public Sub New(ByVal transformation As Byte())
            MyBase.New
            
            m_satzart = New Byte2
            m_lgtype = New Byte2
            m_x = New Byte4(1) {}
            m_vs = New Byte4(1) {}
            m_awinkel = New Byte4(1) {}
            m_lspnr = New Byte4(1) {}
            m_feldnr = New Byte2
            m_system = New Byte11
            ' Every field is allocated before Deserialize runs, so its property reads return
            ' non-null objects and arrays of the expected length to fill.
            Deserialize(transformation)
        End Sub
        
		Public Property satzart() As Byte2
			Get
				Return m_satzart
			End Get
			Set
                ' Setters reject Nothing, so a field never becomes null after construction; the
                ' object is stored by reference, so later changes made through the caller's
                ' reference show up in this instance.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_satzart = value
			End Set
		End Property
        
		Public Property lgtype() As Byte2
			Get
				Return m_lgtype
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_lgtype = value
			End Set
		End Property
        
		Public Property x() As Byte4()
			Get
				' The getter returns the internal array itself, so writing an element through it
				' changes this instance directly.
				Return m_x
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' The length must match the existing array: here that is two elements, so a one-
                ' or three-element value throws ArgumentOutOfRangeException and leaves the field
                ' unchanged.
                If (Me.m_x.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Array.Copy copies element references into the existing array, so the instance
                ' keeps its own array but shares the element objects with the caller's array.
                Array.Copy(value, Me.m_x, value.Length)
			End Set
		End Property
        
		Public Property vs() As Byte4()
			Get
				Return m_vs
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_vs.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_vs, value.Length)
			End Set
		End Property
        
		Public Property awinkel() As Byte4()
			Get
				Return m_awinkel
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_awinkel.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_awinkel, value.Length)
			End Set
		End Property
        
		Public Property lspnr() As Byte4()
			Get
				Return m_lspnr
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_lspnr.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_lspnr, value.Length)
			End Set
		End Property
        
		Public Property feldnr() As Byte2
			Get
				Return m_feldnr
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_feldnr = value
			End Set
		End Property
        
		Public Property system() As Byte11
			Get
				Return m_system
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_system = value
			End Set
		End Property
        
        ''' <summary>
        ''' ODP-Typversion
        ''' </summary>
        Private Const s_Version As Integer = 1
        
        ''' <summary>
        '''  Die ODP-Version.
        ''' </summary>
		Public ReadOnly Property Version() As Integer Implements ITransformable.Version
			Get
                Return s_Version
			End Get
		End Property
        
        ''' <summary>
        '''  Wandeln Binärer zur Klasseninstanz.
        ''' </summary>
        ''' <param name="transformation">Die Binärdarstellung.</param>
		Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim stream As Telbetra.Framework.IO.ArchiveStream
            stream = New Telbetra.Framework.IO.ArchiveStream(transformation)
            ' Each call continues on the same stream where the previous one stopped, so this order
            ' must match Serialize exactly; moving or adding a field in only one of the two
            ' methods misreads every field after it.
            Try
                Utility.Deserialize(stream, Me.satzart)
                Utility.Deserialize(stream, Me.lgtype)
                Utility.Deserialize(stream, Me.x)
                Utility.Deserialize(stream, Me.vs)
                Utility.Deserialize(stream, Me.awinkel)
                Utility.Deserialize(stream, Me.lspnr)
                Utility.Deserialize(stream, Me.feldnr)
                Utility.Deserialize(stream, Me.system)
            Finally
                ' Flush and Close run even when a read throws; the exception still reaches the
                ' caller, and fields already read are not rolled back.
                stream.Flush
                stream.Close
            End Try
		End Sub
        
		Public Function Clone() As UMTMKflgaufBld Implements ISimpleCloneable(Of UMTMKflgaufBld).Clone
            Dim strukt As UMTMKflgaufBld
            ' The copy comes from the parameterless constructor, so its arrays already have two
            ' elements for Utility.Clone to fill.
            strukt = New UMTMKflgaufBld
            ' Each scalar field receives the result of its own Clone rather than the same
            ' reference this instance holds.
            strukt.satzart = Me.satzart.Clone
            strukt.lgtype = Me.lgtype.Clone
            Utility.Clone(Of Byte4)(Me.x, strukt.x)
            Utility.Clone(Of Byte4)(Me.vs, strukt.vs)
            Utility.Clone(Of Byte4)(Me.awinkel, strukt.awinkel)
            Utility.Clone(Of Byte4)(Me.lspnr, strukt.lspnr)
            strukt.feldnr = Me.feldnr.Clone
            strukt.system = Me.system.Clone
            Return strukt
		End Function
        
        ''' <summary>
        '''  Liefert die Größe in Byte wenn serialisiert.
        ''' </summary>
        ''' <returns>Liefert die Größe.</returns>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer
            ' Sums the sizes of all eight fields in record order; Serialize passes this total to
            ' the ArchiveStream constructor, so a field added to Serialize must be added here too.
            size = 0
            size += Utility.SizeOf(Me.satzart)
            size += Utility.SizeOf(Me.lgtype)
            size += Utility.SizeOf(Me.x)
            size += Utility.SizeOf(Me.vs)
            size += Utility.SizeOf(Me.awinkel)
            size += Utility.SizeOf(Me.lspnr)
            size += Utility.SizeOf(Me.feldnr)
            size += Utility.SizeOf(Me.system)
            Return size
		End Function
        
        ''' <summary>
        '''  Schreibt den Status der Klasseninstanz in ein Binärformat
        '''  und liefert dieses.
        ''' </summary>
        ''' <returns>Die Binärdarstellung.</returns>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim result As Byte()
            Dim stream As Telbetra.Framework.IO.ArchiveStream
            stream = New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf)
            ' result stays Nothing until ToArray succeeds; if a write throws, Return is not
            ' reached and the exception propagates after the Finally block.
            result = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(Me.satzart))
                stream.WriteBytes(Utility.Serialize(Me.lgtype))
                stream.WriteBytes(Utility.Serialize(Me.x))
                stream.WriteBytes(Utility.Serialize(Me.vs))
                stream.WriteBytes(Utility.Serialize(Me.awinkel))
                stream.WriteBytes(Utility.Serialize(Me.lspnr))
                stream.WriteBytes(Utility.Serialize(Me.feldnr))
                stream.WriteBytes(Utility.Serialize(Me.system))
                ' The bytes are taken inside Try, before the Finally block closes the stream.
                result = stream.ToArray
            Finally
                stream.Flush
                stream.Close
            End Try
            Return result
		End Function
	End Class
End Namespace
