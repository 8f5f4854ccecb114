' Holds one fixed-width key and five fixed-width text entries, clones them deeply, and converts
' them to and from a byte array. Both constructors run Utility.Initialize on sText first, so the
' byte-array constructor reads into the same prepared array that a parameterless instance starts
' with. SizeOf, Serialize and Deserialize handle sSchl and then the sText array, treating both
' through ITransformable.
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class Hilfetexte
        Implements ISimpleCloneable(Of Hilfetexte)
        Implements ITransformable

        Public Sub New()
            Utility.Initialize(sText)
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            Utility.Initialize(sText)
            Deserialize(transformation)
        End Sub

        Public Property sSchl() As Byte14
            Get
                Return m_sSchl
            End Get
            Set(ByVal value As Byte14)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The key object is stored as given, not copied, which is why Clone calls
                ' sSchl.Clone() instead of reusing the reference.
                m_sSchl = value
            End Set
        End Property

        Public Property sText() As Byte55()
            Get
                Return m_sText
            End Get
            Set(ByVal value As Byte55())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' sText always has five entries (upper bound 4 in the field declaration). An array
                ' of any other length is refused, and a matching one is copied into the existing
                ' array.
                If m_sText.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_sText, value.Length)
            End Set
        End Property

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim ms As New ArchiveStream(transformation)
            Try
                ' sSchl is read before sText, mirroring Serialize. The DirectCast lets Utility
                ' handle both members as ITransformable.
                Utility.Deserialize(ms, DirectCast(sSchl, ITransformable))
                Utility.Deserialize(ms, DirectCast(sText, ITransformable()))
            Finally
                ms.Flush()
                ms.Close()
            End Try
        End Sub

        Public Function Clone() As Hilfetexte Implements ISimpleCloneable(Of Hilfetexte).Clone
            Dim tCloned As Hilfetexte

            tCloned = New Hilfetexte()
            tCloned.sSchl = sSchl.Clone()
            ' The target is the new instance's own sText array, already initialized by its
            ' constructor, rather than a newly assigned array.
            Utility.Clone(sText, tCloned.sText)
            Return tCloned

        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer
            size = 0
            size += Utility.SizeOf(DirectCast(sSchl, ITransformable))
            size += Utility.SizeOf(DirectCast(sText, ITransformable()))
            Return size

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ms As New ArchiveStream(SizeOf())
            Dim ar() As Byte = Nothing
            Try
                ms.WriteBytes(Utility.Serialize(DirectCast(sSchl, ITransformable)))
                ms.WriteBytes(Utility.Serialize(DirectCast(sText, ITransformable())))
                ar = ms.ToArray()
            Finally
                ms.Flush()
                ms.Close()
            End Try
            Return ar
        End Function

        Private Const s_Version As Integer = 1

        Private m_sSchl As New Byte14
        Private m_sText(4) As Byte55

    End Class

End Namespace
