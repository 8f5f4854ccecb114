' Wraps a single FixedString of length 24, daten, and converts it to and from bytes with
' ArchiveStream and Utility. The byte layout is that one value, so SizeOf, Serialize and
' Deserialize each handle only daten.
Option Strict On
Option Explicit On

Imports System.IO
Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Text

Namespace Types

    Public NotInheritable Class skorecord
        Implements ITransformable
        Implements ISimpleCloneable(Of skorecord)

        Private Const s_Version As Integer = 1

        Public Sub New()

            MyBase.New()
        End Sub

        Public Sub New(ByVal transformation As Byte())

            MyBase.New()
            Me.Deserialize(transformation)
        End Sub


        ''' <summary>
        ''' Created with length 24. The setter reuses this length for every later value.
        ''' </summary>
        Private m_daten As New FixedString(24)
        Public Property daten As FixedString
            Get
                Return Me.m_daten
            End Get
            Set(value As FixedString)

                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Stores a new FixedString built at length 24 from value rather than the caller's
                ' object. Nothing is refused before that.
                Me.m_daten = New FixedString(Me.m_daten.Length, value)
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
                ' The whole record is this one field, read in the form that Serialize writes it.
                source.Deserialize(Me.daten)
            Finally
                source.Flush()
                source.Close()
            End Try
        End Sub

#End Region 'ITransformable Members

#Region " ISimpleCloneable(Of skorecord) "

        Public Function Clone() As skorecord Implements ISimpleCloneable(Of skorecord).Clone
            ' The cloned FixedString passes through the setter, which builds yet another one, so
            ' the copy owns its own string.
            Return New skorecord() With {.daten = Me.daten.Clone}
        End Function

#End Region 'ISimpleCloneable(Of skorecord)

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' The whole size is that of daten, and Serialize sizes its buffer from it.
            Return 0 + Utility.SizeOf(Me.daten)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            Dim destination As New ArchiveStream(Me.SizeOf)
            Serialize = Nothing
            Try
                ' The result is taken only after this single write succeeds. The Finally block
                ' then closes the stream either way.
                destination.WriteBytes(Utility.Serialize(Me.daten))

                Serialize = destination.ToArray
            Finally
                destination.Flush()
                destination.Close()
            End Try
        End Function
    End Class
End Namespace
