' Holds a colour record of three fixed-width text fields and one fixed-string collection, and
' converts it to and from bytes through ArchiveStream. SizeOf presizes the stream, Serialize
' writes sKbez, sLbez, sRAL and sRGB in that order, and Deserialize, which the byte-array
' constructor also uses, reads them back in the same order. The text setters rebuild the field at
' its existing width, while sRGB is stored by reference. Clone builds the copy through those
' setters.
Namespace Types

    '=======================================================================================
    '	SprossenFarbenTyp56
    '=======================================================================================
    Public NotInheritable Class SprossenFarbenTyp56
        Inherits Object
        Implements ITransformable
        Implements ISimpleCloneable(Of SprossenFarbenTyp56)

        '-----------------------------------------------------------------------------------
        '   Klassenspezifische Konstanten
        '-----------------------------------------------------------------------------------
        Private Const s_Version As Int32 = 1


        '-----------------------------------------------------------------------------------
        '   Klassenspezifische Member
        '-----------------------------------------------------------------------------------
        Dim m_sKbez As New Text.FixedString(20)
        ''' <summary>
        ''' The widths given here (20 for m_sKbez, 35 for m_sLbez, 15 for m_sRAL) are the starting
        ''' point for every later assignment, because each setter passes the current field's Length
        ''' back into the FixedString constructor.
        ''' </summary>
        Dim m_sLbez As New Text.FixedString(35)
        Dim m_sRAL As New Text.FixedString(15)
        ''' <summary>
        ''' A collection created with the arguments 1 and 9; unlike the three text fields, its
        ''' setter keeps whatever collection object it is given.
        ''' </summary>
        Dim m_sRGB As New Text.FixedStringCollection(1, 9)

        '-----------------------------------------------------------------------------------
        '   Kostruktoren
        '-----------------------------------------------------------------------------------
        Public Sub New()

        End Sub

        Public Sub New(ByVal transformation As Byte())
            Me.Deserialize(transformation)
        End Sub

        '-----------------------------------------------------------------------------------
        '   Eigenschaften
        '-----------------------------------------------------------------------------------
        Public Property sKbez() As Text.FixedString
            Get
                Return m_sKbez
            End Get
            Set
                ' Value is the implicit setter parameter; Nothing is rejected before a new
                ' FixedString is built, so the field never becomes Nothing.
                If (Value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                ' Builds a fresh FixedString from the current width and the given value instead of
                ' storing the caller's object.
                m_sKbez = New Text.FixedString(m_sKbez.Length, Value)
            End Set
        End Property

        Public Property sLbez() As Text.FixedString
            Get
                Return m_sLbez
            End Get
            Set
                If (Value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                m_sLbez = New Text.FixedString(m_sLbez.Length, Value)
            End Set
        End Property

        Public Property sRAL() As Text.FixedString
            Get
                Return m_sRAL
            End Get
            Set
                If (Value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                m_sRAL = New Text.FixedString(m_sRAL.Length, Value)
            End Set
        End Property

        Public Property sRGB() As Text.FixedStringCollection
            Get
                Return m_sRGB
            End Get
            Set(ByVal value As Text.FixedStringCollection)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                ' Stores the reference itself, so the caller and this record share the same
                ' collection afterwards.
                m_sRGB = value
            End Set
        End Property

        '-----------------------------------------------------------------------------------
        '   Member von ITransformable
        '-----------------------------------------------------------------------------------
        Public ReadOnly Property Version() As Int32 Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim data As Telbetra.Framework.IO.ArchiveStream = New Telbetra.Framework.IO.ArchiveStream(transformation)
            Try
                ' Calls the FixedString and FixedStringCollection overloads with the getter
                ' results; the read order must match the write order in Serialize.
                Utility.Deserialize(data, sKbez)
                Utility.Deserialize(data, sLbez)
                Utility.Deserialize(data, sRAL)
                Utility.Deserialize(data, sRGB)
            Finally
                ' Runs whether or not a read fails, so the stream is closed before any exception
                ' reaches the caller.
                data.Flush()
                data.Close()
            End Try
        End Sub

        Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
            Dim size As Int32 = 0

            ' Serialize uses the total as its initial stream size, so it must account for the same
            ' four members.
            size += Utility.SizeOf(sKbez)
            size += Utility.SizeOf(sLbez)
            size += Utility.SizeOf(sRAL)
            size += Utility.SizeOf(sRGB)

            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim data As Telbetra.Framework.IO.ArchiveStream = New Telbetra.Framework.IO.ArchiveStream(SizeOf)
            Dim result As Byte() = Nothing
            Try
                data.WriteBytes(Utility.Serialize(sKbez))
                data.WriteBytes(Utility.Serialize(sLbez))
                data.WriteBytes(Utility.Serialize(sRAL))
                data.WriteBytes(Utility.Serialize(sRGB))

                result = data.ToArray
            Finally
                data.Flush()
                data.Close()
            End Try
            Return result
        End Function

        '-----------------------------------------------------------------------------------
        '   Member von ISimpleCloneable
        '-----------------------------------------------------------------------------------
        Public Function Clone() As SprossenFarbenTyp56 Implements ISimpleCloneable(Of SprossenFarbenTyp56).Clone
            Dim data As New SprossenFarbenTyp56

            ' Each cloned string passes through the setter, which wraps it again at the new
            ' record's width, while the sRGB clone is stored as it is.
            data.sKbez = Me.sKbez.Clone
            data.sLbez = Me.sLbez.Clone
            data.sRAL = Me.sRAL.Clone
            data.sRGB = Me.sRGB.Clone

            Return data
        End Function

    End Class 'SprossenFarbenTyp56

End Namespace
