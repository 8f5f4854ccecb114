' Holds a six-field binary record and converts it to and from a byte array through the
' ITransformable members, while Clone produces a separate instance. Serialize, Deserialize, SizeOf
' and Clone all walk the fields in the same order, from iSatzart through eFalzTiefe, and that
' shared order is the byte layout. The two array fields, ex and eVs, are allocated with two
' elements each and are only ever copied into, so their length is fixed.
Option Explicit On

Namespace Types
	''' <summary>
	'''  Wrapper für struct UMTMKglas von Metiwin.
	''' </summary>
	Public NotInheritable Class UMTMKglas
		Implements ISimpleCloneable(Of UMTMKglas), ITransformable
        
        Private m_iSatzart As Byte2
        Private m_iLgtype As Byte2
        ''' <summary>
        ''' Upper bound 1 gives two elements; m_ex and m_eVs keep these arrays for the life of the
        ''' instance because the setters copy into them.
        ''' </summary>
        Private m_ex As Byte4()
        Private m_eVs As Byte4()
        Private m_iGlasdicke As Byte2
        Private m_eFalzTiefe As Byte4
        
		Public Sub New()
            MyBase.New()
            
            m_iSatzart = New Byte2
            m_iLgtype = New Byte2
            m_ex = New Byte4(1) {}
            m_eVs = New Byte4(1) {}
            m_iGlasdicke = New Byte2
            m_eFalzTiefe = New Byte4
            ' The byte-array constructor skips these Initialize calls and relies on Deserialize to
            ' fill the arrays.
            Utility.Initialize(Of Byte4)(ex)
            Utility.Initialize(Of Byte4)(eVs)
        End Sub
        
		Public Sub New(ByVal transformation As Byte())
            MyBase.New
            
            m_iSatzart = New Byte2
            m_iLgtype = New Byte2
            m_ex = New Byte4(1) {}
            m_eVs = New Byte4(1) {}
            m_iGlasdicke = New Byte2
            m_eFalzTiefe = New Byte4
            ' All fields are allocated first, so Deserialize reads non-null targets and correctly
            ' sized arrays through the properties.
            Deserialize(transformation)
        End Sub
        
		Public Property iSatzart() As Byte2
			Get
				Return m_iSatzart
			End Get
			Set
                ' Nothing is rejected, so the field stays non-null; the given object is stored by
                ' reference, not copied.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_iSatzart = value
			End Set
		End Property
        
		Public Property iLgtype() As Byte2
			Get
				Return m_iLgtype
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_iLgtype = value
			End Set
		End Property
        
		Public Property ex() As Byte4()
			Get
				' Returns the live array, so element writes through the getter change this
				' instance.
				Return m_ex
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' ex always has two elements, so a value of any other length, for example three,
                ' throws ArgumentOutOfRangeException before anything is copied.
                If (Me.m_ex.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Element references are copied into the existing array, so the elements are
                ' shared with the caller's array while the array object itself stays the
                ' instance's own.
                Array.Copy(value, Me.m_ex, value.Length)
			End Set
		End Property
        
		Public Property eVs() As Byte4()
			Get
				Return m_eVs
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_eVs.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_eVs, value.Length)
			End Set
		End Property
        
		Public Property iGlasdicke() As Byte2
			Get
				Return m_iGlasdicke
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_iGlasdicke = value
			End Set
		End Property
        
		Public Property eFalzTiefe() As Byte4
			Get
				Return m_eFalzTiefe
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_eFalzTiefe = value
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
            ' Reads share one stream in sequence, so this order must stay identical to the write
            ' order in Serialize or every later field is read from the wrong position.
            Try
                Utility.Deserialize(stream, Me.iSatzart)
                Utility.Deserialize(stream, Me.iLgtype)
                Utility.Deserialize(stream, Me.ex)
                Utility.Deserialize(stream, Me.eVs)
                Utility.Deserialize(stream, Me.iGlasdicke)
                Utility.Deserialize(stream, Me.eFalzTiefe)
            Finally
                ' Runs whether or not a read throws; an exception still propagates, and fields
                ' read before it keep their new values.
                stream.Flush
                stream.Close
            End Try
		End Sub
        
		Public Function Clone() As UMTMKglas Implements ISimpleCloneable(Of UMTMKglas).Clone
            Dim strukt As UMTMKglas
            ' The parameterless constructor supplies two-element arrays, which Utility.Clone below
            ' fills from this instance's arrays.
            strukt = New UMTMKglas
            ' Scalars are assigned the results of their own Clone calls, not the references held
            ' here.
            strukt.iSatzart = Me.iSatzart.Clone
            strukt.iLgtype = Me.iLgtype.Clone
            Utility.Clone(Of Byte4)(Me.ex, strukt.ex)
            Utility.Clone(Of Byte4)(Me.eVs, strukt.eVs)
            strukt.iGlasdicke = Me.iGlasdicke.Clone
            strukt.eFalzTiefe = Me.eFalzTiefe.Clone
            Return strukt
		End Function
        
        ''' <summary>
        '''  Liefert die Größe in Byte wenn serialisiert.
        ''' </summary>
        ''' <returns>Liefert die Größe.</returns>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer
            size = 0
            ' Adds the sizes of the six fields in record order; Serialize hands this total to the
            ' ArchiveStream constructor, so both must list the same fields.
            size += Utility.SizeOf(Me.iSatzart)
            size += Utility.SizeOf(Me.iLgtype)
            size += Utility.SizeOf(Me.ex)
            size += Utility.SizeOf(Me.eVs)
            size += Utility.SizeOf(Me.iGlasdicke)
            size += Utility.SizeOf(Me.eFalzTiefe)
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
            ' If a write throws, result is never returned; the exception leaves after the stream
            ' is flushed and closed.
            result = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(Me.iSatzart))
                stream.WriteBytes(Utility.Serialize(Me.iLgtype))
                stream.WriteBytes(Utility.Serialize(Me.ex))
                stream.WriteBytes(Utility.Serialize(Me.eVs))
                stream.WriteBytes(Utility.Serialize(Me.iGlasdicke))
                stream.WriteBytes(Utility.Serialize(Me.eFalzTiefe))
                result = stream.ToArray
            Finally
                stream.Flush
                stream.Close
            End Try
            Return result
		End Function
	End Class
End Namespace
