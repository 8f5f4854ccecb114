' Holds iPnr, iZwNr, a three-element iAufd array and iSchicht, and converts them to and from a
' byte array through ITransformable. SizeOf, Serialize and Deserialize walk the same four fields
' in the same order, and that order is the byte layout. Clone gives a copy with its own iAufd
' array.
Option Explicit On
Option Strict On

Namespace Types

    Public NotInheritable Class TKopplungMachtAufdopplung
        Implements ISimpleCloneable(Of TKopplungMachtAufdopplung)
        Implements ITransformable

        'Seitennummern des Feldes
        Private m_iPnr As Short
        Private m_iZwNr As Short
        ''' <summary>
        ''' Declared with upper bound 2, so it has three elements. The iAufd setter copies values
        ''' into this array and never replaces it, so the length stays fixed for the object's life.
        ''' </summary>
        Private m_iAufd(2) As Short
        Private m_iSchicht As Short

        Private Const s_Version As Integer = 1

        Public Sub New()
            ' Fills the three iAufd slots with 0S before any caller sets them.
            Utility.Initialize(Me.iAufd, 0S)
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            ' Builds the object straight from bytes produced by Serialize. The bytes must follow
            ' the field order read in Deserialize.
            Me.Deserialize(transformation)
        End Sub

        Public Property iPnr() As Short
            Get
                Return Me.m_iPnr
            End Get
            Set(ByVal Value As Short)
                Me.m_iPnr = Value
            End Set
        End Property

        Public Property iZwNr() As Short
            Get
                Return Me.m_iZwNr
            End Get
            Set(ByVal Value As Short)
                Me.m_iZwNr = Value
            End Set
        End Property

        Public Property iAufd() As Short()
            Get
                Return Me.m_iAufd
            End Get
            Set(ByVal Value As Short())
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                ElseIf Me.m_iAufd.Length <> Value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                Else
                    ' Copies element values instead of storing the caller's array, so later
                    ' changes to the caller's array do not reach this object.
                    Array.Copy(Value, Me.m_iAufd, Value.Length)
                End If
            End Set
        End Property

        Public Property iSchicht() As Short
            Get
                Return Me.m_iSchicht
            End Get
            Set(ByVal Value As Short)
                Me.m_iSchicht = Value
            End Set
        End Property

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)

            ' Reads iPnr, iZwNr, iAufd and iSchicht in exactly the order Serialize writes them. If
            ' a read throws, fields already read keep their new values and later ones keep their
            ' old ones.
            Try
                Utility.Deserialize(stream, Me.m_iPnr)
                Utility.Deserialize(stream, Me.m_iZwNr)
                Utility.Deserialize(stream, Me.m_iAufd)
                Utility.Deserialize(stream, Me.m_iSchicht)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Clone() As TKopplungMachtAufdopplung Implements ISimpleCloneable(Of TKopplungMachtAufdopplung).Clone
            Dim res As New TKopplungMachtAufdopplung
            res.iPnr = Me.iPnr
            res.iZwNr = Me.iZwNr
            ' The element copy gives the clone its own iAufd array. Assigning the reference would
            ' make both objects share one array.
            Array.Copy(Me.iAufd, res.iAufd, Me.iAufd.Length)
            res.iSchicht = Me.iSchicht

            Return res
        End Function

#Region "ITransformable Support"

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0

            ' Sums the same four fields that Serialize writes, and the result is passed to the
            ' stream constructor there. Adding a field to one of these methods and not the others
            ' breaks the layout.
            size += Utility.SizeOf(Me.m_iPnr)
            size += Utility.SizeOf(Me.m_iZwNr)
            size += Utility.SizeOf(Me.m_iAufd)
            size += Utility.SizeOf(Me.m_iSchicht)

            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf())
            Dim result() As Byte = Nothing

            Try
                stream.WriteBytes(Utility.Serialize(Me.m_iPnr))
                stream.WriteBytes(Utility.Serialize(Me.m_iZwNr))
                stream.WriteBytes(Utility.Serialize(Me.m_iAufd))
                stream.WriteBytes(Utility.Serialize(Me.m_iSchicht))
                ' Taken before Finally closes the stream. If a write throws, the exception
                ' propagates and no value is returned.
                result = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try

            Return result
        End Function

#End Region

    End Class

End Namespace
