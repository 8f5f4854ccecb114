' Holds one UmLesenPanzer record as a set of Byte-typed fields and converts it to and from a byte
' array through ITransformable. Serialize sizes an ArchiveStream with SizeOf and writes the fields
' in declaration order; Deserialize reads them back in that same order from a stream over the
' given array, so the three member lists must stay in step. The byte-array constructor first runs
' New() to initialize sFrei and then deserializes into the prepared fields. Clone builds a fresh
' instance and copies each field into it.
Imports Telbetra.Framework
Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Transformation.Helper
Imports Telbetra.Framework.Validation
Imports System.Diagnostics.CodeAnalysis

Namespace Types

    ''' <summary>
    ''' Represents a panzer
    ''' </summary>
    ''' <remarks>
    ''' historical name is PANZER
    ''' </remarks>
    Public NotInheritable Class UmLesenPanzer
        Implements ISimpleCloneable(Of UmLesenPanzer), ITransformable

#Region "Member fields"

        ''' <summary>
        ''' Versions-info sub-object provides a
        ''' complete data set interpretation format version identifier 
        ''' </summary>
        ''' <version major="1" minor="63" revision="3600">
        ''' Initial Version
        ''' </version>
        Private Const s_Version As Integer = 1I

        ''' <summary>
        ''' Declaration order here is the record layout: Deserialize, Serialize and SizeOf all visit
        ''' the fields in this sequence, so adding, removing or moving a field needs the same change
        ''' in all three, or bytes end up in the wrong fields.
        ''' </summary>
        Private m_sKbez As New Byte11()
        Private m_sBez As New Byte30()
        Private m_sZulBreite As New Byte5()
        Private m_sZulHoehe As New Byte5()
        Private m_sZulFlaeche As New Byte5()
        Private m_sZulKgQm As New Byte5()
        Private m_sBermodusAuswerten As New Byte1()
        Private m_sProfileDa As New Byte1()
        ''' <summary>
        ''' Upper bound 16 gives 17 elements, and that length holds for the object's life because
        ''' the sFrei setter copies into this array instead of replacing it.
        ''' </summary>
        Private m_sFrei As Byte1() = New Byte1(16) {}

#End Region

#Region "Properties"

        ''' <summary>
        ''' The Byte-typed setters reject Nothing and then keep the caller's object itself, not a
        ''' copy, so later changes to that object show up in this record.
        ''' </summary>
        Public Property sKbez As Byte11
            Get
                Return Me.m_sKbez
            End Get
            Set(value As Byte11)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sKbez = value
            End Set
        End Property

        Public Property sBez As Byte30
            Get
                Return Me.m_sBez
            End Get
            Set(value As Byte30)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBez = value
            End Set
        End Property

        Public Property sZulBreite As Byte5
            Get
                Return Me.m_sZulBreite
            End Get
            Set(value As Byte5)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sZulBreite = value
            End Set
        End Property

        Public Property sZulHoehe As Byte5
            Get
                Return Me.m_sZulHoehe
            End Get
            Set(value As Byte5)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sZulHoehe = value
            End Set
        End Property

        Public Property sZulFlaeche As Byte5
            Get
                Return Me.m_sZulFlaeche
            End Get
            Set(value As Byte5)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sZulFlaeche = value
            End Set
        End Property

        Public Property sZulKgQm As Byte5
            Get
                Return Me.m_sZulKgQm
            End Get
            Set(value As Byte5)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sZulKgQm = value
            End Set
        End Property

        ''' <summary>
        ''' This setter and the sProfileDa setter store the value without the Nothing check the
        ''' wider fields use.
        ''' </summary>
        Public Property sBermodusAuswerten As Byte1
            Get
                Return Me.m_sBermodusAuswerten
            End Get
            Set(value As Byte1)
                Me.m_sBermodusAuswerten = value
            End Set
        End Property

        Public Property sProfileDa As Byte1
            Get
                Return Me.m_sProfileDa
            End Get
            Set(value As Byte1)
                Me.m_sProfileDa = value
            End Set
        End Property

        ''' <summary>
        ''' The getter exposes the internal array, so callers edit elements in place; the setter
        ''' copies into that array and needs the same length, e.g. passing 16 elements throws
        ''' ArgumentOutOfRangeException because 17 are held.
        ''' </summary>
        Public Property sFrei As Byte1()
            Get
                Return Me.m_sFrei
            End Get
            Set(value As Byte1())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_sFrei.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_sFrei, value.Length)
            End Set
        End Property

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Field initializers have already created every field before this body runs; only sFrei is
        ''' then passed to Utility.Initialize.
        ''' </summary>
        Public Sub New()
            ' Initialize arrays
            Utility.Initialize(Me.sFrei)
        End Sub

        ''' <summary>
        ''' Calling New() first means sFrei is initialized before Deserialize reads into it; the
        ''' array is expected in the layout Serialize produces.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Me.New()
            Deserialize(transformation)
        End Sub

#End Region

#Region "ITransformable Implementation"

        ''' <summary>
        ''' Always 1; Serialize does not write it into the byte image, so a reader learns it only
        ''' from this property.
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return UmLesenPanzer.s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize

            ' The stream is flushed and closed in Finally even when a field read throws, and the
            ' exception still reaches the caller.
            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, Me.sKbez)
                Utility.Deserialize(stream, Me.sBez)
                Utility.Deserialize(stream, Me.sZulBreite)
                Utility.Deserialize(stream, Me.sZulHoehe)
                Utility.Deserialize(stream, Me.sZulFlaeche)
                Utility.Deserialize(stream, Me.sZulKgQm)
                Utility.Deserialize(stream, Me.sBermodusAuswerten)
                Utility.Deserialize(stream, Me.sProfileDa)
                Utility.Deserialize(stream, Me.sFrei)
            Finally
                stream.Flush()
                stream.Close()
            End Try

        End Sub

#End Region

#Region "ISimpleCloneable Implementation"

        ''' <summary>
        ''' Each wider field gets what its own Clone returns, the two single Byte1 fields are
        ''' assigned directly, and sFrei is copied element by element into the 17-element array that
        ''' the new instance's constructor already made.
        ''' </summary>
        Public Function Clone() As UmLesenPanzer Implements ISimpleCloneable(Of UmLesenPanzer).Clone

            Dim result As New UmLesenPanzer()

            result.sKbez = Me.sKbez.Clone()
            result.sBez = Me.sBez.Clone()
            result.sZulBreite = Me.sZulBreite.Clone()
            result.sZulHoehe = Me.sZulHoehe.Clone()
            result.sZulFlaeche = Me.sZulFlaeche.Clone()
            result.sZulKgQm = Me.sZulKgQm.Clone()

            result.sBermodusAuswerten = Me.sBermodusAuswerten
            result.sProfileDa = Me.sProfileDa
            Array.Copy(Me.sFrei, result.sFrei, Me.sFrei.Length)

            Return result

        End Function

#End Region

        ''' <summary>
        ''' Adds Utility.SizeOf for every field Serialize writes, in the same order; Serialize uses
        ''' this total as its stream size, so both must name the same fields.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return 0I +
                Utility.SizeOf(Me.sKbez) +
                Utility.SizeOf(Me.sBez) +
                Utility.SizeOf(Me.sZulBreite) +
                Utility.SizeOf(Me.sZulHoehe) +
                Utility.SizeOf(Me.sZulFlaeche) +
                Utility.SizeOf(Me.sZulKgQm) +
                Utility.SizeOf(Me.sBermodusAuswerten) +
                Utility.SizeOf(Me.sProfileDa) +
                Utility.SizeOf(Me.sFrei)

        End Function

        ''' <summary>
        ''' Writes each field's serialized bytes in declaration order, matching Deserialize, and
        ''' returns the stream contents; the stream is closed in Finally whether or not a write
        ''' throws.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            Dim result As Byte() = Nothing

            Dim stream As New ArchiveStream(Me.SizeOf)
            Try
                stream.WriteBytes(Utility.Serialize(Me.sKbez))
                stream.WriteBytes(Utility.Serialize(Me.sBez))
                stream.WriteBytes(Utility.Serialize(Me.sZulBreite))
                stream.WriteBytes(Utility.Serialize(Me.sZulHoehe))
                stream.WriteBytes(Utility.Serialize(Me.sZulFlaeche))
                stream.WriteBytes(Utility.Serialize(Me.sZulKgQm))
                stream.WriteBytes(Utility.Serialize(Me.sBermodusAuswerten))
                stream.WriteBytes(Utility.Serialize(Me.sProfileDa))
                stream.WriteBytes(Utility.Serialize(Me.sFrei))
                result = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try

            Return result

        End Function

    End Class

End Namespace
