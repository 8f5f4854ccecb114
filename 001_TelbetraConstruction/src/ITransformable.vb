''' <summary>
''' Binary round trip for byte fields: SizeOf must equal the length Serialize returns, and
''' Deserialize must read what Serialize wrote for each Version.
''' </summary>
Public Interface ITransformable
    ''' <summary>
    ''' needed to allow transformation compatibility of old structures 
    ''' </summary>
    ReadOnly Property Version() As Integer

    ''' <summary>
    ''' returns the size needed to serialize
    ''' </summary>
    ''' <returns>size of how many bytes the serialization of the object is</returns>
    Function SizeOf() As Integer

    ''' <summary>
    ''' serializes the instance for puting into binary fields
    ''' </summary>
    Function Serialize() As Byte()
    ''' <summary>
    ''' deserializes the instance from binary fields
    ''' </summary>
    Sub Deserialize(transformation As Byte())
End Interface
