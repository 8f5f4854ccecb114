' Holds a record of two Short values plus a nine-element and a two-element Single array, and
' converts it to and from bytes with ArchiveStream and Utility. Both arrays are created at
' declaration and never replaced. Their setters copy into them after a length check, and Clone
' copies element by element, so each instance owns its arrays. Serialize sizes its buffer with
' SizeOf and writes aktion, element, daten, wink in the same order that Deserialize reads them.
Option Strict On
Option Explicit On

Imports System.IO
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class SKOtyp1
        Inherits Object
        Implements ITransformable
        Implements ISimpleCloneable(Of SKOtyp1)

        Private Const s_Version As Integer = 1

        Public Sub New()

            MyBase.New()
            ' Sets all nine daten and both wink elements to zero before use.
            Utility.Initialize(Of Single)(Me.daten, 0.0F)
            Utility.Initialize(Of Single)(Me.wink, 0.0F)
        End Sub

        ''' <summary>
        ''' Reads the fields from bytes in the layout that Serialize writes.
        ''' </summary>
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
        ''' Upper bound 8 gives nine elements. A value passed to daten must have exactly nine; a
        ''' ten-element array, for example, throws ArgumentOutOfRangeException.
        ''' </summary>
        Private m_daten(8) As Single
        Public Property daten As Single()
            Get
                Return Me.m_daten
            End Get
            Set(value As Single())
                ' Null is checked before the length, so the caller gets ArgumentNullException
                ' rather than a failure on value.Length.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If Me.m_daten.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(value, Me.m_daten, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Upper bound 1 gives two elements, and the setter below holds wink to that length.
        ''' </summary>
        Private m_wink(1) As Single
        Public Property wink As Single()
            Get
                Return Me.m_wink
            End Get
            Set(value As Single())

                If value Is Nothing Then Throw New ArgumentNullException("value")

                If Me.m_wink.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(value, Me.m_wink, value.Length)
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
                ' The getters return the field arrays themselves, so values read into them land in
                ' this instance. If a replacement array is written back, it still passes through
                ' the length-checked setter.
                source.Deserialize(Me.daten)
                source.Deserialize(Me.wink)
            Finally
                source.Flush()
                source.Close()
            End Try
        End Sub

#End Region 'ITransformable Members

#Region " ISimpleCloneable(Of SKOtyp1) "

        Public Function Clone() As SKOtyp1 Implements ISimpleCloneable(Of SKOtyp1).Clone

            Clone = New SKOtyp1
            Clone.aktion = Me.aktion
            Clone.element = Me.element
            ' Copies into the clone's own arrays, which its constructor created, instead of
            ' sharing this instance's arrays.
            Array.Copy(Me.daten, Clone.daten, Me.daten.Length)
            Array.Copy(Me.wink, Clone.wink, Me.wink.Length)
        End Function

#End Region 'ISimpleCloneable(Of SKOtyp1)

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            ' Covers both arrays in full, nine plus two Single elements, as Serialize writes them.
            Return 0 + Utility.SizeOf(Of Short)(Me.aktion) + _
                        Utility.SizeOf(Of Short)(Me.element) + _
                        Utility.SizeOf(Of Single)(Me.daten) + _
                        Utility.SizeOf(Of Single)(Me.wink)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            ' Capacity comes from SizeOf. The result stays Nothing until all four parts have been
            ' written.
            Dim destination As New ArchiveStream(Me.SizeOf)
            Serialize = Nothing
            Try
                destination.WriteBytes(Utility.Serialize(Of Short)(Me.aktion))
                destination.WriteBytes(Utility.Serialize(Of Short)(Me.element))
                destination.WriteBytes(Utility.Serialize(Of Single)(Me.daten))
                destination.WriteBytes(Utility.Serialize(Of Single)(Me.wink))

                Serialize = destination.ToArray
            Finally
                destination.Flush()
                destination.Close()
            End Try
        End Function
    End Class
End Namespace
