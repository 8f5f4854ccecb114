' Holds a fixed-layout record of a 30-character text, three Short counters and a 197-element Short
' array, and turns it into a byte array and back through ArchiveStream and the Utility helpers.
' Serialize sizes its buffer from SizeOf and then writes the five fields in one order.
' Deserialize, which the byte-array constructor also calls, reads them back in that same order, so
' the three methods must list the same fields in the same sequence. Clone builds a separate
' instance that shares neither the text nor the array with the original.
Option Strict On
Option Explicit On

Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class KantelKopf
        Implements ISimpleCloneable(Of KantelKopf)
        Implements ITransformable

#Region "Variablen & Properties"

        ''' <summary>
        ''' The 30 given here fixes the length for the life of the object, because the setter
        ''' rebuilds every assigned value at this field's current length.
        ''' </summary>
        Private m_sDaten As New Construction.Text.FixedString(30)
        Property sDaten() As Construction.Text.FixedString
            Get
                Return Me.m_sDaten
            End Get
            Set(ByVal value As Construction.Text.FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Wraps the value in a new FixedString instead of storing it, so the field never
                ' holds the caller's object and keeps its original length.
                Me.m_sDaten = New Construction.Text.FixedString(Me.m_sDaten.Length, value)
            End Set
        End Property

        Private m_iStartDaten As Short
        Property iStartDaten() As Short
            Get
                Return Me.m_iStartDaten
            End Get
            Set(ByVal value As Short)
                Me.m_iStartDaten = value
            End Set
        End Property

        Private m_iAnzHolzArt As Short
        Property iAnzHolzArt() As Short
            Get
                Return Me.m_iAnzHolzArt
            End Get
            Set(ByVal value As Short)
                Me.m_iAnzHolzArt = value
            End Set
        End Property

        Private m_iAnzDaten As Short
        Property iAnzDaten() As Short
            Get
                Return Me.m_iAnzDaten
            End Get
            Set(ByVal value As Short)
                Me.m_iAnzDaten = value
            End Set
        End Property

        ''' <summary>
        ''' Upper bound 196 gives 197 elements, and the setter accepts only arrays of exactly that
        ''' length.
        ''' </summary>
        Private m_iArtFeld(196) As Short
        Property iArtFeld() As Short()
            Get
                ' Returns the internal array itself, so a caller that changes its elements changes
                ' this object directly, without going through the setter.
                Return Me.m_iArtFeld
            End Get
            Set(ByVal value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_iArtFeld.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

                ' Copies element by element into the existing array rather than replacing it, so
                ' the caller's array stays separate from this object.
                Array.Copy(value, Me.m_iArtFeld, value.Length)
            End Set
        End Property

#End Region

#Region "Konstruktoren"

        Public Sub New()
            Utility.Initialize(iArtFeld, 0S)
        End Sub

        Public Sub New(ByVal transformation As Byte())
            ' Unlike the parameterless constructor, this one does not call Utility.Initialize, so
            ' the field contents come only from the bytes.
            Deserialize(transformation)
        End Sub

#End Region

#Region "ITransformable"

        Const s_Version As Integer = 1

        ''' <summary>
        ''' The version is only reported here; Serialize and Deserialize neither write it nor check
        ''' it.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim archive As New ArchiveStream(transformation)
            Try
                ' Rückübersetzung in die Daten

                Utility.Deserialize(archive, sDaten)
                ' The read order must match the write order in Serialize, because reordering
                ' either side shifts every later field.
                Utility.Deserialize(archive, iStartDaten)
                Utility.Deserialize(archive, iAnzHolzArt)
                Utility.Deserialize(archive, iAnzDaten)
                Utility.Deserialize(archive, iArtFeld)
            Finally
                ' Runs even when a read throws, so the stream is closed before the exception
                ' reaches the caller.
                archive.Flush()
                archive.Close()
            End Try
        End Sub

#End Region

#Region "ICloneable"

        Public Function Clone() As KantelKopf Implements ISimpleCloneable(Of KantelKopf).Clone
            Dim kksec As New KantelKopf
            kksec.sDaten = Me.sDaten.Clone
            kksec.iStartDaten = Me.iStartDaten
            kksec.iAnzHolzArt = Me.iAnzHolzArt
            kksec.iAnzDaten = Me.iAnzDaten
            ' Copies into the array the new instance already owns, so the clone does not share the
            ' original's array.
            Array.Copy(Me.iArtFeld, kksec.iArtFeld, Me.iArtFeld.Length)

            Return kksec
        End Function

#End Region

#Region "Transformation"

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            size += Utility.SizeOf(Me.sDaten)
            size += Utility.SizeOf(Me.iStartDaten)
            size += Utility.SizeOf(Me.iAnzHolzArt)
            size += Utility.SizeOf(Me.iAnzDaten)
            size += Utility.SizeOf(Me.iArtFeld)

            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim archive As New ArchiveStream(Me.SizeOf())
            Dim array() As Byte = Nothing

            ' Datenübergabe in Archivstream
            Try
                archive.WriteBytes(Utility.Serialize(Me.sDaten))
                archive.WriteBytes(Utility.Serialize(Me.iStartDaten))
                archive.WriteBytes(Utility.Serialize(Me.iAnzHolzArt))
                archive.WriteBytes(Utility.Serialize(Me.iAnzDaten))
                archive.WriteBytes(Utility.Serialize(Me.iArtFeld))
                array = archive.ToArray
            Finally
                archive.Flush()
                archive.Close()
            End Try

            Return array
        End Function

#End Region

    End Class
End Namespace
