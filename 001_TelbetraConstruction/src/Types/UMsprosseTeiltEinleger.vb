Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Bar insert split by crossings: eight iId entries followed by iAnzDurch. That order is the
    ''' byte layout, and Deserialize, SizeOf and Serialize must keep it.
    ''' </summary>
    Public NotInheritable Class UMsprosseTeiltEinleger
        Implements ISimpleCloneable(Of UMsprosseTeiltEinleger)
        Implements ITransformable

        ''' <summary>
        ''' Creates a new instance of this class.
        ''' </summary>
        Public Sub New()
            ' The array declaration leaves all eight elements Nothing, and this call runs before
            ' any other member reads them.
            Utility.Initialize(Of Byte2)(iId)
        End Sub

        ''' <summary>
        ''' Creates a new instance of this class getting the transformation from a byte array.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ' Like New(), this path calls Utility.Initialize before Deserialize.
            Utility.Initialize(Of Byte2)(iId)
            Deserialize(transformation)
        End Sub

        ''' <summary>
        ''' Upper bound 7 gives eight elements. The setter never replaces this array, only its
        ''' contents.
        ''' </summary>
        Private m_iId(7) As Byte2
        Public Property iId() As Byte2()
            Get
                ' Returns the internal array itself, so a caller can change its elements in place.
                Return m_iId
            End Get
            Set(ByVal value As Byte2())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Only an eight-element array is accepted, which keeps the element count of iId
                ' fixed.
                If (Me.m_iId.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' This copies element references, not element objects, so the record and the
                ' caller's array then share the same Byte2 instances.
                Array.Copy(value, Me.m_iId, value.Length)
            End Set
        End Property

        Private m_iAnzDurch As New Byte2
        Public Property iAnzDurch() As Byte2
            Get
                Return m_iAnzDurch
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_iAnzDurch = value
            End Set
        End Property

        Private Const s_Version As Integer = 1
        ''' <summary>
        ''' Returns the protocol version number.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Initializes the attributes of this object using a byte array.
        ''' </summary>
        ''' <param name="transformation">Binary transformation of an object</param>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' get a stream to the data
            Dim alStream As New ArchiveStream(transformation)
            Try
                ' and use the stream representation of the object to initialize the object
                Utility.Deserialize(alStream, iId)
                Utility.Deserialize(alStream, iAnzDurch)
            Finally
                ' and close the stream again
                alStream.Flush()
                alStream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Returns a new clone of this object
        ''' </summary>
        ''' <returns>New clone of this object</returns>
        Public Function Clone() As UMsprosseTeiltEinleger Implements ISimpleCloneable(Of UMsprosseTeiltEinleger).Clone
            Dim obj As New UMsprosseTeiltEinleger()
            ' Utility.Clone fills obj's own array, which New() has already initialized. Assigning
            ' through the setter would only copy references.
            Utility.Clone(Me.iId, obj.iId)
            obj.iAnzDurch = Me.iAnzDurch.Clone
            Return obj
        End Function

        ''' <summary>
        ''' Returns the number of bytes containing this object.
        ''' </summary>
        ''' <returns>Number of bytes</returns>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 + _
              Utility.SizeOf(iId) + _
              Utility.SizeOf(iAnzDurch)
        End Function

        ''' <summary>
        ''' Returns a byte array containing a binary transformation of this object.
        ''' </summary>
        ''' <returns>Binary image of this object</returns>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' create a stream that may be used to transform this object
            Dim alStream As New ArchiveStream(SizeOf())
            Dim arrData() As Byte = Nothing
            Try
                ' and use the stream representation in order to write binary representation
                alStream.WriteBytes(Utility.Serialize(iId))
                alStream.WriteBytes(Utility.Serialize(iAnzDurch))
                ' transform binary representation into object's representation
                arrData = alStream.ToArray()
            Finally
                ' now we are finished and close the stream
                alStream.Flush()
                alStream.Close()
            End Try
            Return arrData
        End Function
    End Class

End Namespace
