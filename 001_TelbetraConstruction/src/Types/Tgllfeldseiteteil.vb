Imports Telbetra.Framework.IO

Namespace Types
''' <summary>
''' A structure of type Tgllfeldseiteteil.
''' </summary>
Public NotInheritable Class Tgllfeldseiteteil
    Implements ISimpleCloneable(Of Tgllfeldseiteteil), ITransformable
#Region "Constants"
    ''' <summary>
    ''' Reported through Version. It belongs to the two-field layout that Serialize and Deserialize
    ''' below agree on.
    ''' </summary>
    Private Const s_Version As Integer = 1
#End Region

#Region "Members"
    ''' <summary>
    ''' The index of the Tgllfeld structure which owns the Tgllfeldseiteteil instance.
    ''' </summary>
    Private m_iIdxGllfelds As Short
    ''' <summary>
    ''' The glass number.
    ''' </summary>
    Private m_iGlasNr As Short
#End Region

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(transformation As Byte())
        MyBase.New()

        ' Expects bytes in the layout made by Serialize: iIdxGllfelds first, then iGlasNr.
        Deserialize(transformation)
    End Sub
#End Region

#Region "Properties"
    Public Property iIdxGllfelds() As Short
        Get
            Return m_iIdxGllfelds
        End Get
        Set(value As Short)
            m_iIdxGllfelds = value
        End Set
    End Property

    Public Property iGlasNr() As Short
        Get
            Return m_iGlasNr
        End Get
        Set(value As Short)
            m_iGlasNr = value
        End Set
    End Property
#End Region

#Region "Methods (Public)"
    ''' <summary>
    ''' The version of the type.
    ''' </summary>
    ''' <value>Version of the type.</value>
    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary>
    ''' Transforms the binary object into an instance of the type.
    ''' </summary>
    ''' <param name="transformation">
    ''' Binary object in which the instance is serialized.
    ''' </param>
    ''' <exception cref="ArgumentNullException">
    ''' transformation is a null reference.
    ''' </exception>
    ''' <exception cref="ArgumentSizeException">
    ''' The size of transformation is smaller than the size of the type.
    ''' </exception>
    ''' <exception cref="InvalidArgumentException">
    ''' The version of transformation is not supported.
    ''' </exception>
    Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
        Dim stream As New ArchiveStream(transformation)

        ' Read order must match Serialize. Both fields are Short, so swapping the two reads would
        ' not fail but would silently exchange the values.
        Try
            ' ----------------------------------------------------------------
            ' Code.
            ' ----------------------------------------------------------------
            Utility.Deserialize(stream, iIdxGllfelds)
            Utility.Deserialize(stream, iGlasNr)
        Finally
            ' Runs even if a read throws, closing the stream before the exception propagates.
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Creates a deep copy of the instance.
    ''' </summary>
    ''' <returns>Deep copy of the instance.</returns>
    Public Function Clone() As Tgllfeldseiteteil Implements ISimpleCloneable(Of Tgllfeldseiteteil).Clone
        Dim ret As New Tgllfeldseiteteil
        ' ----------------------------------------------------------------
        ' Code.
        ' ----------------------------------------------------------------
        ret.iIdxGllfelds = iIdxGllfelds
        ret.iGlasNr = iGlasNr

        Return ret
    End Function

    ''' <summary>
    ''' Returns the size of the type in bytes.
    ''' </summary>
    ''' <returns>Size of the type in bytes.</returns>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' The sum of the sizes Utility reports for the two fields. At two bytes per Short, for
        ' example, the buffer is four bytes. It must name the same fields as Serialize.
        Return 0 +
            Utility.SizeOf(iIdxGllfelds) +
            Utility.SizeOf(iGlasNr)
    End Function

    ''' <summary>
    ''' Serializes the instance into a binary object.
    ''' </summary>
    ''' <returns>Binary object with the transformed instance.</returns>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' ----------------------------------------------------------------
        ' Code.
        ' ----------------------------------------------------------------
        Dim archive As New ArchiveStream(SizeOf())
        Dim ret() As Byte = Nothing

        Try
            ' Written in the order Deserialize reads: iIdxGllfelds, then iGlasNr.
            archive.WriteBytes(Utility.Serialize(iIdxGllfelds))
            archive.WriteBytes(Utility.Serialize(iGlasNr))

            ret = archive.ToArray()
        Finally
            archive.Flush()
            archive.Close()
        End Try

        Return ret
    End Function
#End Region
End Class
End Namespace
