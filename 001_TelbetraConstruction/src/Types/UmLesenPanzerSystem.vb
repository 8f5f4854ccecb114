Imports Telbetra.Framework
Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Transformation.Helper
Imports Telbetra.Framework.Validation
Imports System.Diagnostics.CodeAnalysis

Namespace Types

    ''' <summary>
    ''' Represents a functional set of panzer
    ''' </summary>
    Public NotInheritable Class UmLesenPanzerSystem
        Implements ISimpleCloneable(Of UmLesenPanzerSystem), ITransformable

#Region "Member fields"

        ''' <summary>
        ''' Versions-info sub-object provides a
        ''' complete data set interpretation format version identifier 
        ''' </summary>
        ''' <version major="1" minor="63" revision="3600">
        ''' Initial Version
        ''' </version>
        Private Const s_Version As Integer = 1I

        ''' <summary>
        ''' Layout: sSchluessel, sBez, sLieferant, 21 sFrei2 entries, then 10 UmLesenPanzer records
        ''' last. The three serialization members must keep this order.
        ''' </summary>
        Private m_sSchluessel As New Byte24()
        Private m_sBez As New Byte30()
        Private m_sLieferant As New Byte15()
        ''' <summary>
        ''' The setter copies into this array instead of replacing it, so the field keeps the same
        ''' array object and its length of 21 for the life of the instance.
        ''' </summary>
        Private m_sFrei2 As Byte1() = New Byte1(20) {}
        ''' <summary>
        ''' (9) gives 10 entries. The setter rejects arrays of any other length.
        ''' </summary>
        Private m_tPanzer As UmLesenPanzer() = New UmLesenPanzer(9) {}

#End Region

#Region "Properties"

        ''' <summary>
        ''' The getter hands out the held Byte24 itself, so changes made through it change this
        ''' object, and the setter stores the caller's reference without copying it.
        ''' </summary>
        Public Property sSchluessel As Byte24
            Get
                Return Me.m_sSchluessel
            End Get
            Set(value As Byte24)
                ' Null is refused here and in the other setters, so the ByteN fields are never
                ' Nothing after construction.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sSchluessel = value
            End Set
        End Property

        Public Property sBez As Byte30
            Get
                Return Me.m_sBez
            End Get
            Set(value As Byte30)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBez = value
            End Set
        End Property

        Public Property sLieferant As Byte15
            Get
                Return Me.m_sLieferant
            End Get
            Set(value As Byte15)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sLieferant = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the live array, so element writes through it go straight into this
        ''' object.
        ''' </summary>
        Public Property sFrei2 As Byte1()
            Get
                Return Me.m_sFrei2
            End Get
            Set(value As Byte1())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' For example, assigning a 20-element array throws before anything is copied, so
                ' the 21 existing entries stay unchanged.
                If (Me.m_sFrei2.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sFrei2, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' As with sFrei2, the getter exposes the live array, and the setter keeps the 10-slot
        ''' length fixed.
        ''' </summary>
        Public Property tPanzer As UmLesenPanzer()
            Get
                Return Me.m_tPanzer
            End Get
            Set(value As UmLesenPanzer())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_tPanzer.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Copies element references only, so the UmLesenPanzer objects are shared with the
                ' caller's array.
                Array.Copy(value, Me.m_tPanzer, value.Length)
            End Set
        End Property

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Each array goes through its property getter, so Utility.Initialize works on the fields'
        ''' own array objects.
        ''' </summary>
        Public Sub New()
            ' Initialize arrays
            Utility.Initialize(Me.sFrei2)
            Utility.Initialize(Me.tPanzer)
        End Sub

        ''' <summary>
        ''' The bytes are expected in the layout that Serialize writes.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ' This call comes first so that every field and array exists before Deserialize writes
            ' into it.
            Me.New()
            Deserialize(transformation)
        End Sub

#End Region

#Region "ITransformable Implementation"

        ''' <summary>
        ''' The value always comes from the constant s_Version, whatever the data holds, and
        ''' Deserialize does not compare it with anything.
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return UmLesenPanzerSystem.s_Version
            End Get
        End Property

        ''' <summary>
        ''' Each member is read from one shared stream in the same order that Serialize writes it.
        ''' The current field objects are passed through the getters and no field is reassigned
        ''' here, so reading depends on Utility.Deserialize filling those objects in place.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize

            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, Me.sSchluessel)
                Utility.Deserialize(stream, Me.sBez)
                Utility.Deserialize(stream, Me.sLieferant)
                Utility.Deserialize(stream, Me.sFrei2)
                Utility.Deserialize(stream, Me.tPanzer)
            Finally
                stream.Flush()
                stream.Close()
            End Try

        End Sub

#End Region

#Region "ISimpleCloneable Implementation"

        ''' <summary>
        ''' Clone starts from a fresh instance built by the default constructor. It then gives each
        ''' member its own copy, so the result's fields are separate objects from this one's.
        ''' </summary>
        Public Function Clone() As UmLesenPanzerSystem Implements ISimpleCloneable(Of UmLesenPanzerSystem).Clone

            Dim result As New UmLesenPanzerSystem()

            ' The setter stores whatever reference it gets, so cloning first keeps the two
            ' instances from sharing a ByteN object.
            result.sSchluessel = Me.sSchluessel.Clone()
            result.sBez = Me.sBez.Clone()
            result.sLieferant = Me.sLieferant.Clone()
            ' This copies into the result's existing 21-slot array, so that array keeps its own
            ' identity.
            Array.Copy(Me.sFrei2, result.sFrei2, Me.sFrei2.Length)
            ' Uses Utility.Clone rather than the setter, which would share the UmLesenPanzer
            ' objects between the two systems.
            Utility.Clone(Me.tPanzer, result.tPanzer)

            Return result

        End Function

#End Region

        ''' <summary>
        ''' The five member sizes are added in layout order, and Serialize uses the total as the
        ''' initial size of its stream.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            ' Example: if each ByteN occupies N bytes and a UmLesenPanzer is 80 bytes, the total
            ' is 24 + 30 + 15 + 21 + 10 × 80 = 890 bytes.
            Return 0I +
                Utility.SizeOf(Me.sSchluessel) +
                Utility.SizeOf(Me.sBez) +
                Utility.SizeOf(Me.sLieferant) +
                Utility.SizeOf(Me.sFrei2) +
                Utility.SizeOf(Me.tPanzer)

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            Dim result As Byte() = Nothing

            ' SizeOf sets the stream's size up front to match the expected output length.
            Dim stream As New ArchiveStream(Me.SizeOf)
            Try
                stream.WriteBytes(Utility.Serialize(Me.sSchluessel))
                stream.WriteBytes(Utility.Serialize(Me.sBez))
                stream.WriteBytes(Utility.Serialize(Me.sLieferant))
                stream.WriteBytes(Utility.Serialize(Me.sFrei2))
                stream.WriteBytes(Utility.Serialize(Me.tPanzer))
                ' The byte array is taken inside the Try, before the Finally closes the stream.
                result = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try

            ' This returns Nothing only if a write throws, and in that case the exception
            ' propagates, so a normal return always carries the serialized bytes.
            Return result

        End Function

    End Class


End Namespace
