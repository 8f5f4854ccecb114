' Holds a record of two Shorts, a five-element Single array, a Single, a Short and a Byte9 value,
' and converts it to and from bytes with ArchiveStream and Utility. SizeOf, Serialize and
' Deserialize all walk the same six fields in the same order: aktion, element, daten, wink,
' textbyte, text. The daten array is fixed at five elements and owned by the instance. The text
' setter stores the Byte9 reference as given, and Clone gives the copy a cloned Byte9.
Option Strict On
Option Explicit On

Imports System.IO
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class SKOtyp2
        Inherits Object
        Implements ITransformable
        Implements ISimpleCloneable(Of SKOtyp2)

        Private Const s_Version As Integer = 1


        Public Sub New()

            MyBase.New()
            ' Only daten is filled explicitly. The scalars start at zero, and text is the Byte9
            ' created at its declaration.
            Utility.Initialize(Of Single)(Me.daten, 0.0F)
        End Sub

        Public Sub New(ByVal transformation As Byte())

            MyBase.New()
            Me.Deserialize(transformation)
        End Sub


        Private m_aktion As Short
        Public Property aktion As Short
            Get
                Return Me.m_aktion
            End Get
            Set(value As Short)
                Me.m_aktion = value
            End Set
        End Property

        Private m_element As Short
        Public Property element As Short
            Get
                Return Me.m_element
            End Get
            Set(value As Short)
                Me.m_element = value
            End Set
        End Property

        ''' <summary>
        ''' Upper bound 4 gives five elements, unlike the nine of SKOtyp1's daten array.
        ''' </summary>
        Private m_daten(4) As Single
        Public Property daten As Single()
            Get
                Return Me.m_daten
            End Get
            Set(value As Single())

                ' Copies into the existing array after the null and length checks. The caller's
                ' array is never attached, so changing it later does not change this instance.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If Me.m_daten.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(value, Me.m_daten, value.Length)
            End Set
        End Property

        Private m_wink As Single
        Public Property wink As Single
            Get
                Return Me.m_wink
            End Get
            Set(value As Single)
                Me.m_wink = value
            End Set
        End Property

        Private m_textbyte As Short
        Public Property textbyte As Short
            Get
                Return Me.m_textbyte
            End Get
            Set(value As Short)
                Me.m_textbyte = value
            End Set
        End Property

        Private m_text As New Byte9
        Public Property text As Byte9
            Get
                Return Me.m_text
            End Get
            Set(value As Byte9)
                ' Unlike daten, the reference itself is stored, so the caller and this instance
                ' share one Byte9 object. Refusing Nothing keeps text non-null for SizeOf and
                ' Serialize.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_text = value
            End Set
        End Property


#Region " ITransformable Members "

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize

            Dim source As New ArchiveStream(transformation)
            Try
                source.Deserialize(Me.aktion)
                source.Deserialize(Me.element)
                ' The five-element daten array comes between the two Shorts and wink, matching its
                ' place in Serialize.
                source.Deserialize(Me.daten)
                source.Deserialize(Me.wink)
                source.Deserialize(Me.textbyte)
                ' text is read last, matching its position in Serialize.
                source.Deserialize(Me.text)
            Finally
                source.Flush()
                source.Close()
            End Try
        End Sub

#End Region 'ITransformable Members

#Region " ISimpleCloneable(Of SKOtyp2) "

        Public Function Clone() As SKOtyp2 Implements ISimpleCloneable(Of SKOtyp2).Clone

            Clone = New SKOtyp2
            Clone.aktion = Me.aktion
            Clone.element = Me.element
            Array.Copy(Me.daten, Clone.daten, Me.daten.Length)
            Clone.wink = Me.wink
            Clone.textbyte = Me.textbyte
            ' Cloned so that the copy does not share the Byte9 object. The other fields are value
            ' types or copied arrays.
            Clone.text = Me.text.Clone
        End Function

#End Region 'ISimpleCloneable(Of SKOtyp2)


        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            ' Uses the untyped Utility.SizeOf form for text, as Serialize does below. The sum must
            ' cover exactly the six fields written there.
            Return 0 + Utility.SizeOf(Of Short)(Me.aktion) + _
                        Utility.SizeOf(Of Short)(Me.element) + _
                        Utility.SizeOf(Of Single)(Me.daten) + _
                        Utility.SizeOf(Of Single)(Me.wink) + _
                        Utility.SizeOf(Of Short)(Me.textbyte) + _
                        Utility.SizeOf(Me.text)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            ' Capacity is taken from SizeOf before anything is written. The result is set only
            ' after the sixth write.
            Dim destination As New ArchiveStream(Me.SizeOf)
            Serialize = Nothing
            Try
                destination.WriteBytes(Utility.Serialize(Of Short)(Me.aktion))
                destination.WriteBytes(Utility.Serialize(Of Short)(Me.element))
                destination.WriteBytes(Utility.Serialize(Of Single)(Me.daten))
                destination.WriteBytes(Utility.Serialize(Of Single)(Me.wink))
                destination.WriteBytes(Utility.Serialize(Of Short)(Me.textbyte))
                destination.WriteBytes(Utility.Serialize(Me.text))

                Serialize = destination.ToArray
            Finally
                ' Closes the stream on every path, including a failed write.
                destination.Flush()
                destination.Close()
            End Try
        End Function
    End Class
End Namespace
