' Holds one fixed-layout record and converts it to and from a byte array. The record has five
' scalar values and two Byte1 arrays of 284 and 9 entries. Deserialize, SizeOf and Serialize visit
' the members in one shared order, and that order alone defines the byte layout. Clone builds a
' new instance through the parameterless constructor and then copies each member across. sKennung
' is the only scalar whose setter accepts Nothing.
Imports Telbetra.Framework.Extensions
Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Interop
Imports Telbetra.Framework.Interop.Win32

Namespace Types

    Public NotInheritable Class UMbtrglassatz1
        Implements ISimpleCloneable(Of UMbtrglassatz1)
        Implements ITransformable

#Region " Constructors "

        ''' <summary>
        ''' Both arrays pass through Utility.Initialize here. The byte constructor chains to this
        ''' one, so a new array member needs its Initialize call only in this place.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            'Initialize Arrays
            Utility.Initialize(Me.sText)
            Utility.Initialize(Me.sFrei)
        End Sub
        Public Sub New(ByVal transformation As Byte())
            Me.New()
            ' Deserialize runs after Me.New, so both arrays have been initialized and every scalar
            ' holds its starting instance before any bytes are read. If Deserialize throws, no
            ' instance is returned.
            Me.Deserialize(transformation)
        End Sub

#End Region

#Region " Properties "
        ''' <summary>
        ''' Unlike the other scalars, this setter does not refuse Nothing, so code that reads
        ''' sKennung must allow for a missing value.
        ''' </summary>
        Public Property sKennung As Byte1
            Get
                Return Me.m_sKennung
            End Get
            Set(value As Byte1)
                Me.m_sKennung = value
            End Set
        End Property
        Public Property iLaufNr As Byte2
            Get
                Return Me.m_iLaufNr
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_iLaufNr = value
            End Set
        End Property
        Public Property sKurzBez As Byte6
            Get
                Return Me.m_sKurzBez
            End Get
            Set(value As Byte6)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sKurzBez = value
            End Set
        End Property
        Public Property sText As Byte1()
            Get
                Return Me.m_sText
            End Get
            Set(value As Byte1())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' m_sText is declared with upper bound 283, so the setter accepts only arrays of
                ' exactly 284 entries. A 283-entry array throws ArgumentOutOfRangeException before
                ' anything is copied.
                If Me.m_sText.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Entries are copied into the existing array, so the record keeps its own array.
                ' The Byte1 objects themselves end up shared with the caller's array.
                Array.Copy(value, Me.m_sText, value.Length)
            End Set
        End Property
        Public Property eMautGlas As Byte4
            Get
                Return Me.m_eMautGlas
            End Get
            Set(value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_eMautGlas = value
            End Set
        End Property
        Public Property eMautSandwich As Byte4
            Get
                Return Me.m_eMautSandwich
            End Get
            Set(value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_eMautSandwich = value
            End Set
        End Property
        Public Property sFrei As Byte1()
            Get
                Return Me.m_sFrei
            End Get
            Set(value As Byte1())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If Me.m_sFrei.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sFrei, value.Length)
            End Set
        End Property

#End Region

#Region " Fields "
        Private m_sKennung As New Byte1
        Private m_iLaufNr As New Byte2
        Private m_sKurzBez As New Byte6
        ''' <summary>
        ''' Upper bound 283 gives 284 entries. This count stays fixed for the record's lifetime,
        ''' because the setter copies into the array rather than replacing it.
        ''' </summary>
        Private m_sText(283) As Byte1
        Private m_eMautGlas As New Byte4
        Private m_eMautSandwich As New Byte4
        ''' <summary>
        ''' Upper bound 8 gives nine entries. This is the last member in the layout, and its setter
        ''' also enforces that exact count.
        ''' </summary>
        Private m_sFrei(8) As Byte1

        Private Const s_Version As Int32 = 1
#End Region

#Region " ITransformable.Version "
        Public ReadOnly Property Version As Int32 Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property
#End Region

#Region " Methods "

#Region " ITransformable "
        ''' <summary>
        ''' Reads the members in the same order that SizeOf sums them and Serialize writes them.
        ''' Finally flushes and closes the stream even when a read fails.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, Me.sKennung)
                Utility.Deserialize(stream, Me.iLaufNr)
                Utility.Deserialize(stream, Me.sKurzBez)
                Utility.Deserialize(stream, Me.sText)
                Utility.Deserialize(stream, Me.eMautGlas)
                Utility.Deserialize(stream, Me.eMautSandwich)
                Utility.Deserialize(stream, Me.sFrei)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub
#End Region

#Region " ISimpleCloneable "
        Public Function Clone() As UMbtrglassatz1 Implements ISimpleCloneable(Of UMbtrglassatz1).Clone
            ' The parameterless constructor gives the clone arrays of the right lengths, so
            ' Array.Copy can fill them directly. The Byte1 arrays are copied as they
            ' are, without a Clone call on each entry.
            Dim _clone As New UMbtrglassatz1
            ' The If guard carries a Nothing sKennung over as Nothing, so Clone() is only called
            ' when an object is present.
            _clone.sKennung = If(Me.sKennung Is Nothing, Nothing, Me.sKennung.Clone())
            ' The remaining scalars have setters that refuse Nothing and start as new instances,
            ' so each one holds an object when Clone() is called on it.
            _clone.iLaufNr = Me.iLaufNr.Clone()
            _clone.sKurzBez = Me.sKurzBez.Clone()
            Array.Copy(Me.sText, _clone.sText, Me.sText.Length)
            _clone.eMautGlas = Me.eMautGlas.Clone()
            _clone.eMautSandwich = Me.eMautSandwich.Clone()
            Array.Copy(Me.sFrei, _clone.sFrei, Me.sFrei.Length)
            Return _clone
        End Function
#End Region

#Region " ITransformable Serialization "

        ''' <summary>
        ''' Each term mirrors one Serialize write. If the two lists disagree, the stream is sized
        ''' for a different layout than the one actually written.
        ''' </summary>
        Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
            Dim size As Int32 = 0
            size += Utility.SizeOf(Me.sKennung)
            size += Utility.SizeOf(Me.iLaufNr)
            size += Utility.SizeOf(Me.sKurzBez)
            size += Utility.SizeOf(Me.sText)
            size += Utility.SizeOf(Me.eMautGlas)
            size += Utility.SizeOf(Me.eMautSandwich)
            size += Utility.SizeOf(Me.sFrei)
            Return size
        End Function
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New ArchiveStream(Me.SizeOf)
            Dim value As Byte() = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(Me.sKennung))
                stream.WriteBytes(Utility.Serialize(Me.iLaufNr))
                stream.WriteBytes(Utility.Serialize(Me.sKurzBez))
                stream.WriteBytes(Utility.Serialize(Me.sText))
                stream.WriteBytes(Utility.Serialize(Me.eMautGlas))
                stream.WriteBytes(Utility.Serialize(Me.eMautSandwich))
                stream.WriteBytes(Utility.Serialize(Me.sFrei))
                ' ToArray runs inside Try, so the bytes are captured before Finally closes the
                ' stream. A failing write propagates its exception instead of returning Nothing.
                value = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return value
        End Function
#End Region

#End Region

    End Class

End Namespace
