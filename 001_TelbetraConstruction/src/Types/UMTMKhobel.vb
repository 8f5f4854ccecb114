' Holds a four-field binary record and converts it to and from bytes through the ITransformable
' members. The fields are satzart, lgtype, the two-element array x and the single value vs.
' Serialize writes them in that order into an ArchiveStream built from SizeOf, and Deserialize
' reads them back in the same order. Clone copies each field into a new instance made by the
' parameterless constructor.
Option Explicit On

Namespace Types
	''' <summary>
	'''  Wrapper für struct UMTMKhobel von Metiwin.
	''' </summary>
	Public NotInheritable Class UMTMKhobel
		Implements ISimpleCloneable(Of UMTMKhobel), ITransformable
        
        Private m_satzart As Byte2
        Private m_lgtype As Byte2
        Private m_x As Byte4()
        Private m_vs As Byte4
        
		Public Sub New()
            MyBase.New()
            
            m_satzart = New Byte2
            m_lgtype = New Byte2
            ' Upper bound 1 gives x two elements; the setter copies into this array, so its length
            ' stays two.
            m_x = New Byte4(1) {}
            ' Here vs is a single Byte4 rather than an array, so it is cloned and serialized as
            ' one value.
            m_vs = New Byte4
            ' The byte-array constructor skips this call and relies on Deserialize to fill x.
            Utility.Initialize(Of Byte4)(x)
        End Sub
        
		Public Sub New(ByVal transformation As Byte())
            MyBase.New
            
            m_satzart = New Byte2
            m_lgtype = New Byte2
            m_x = New Byte4(1) {}
            m_vs = New Byte4
            ' Fields are allocated before Deserialize so its property reads return non-null
            ' targets.
            Deserialize(transformation)
        End Sub
        
		Public Property satzart() As Byte2
			Get
				Return m_satzart
			End Get
			Set
                ' Nothing is rejected, so the field stays non-null; the object is stored by
                ' reference, not copied.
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
				Return m_x
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' x has two elements, so assigning a one- or three-element array throws
                ' ArgumentOutOfRangeException and leaves x unchanged.
                If (Me.m_x.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Only element references are copied, so this instance keeps its own array but
                ' shares the elements with the caller's array.
                Array.Copy(value, Me.m_x, value.Length)
			End Set
		End Property
        
		Public Property vs() As Byte4
			Get
				Return m_vs
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_vs = value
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
            ' The four reads share one stream in sequence; their order must match Serialize, or
            ' later fields are read from the wrong position.
            Try
                Utility.Deserialize(stream, Me.satzart)
                Utility.Deserialize(stream, Me.lgtype)
                Utility.Deserialize(stream, Me.x)
                Utility.Deserialize(stream, Me.vs)
            Finally
                ' Runs even if a read throws; the exception still propagates, and fields read
                ' before it are not reset.
                stream.Flush
                stream.Close
            End Try
		End Sub
        
		Public Function Clone() As UMTMKhobel Implements ISimpleCloneable(Of UMTMKhobel).Clone
            Dim strukt As UMTMKhobel
            ' The parameterless constructor already gives the copy a two-element x for
            ' Utility.Clone to fill.
            strukt = New UMTMKhobel
            strukt.satzart = Me.satzart.Clone
            strukt.lgtype = Me.lgtype.Clone
            Utility.Clone(Of Byte4)(Me.x, strukt.x)
            strukt.vs = Me.vs.Clone
            Return strukt
		End Function
        
        ''' <summary>
        '''  Liefert die Größe in Byte wenn serialisiert.
        ''' </summary>
        ''' <returns>Liefert die Größe.</returns>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer
            size = 0
            ' Adds the four field sizes in record order; Serialize passes the total to the
            ' ArchiveStream constructor, so both methods must list the same fields.
            size += Utility.SizeOf(Me.satzart)
            size += Utility.SizeOf(Me.lgtype)
            size += Utility.SizeOf(Me.x)
            size += Utility.SizeOf(Me.vs)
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
            ' result is returned only if every write and ToArray succeed; otherwise the exception
            ' leaves after Flush and Close.
            result = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(Me.satzart))
                stream.WriteBytes(Utility.Serialize(Me.lgtype))
                stream.WriteBytes(Utility.Serialize(Me.x))
                stream.WriteBytes(Utility.Serialize(Me.vs))
                result = stream.ToArray
            Finally
                stream.Flush
                stream.Close
            End Try
            Return result
		End Function
	End Class
End Namespace
