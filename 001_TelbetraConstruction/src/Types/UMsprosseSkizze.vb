Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Record of one glazing-bar sketch. Deserialize, SizeOf and Serialize all handle the same ten
    ''' fields in the same order. That order is the byte layout, so adding, removing or moving a
    ''' field must change all three together, or stored images no longer read back.
    ''' </summary>
    Public NotInheritable Class UMsprosseSkizze
        Implements ISimpleCloneable(Of UMsprosseSkizze)
        Implements ITransformable

        ''' <summary>
        ''' Creates a new instance of this class.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Creates a new instance of this class getting the transformation from a byte array.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ' The field initializers have already created an object for every field when this
            ' runs, so Deserialize reads into those objects and never into Nothing.
            Deserialize(transformation)
        End Sub

        Private m_iAx As New Byte2
        Public Property iAx() As Byte2
            Get
                Return m_iAx
            End Get
            Set(ByVal value As Byte2)
                ' Every setter in this class rejects Nothing. Clone, SizeOf and Serialize
                ' therefore reach each field's members without a null check.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_iAx = value
            End Set
        End Property

        Private m_iAy As New Byte2
        Public Property iAy() As Byte2
            Get
                Return m_iAy
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_iAy = value
            End Set
        End Property

        Private m_iEx As New Byte2
        Public Property iEx() As Byte2
            Get
                Return m_iEx
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_iEx = value
            End Set
        End Property

        Private m_iEy As New Byte2
        Public Property iEy() As Byte2
            Get
                Return m_iEy
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_iEy = value
            End Set
        End Property

        Private m_sKen As New Byte2S
        Public Property sKen As Byte2S
            Get
                Return m_sKen
            End Get
            Set(ByVal value As Byte2S)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sKen = value
            End Set
        End Property

        Private m_eMpx As New Byte4
        Public Property eMpx() As Byte4
            Get
                Return m_eMpx
            End Get
            Set(ByVal value As Byte4)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_eMpx = value
            End Set
        End Property

        Private m_eMpy As New Byte4
        Public Property eMpy() As Byte4
            Get
                Return m_eMpy
            End Get
            Set(ByVal value As Byte4)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_eMpy = value
            End Set
        End Property

        Private m_eRadius As New Byte4
        Public Property eRadius() As Byte4
            Get
                Return m_eRadius
            End Get
            Set(ByVal value As Byte4)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_eRadius = value
            End Set
        End Property

        Private m_eStartwinkel As New Byte4
        Public Property eStartwinkel() As Byte4
            Get
                Return m_eStartwinkel
            End Get
            Set(ByVal value As Byte4)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_eStartwinkel = value
            End Set
        End Property

        Private m_eEndwinkel As New Byte4
        Public Property eEndwinkel() As Byte4
            Get
                Return m_eEndwinkel
            End Get
            Set(ByVal value As Byte4)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_eEndwinkel = value
            End Set
        End Property

        ''' <summary>
        ''' Serialize writes only the fields and not this number, so the byte image carries no
        ''' version of its own.
        ''' </summary>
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
            ' A Nothing array fails here on Length with a NullReferenceException, before any field
            ' is touched.
            Deserialize(transformation, 0, transformation.Length)
        End Sub

        ''' <summary>
        ''' Initializes the attributes of this object using a byte array,
        ''' starting at the given byte and reaching the given number of bytes.
        ''' </summary>
        ''' <param name="transformation">Binary transformation of an object</param>
        ''' <param name="index">Zero based starting byte index</param>
        ''' <param name="length">Number of bytes to use for initialization</param>
        Public Sub Deserialize(ByVal transformation() As Byte, ByVal index As Integer, ByVal length As Integer)
            ' get a stream to the data
            Dim alStream As New ArchiveStream(transformation, index, length)
            ' The read order must equal the write order in Serialize field for field.
            Try
                ' and use the stream representation of the object to initialize the object
                Utility.Deserialize(alStream, iAx)
                Utility.Deserialize(alStream, iAy)
                Utility.Deserialize(alStream, iEx)
                Utility.Deserialize(alStream, iEy)
                Utility.Deserialize(alStream, sKen)
                Utility.Deserialize(alStream, eMpx)
                Utility.Deserialize(alStream, eMpy)
                Utility.Deserialize(alStream, eRadius)
                Utility.Deserialize(alStream, eStartwinkel)
                Utility.Deserialize(alStream, eEndwinkel)
            Finally
                ' and close the stream again
                alStream.Flush()
                ' Finally closes the stream even when a read throws, and the exception still
                ' reaches the caller.
                alStream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Returns a new clone of this object
        ''' </summary>
        ''' <returns>New clone of this object</returns>
        Public Function Clone() As UMsprosseSkizze Implements ISimpleCloneable(Of UMsprosseSkizze).Clone
            ' Each field is copied through its own Clone rather than by reference. The setters
            ' used here throw if a Clone returns Nothing.
            Return New UMsprosseSkizze() _
              With { _
                    .iAx = Me.iAx.Clone, _
                    .iAy = Me.iAy.Clone, _
                    .iEx = Me.iEx.Clone, _
                    .iEy = Me.iEy.Clone, _
                    .sKen = Me.sKen.Clone, _
                    .eMpx = Me.eMpx.Clone, _
                    .eMpy = Me.eMpy.Clone, _
                    .eRadius = Me.eRadius.Clone, _
                    .eStartwinkel = Me.eStartwinkel.Clone, _
                    .eEndwinkel = Me.eEndwinkel.Clone}
        End Function

        ''' <summary>
        ''' Returns the number of bytes containing this object.
        ''' </summary>
        ''' <returns>Number of bytes</returns>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' This must list the same fields as Serialize, because Serialize sizes its stream from
            ' this sum. The leading 0 only starts the sum.
            Return 0 + _
              Utility.SizeOf(iAx) + _
              Utility.SizeOf(iAy) + _
              Utility.SizeOf(iEx) + _
              Utility.SizeOf(iEy) + _
              Utility.SizeOf(sKen) + _
              Utility.SizeOf(eMpx) + _
              Utility.SizeOf(eMpy) + _
              Utility.SizeOf(eRadius) + _
              Utility.SizeOf(eStartwinkel) + _
              Utility.SizeOf(eEndwinkel)
        End Function

        ''' <summary>
        ''' Returns a byte array containing a binary transformation of this object.
        ''' </summary>
        ''' <returns>Binary image of this object</returns>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' create a stream that may be used to transform this object
            Dim alStream As New ArchiveStream(SizeOf())
            ' This stays Nothing only if a write throws. In that case the exception propagates and
            ' this value is never returned.
            Dim arrData() As Byte = Nothing
            Try
                ' and use the stream representation in order to write binary representation
                alStream.WriteBytes(Utility.Serialize(iAx))
                alStream.WriteBytes(Utility.Serialize(iAy))
                alStream.WriteBytes(Utility.Serialize(iEx))
                alStream.WriteBytes(Utility.Serialize(iEy))
                alStream.WriteBytes(Utility.Serialize(sKen))
                alStream.WriteBytes(Utility.Serialize(eMpx))
                alStream.WriteBytes(Utility.Serialize(eMpy))
                alStream.WriteBytes(Utility.Serialize(eRadius))
                alStream.WriteBytes(Utility.Serialize(eStartwinkel))
                alStream.WriteBytes(Utility.Serialize(eEndwinkel))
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
