' Holds a twelve-field binary record and converts it to and from a byte array through the
' ITransformable members, with Clone building a separate instance. Serialize writes the fields
' into an ArchiveStream built from SizeOf, and Deserialize reads them back in the same order. That
' shared order, from iSatzart through lLSPnr, is the byte layout, and SizeOf and Clone follow it
' too. The four arrays have two different fixed lengths: eXA and eVsA have three elements, while
' eXI and eVsI have two. Every setter that takes an array copies into the existing array, so those
' lengths never change.
Option Explicit On

Namespace Types
	''' <summary>
	'''  Wrapper für struct UMTMKglasleiste von Metiwin.
	''' </summary>
	Public NotInheritable Class UMTMKglasleiste
		Implements ISimpleCloneable(Of UMTMKglasleiste), ITransformable
        
        Private m_iSatzart As Byte2
        Private m_iLgtype As Byte2
        Private m_iNr As Byte2
        Private m_sTyp As Byte1
        ''' <summary>
        ''' eXA and eVsA use upper bound 2, giving three elements, while eXI and eVsI use upper
        ''' bound 1, giving two; the setters and Deserialize depend on these exact lengths.
        ''' </summary>
        Private m_eXA As Byte4()
        Private m_eVsA As Byte4()
        Private m_eXI As Byte4()
        Private m_eVsI As Byte4()
        Private m_eBreite As Byte4
        Private m_eFertigDicke As Byte4
        Private m_sProfNr As Byte11
        Private m_lLSPnr As Byte4
        
		Public Sub New()
            MyBase.New()
            
            m_iSatzart = New Byte2
            m_iLgtype = New Byte2
            m_iNr = New Byte2
            m_sTyp = New Byte1
            m_eXA = New Byte4(2) {}
            m_eVsA = New Byte4(2) {}
            m_eXI = New Byte4(1) {}
            m_eVsI = New Byte4(1) {}
            m_eBreite = New Byte4
            m_eFertigDicke = New Byte4
            m_sProfNr = New Byte11
            m_lLSPnr = New Byte4
            ' Only the parameterless constructor runs Initialize on the arrays; the byte-array
            ' constructor leaves them to Deserialize.
            Utility.Initialize(Of Byte4)(eXA)
            Utility.Initialize(Of Byte4)(eVsA)
            Utility.Initialize(Of Byte4)(eXI)
            Utility.Initialize(Of Byte4)(eVsI)
        End Sub
        
		Public Sub New(ByVal transformation As Byte())
            MyBase.New
            
            m_iSatzart = New Byte2
            m_iLgtype = New Byte2
            m_iNr = New Byte2
            m_sTyp = New Byte1
            m_eXA = New Byte4(2) {}
            m_eVsA = New Byte4(2) {}
            m_eXI = New Byte4(1) {}
            m_eVsI = New Byte4(1) {}
            m_eBreite = New Byte4
            m_eFertigDicke = New Byte4
            m_sProfNr = New Byte11
            m_lLSPnr = New Byte4
            ' Every field is allocated before Deserialize, so its property reads return objects
            ' and arrays of the lengths the record expects.
            Deserialize(transformation)
        End Sub
        
		Public Property iSatzart() As Byte2
			Get
				Return m_iSatzart
			End Get
			Set
                ' Nothing is rejected, so the field stays non-null; the value is stored by
                ' reference, so the caller and this instance share the object.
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
        
		Public Property iNr() As Byte2
			Get
				Return m_iNr
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_iNr = value
			End Set
		End Property
        
		Public Property sTyp() As Byte1
			Get
				Return m_sTyp
			End Get
			Set
                m_sTyp = value
			End Set
		End Property
        
		Public Property eXA() As Byte4()
			Get
				' The getter hands out the internal three-element array, so element writes through
				' it change this instance.
				Return m_eXA
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' eXA has three elements, so a two-element array, which would fit eXI, throws
                ' ArgumentOutOfRangeException here and nothing is copied.
                If (Me.m_eXA.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Array.Copy copies the element references into the existing array, so the array
                ' stays owned by this instance while its elements are shared with the caller's
                ' array.
                Array.Copy(value, Me.m_eXA, value.Length)
			End Set
		End Property
        
		Public Property eVsA() As Byte4()
			Get
				Return m_eVsA
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_eVsA.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_eVsA, value.Length)
			End Set
		End Property
        
		Public Property eXI() As Byte4()
			Get
				Return m_eXI
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' eXI has two elements, so a three-element array, which would fit eXA, is rejected
                ' here.
                If (Me.m_eXI.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' As with the other array setters, only element references are copied and the
                ' array object itself is kept.
                Array.Copy(value, Me.m_eXI, value.Length)
			End Set
		End Property
        
		Public Property eVsI() As Byte4()
			Get
				Return m_eVsI
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_eVsI.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_eVsI, value.Length)
			End Set
		End Property
        
		Public Property eBreite() As Byte4
			Get
				Return m_eBreite
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_eBreite = value
			End Set
		End Property
        
		Public Property eFertigDicke() As Byte4
			Get
				Return m_eFertigDicke
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_eFertigDicke = value
			End Set
		End Property
        
		Public Property sProfNr() As Byte11
			Get
				Return m_sProfNr
			End Get
			Set
                ' sProfNr rejects Nothing like the other scalar setters and stores the given
                ' Byte11 by reference.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_sProfNr = value
			End Set
		End Property
        
		Public Property lLSPnr() As Byte4
			Get
				Return m_lLSPnr
			End Get
			Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                m_lLSPnr = value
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
            ' Twelve reads share one stream in sequence, with sTyp between iNr and eXA; the order
            ' must match Serialize exactly, or every field after a mismatch is read from the wrong
            ' position.
            Try
                Utility.Deserialize(stream, Me.iSatzart)
                Utility.Deserialize(stream, Me.iLgtype)
                Utility.Deserialize(stream, Me.iNr)
                Utility.Deserialize(stream, Me.sTyp)
                Utility.Deserialize(stream, Me.eXA)
                Utility.Deserialize(stream, Me.eVsA)
                Utility.Deserialize(stream, Me.eXI)
                Utility.Deserialize(stream, Me.eVsI)
                Utility.Deserialize(stream, Me.eBreite)
                Utility.Deserialize(stream, Me.eFertigDicke)
                Utility.Deserialize(stream, Me.sProfNr)
                Utility.Deserialize(stream, Me.lLSPnr)
            Finally
                ' Flush and Close run even when a read throws; the exception still propagates, and
                ' fields read before it are not reset.
                stream.Flush
                stream.Close
            End Try
		End Sub
        
		Public Function Clone() As UMTMKglasleiste Implements ISimpleCloneable(Of UMTMKglasleiste).Clone
            Dim strukt As UMTMKglasleiste
            ' The parameterless constructor gives the copy arrays of three and two elements,
            ' matching the targets that Utility.Clone fills below.
            strukt = New UMTMKglasleiste
            ' Scalars take the results of their own Clone calls rather than this instance's
            ' references.
            strukt.iSatzart = Me.iSatzart.Clone
            strukt.iLgtype = Me.iLgtype.Clone
            strukt.iNr = Me.iNr.Clone
            strukt.sTyp = Me.sTyp
            ' The source and target arrays have the same length, three here and two for eXI and
            ' eVsI, so each pair lines up element for element.
            Utility.Clone(Of Byte4)(Me.eXA, strukt.eXA)
            Utility.Clone(Of Byte4)(Me.eVsA, strukt.eVsA)
            Utility.Clone(Of Byte4)(Me.eXI, strukt.eXI)
            Utility.Clone(Of Byte4)(Me.eVsI, strukt.eVsI)
            strukt.eBreite = Me.eBreite.Clone
            strukt.eFertigDicke = Me.eFertigDicke.Clone
            strukt.sProfNr = Me.sProfNr.Clone
            strukt.lLSPnr = Me.lLSPnr.Clone
            Return strukt
		End Function
        
        ''' <summary>
        '''  Liefert die Größe in Byte wenn serialisiert.
        ''' </summary>
        ''' <returns>Liefert die Größe.</returns>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer
            size = 0
            ' Sums all twelve field sizes in record order; Serialize passes this total to the
            ' ArchiveStream constructor, so any field added to Serialize must be added here as
            ' well.
            size += Utility.SizeOf(Me.iSatzart)
            size += Utility.SizeOf(Me.iLgtype)
            size += Utility.SizeOf(Me.iNr)
            size += Utility.SizeOf(Me.sTyp)
            size += Utility.SizeOf(Me.eXA)
            size += Utility.SizeOf(Me.eVsA)
            size += Utility.SizeOf(Me.eXI)
            size += Utility.SizeOf(Me.eVsI)
            size += Utility.SizeOf(Me.eBreite)
            size += Utility.SizeOf(Me.eFertigDicke)
            size += Utility.SizeOf(Me.sProfNr)
            size += Utility.SizeOf(Me.lLSPnr)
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
            ' If any write throws, result is never returned and the exception leaves after the
            ' Finally block closes the stream.
            result = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(Me.iSatzart))
                stream.WriteBytes(Utility.Serialize(Me.iLgtype))
                stream.WriteBytes(Utility.Serialize(Me.iNr))
                stream.WriteBytes(Utility.Serialize(Me.sTyp))
                stream.WriteBytes(Utility.Serialize(Me.eXA))
                stream.WriteBytes(Utility.Serialize(Me.eVsA))
                stream.WriteBytes(Utility.Serialize(Me.eXI))
                stream.WriteBytes(Utility.Serialize(Me.eVsI))
                stream.WriteBytes(Utility.Serialize(Me.eBreite))
                stream.WriteBytes(Utility.Serialize(Me.eFertigDicke))
                stream.WriteBytes(Utility.Serialize(Me.sProfNr))
                stream.WriteBytes(Utility.Serialize(Me.lLSPnr))
                ' The byte array is taken before the stream is closed in the Finally block.
                result = stream.ToArray
            Finally
                stream.Flush
                stream.Close
            End Try
            Return result
		End Function
	End Class
End Namespace
