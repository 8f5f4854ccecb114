' Holds one UmLesenPanzerProfil record and turns it into and out of a byte array through
' ITransformable. SizeOf, Serialize and Deserialize each walk the fields in declaration order, and
' SizeOf's total sizes the stream that Serialize fills, so the three lists must stay identical.
' UmLesenProfilePanzer keeps 30 of these records in its tPanzerProfil array and hands that array
' to Utility for sizing, cloning and conversion, so a layout change here changes the size of that
' container too.
Imports Telbetra.Framework
Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Transformation.Helper
Imports Telbetra.Framework.Validation
Imports System.Diagnostics.CodeAnalysis

Namespace Types

    ''' <summary>
    ''' Represents a profile{-Kasten/-Panzer}-panzer linkage
    ''' </summary>
    Public NotInheritable Class UmLesenPanzerProfil
        Implements ISimpleCloneable(Of UmLesenPanzerProfil), ITransformable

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
        ''' Layout order: sVerwendung, sProfArt, sKbez, sFormel, sLaengenKorrektur, then sFrei;
        ''' moving a field here needs the same move in SizeOf, Serialize and Deserialize.
        ''' </summary>
        Private m_sVerwendung As New Byte1()
        Private m_sProfArt As New Byte1()
        Private m_sKbez As New Byte11()
        Private m_sFormel As New Byte35()
        Private m_sLaengenKorrektur As New Byte5()
        ''' <summary>
        ''' Upper bound 16 gives 17 elements; the setter keeps this length fixed by copying into the
        ''' array rather than replacing it.
        ''' </summary>
        Private m_sFrei As Byte1() = New Byte1(16) {}

#End Region

#Region "Properties"

        ''' <summary>
        ''' sVerwendung and sProfArt store the given value with no Nothing check, unlike the Byte11,
        ''' Byte35 and Byte5 setters, which throw ArgumentNullException and otherwise keep the
        ''' caller's object itself.
        ''' </summary>
        Public Property sVerwendung As Byte1
            Get
                Return Me.m_sVerwendung
            End Get
            Set(value As Byte1)
                Me.m_sVerwendung = value
            End Set
        End Property

        Public Property sProfArt As Byte1
            Get
                Return Me.m_sProfArt
            End Get
            Set(value As Byte1)
                Me.m_sProfArt = value
            End Set
        End Property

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

        Public Property sFormel As Byte35
            Get
                Return Me.m_sFormel
            End Get
            Set(value As Byte35)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sFormel = value
            End Set
        End Property

        Public Property sLaengenKorrektur As Byte5
            Get
                Return Me.m_sLaengenKorrektur
            End Get
            Set(value As Byte5)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sLaengenKorrektur = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the internal array for in-place edits; the setter accepts only
        ''' exactly 17 elements, e.g. an 18-element array throws ArgumentOutOfRangeException, and
        ''' copies them over the existing ones.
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
        ''' Only sFrei needs Utility.Initialize here; the other fields are created by their
        ''' initializers before this body runs.
        ''' </summary>
        Public Sub New()
            ' Initialize arrays
            Utility.Initialize(Me.sFrei)
        End Sub

        ''' <summary>
        ''' New() runs first so sFrei is initialized before Deserialize reads the bytes into it.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Me.New()
            Deserialize(transformation)
        End Sub

#End Region

#Region "ITransformable Implementation"

        ''' <summary>
        ''' Returns the constant 1; the value is not part of the bytes Serialize writes.
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return UmLesenPanzerProfil.s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize

            ' Flush and Close run in Finally, so the stream is released even when a read throws;
            ' the exception still propagates.
            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, Me.sVerwendung)
                Utility.Deserialize(stream, Me.sProfArt)
                Utility.Deserialize(stream, Me.sKbez)
                Utility.Deserialize(stream, Me.sFormel)
                Utility.Deserialize(stream, Me.sLaengenKorrektur)
                Utility.Deserialize(stream, Me.sFrei)
            Finally
                stream.Flush()
                stream.Close()
            End Try

        End Sub

#End Region

#Region "ISimpleCloneable Implementation"

        ''' <summary>
        ''' The two Byte1 fields are assigned as they are, the three wider fields receive what their
        ''' own Clone returns, and sFrei is copied into the 17-element array the new instance
        ''' already owns.
        ''' </summary>
        Public Function Clone() As UmLesenPanzerProfil Implements ISimpleCloneable(Of UmLesenPanzerProfil).Clone

            Dim result As New UmLesenPanzerProfil()

            result.sVerwendung = Me.sVerwendung
            result.sProfArt = Me.sProfArt
            result.sKbez = Me.sKbez.Clone
            result.sFormel = Me.sFormel.Clone
            result.sLaengenKorrektur = Me.sLaengenKorrektur.Clone
            Array.Copy(Me.sFrei, result.sFrei, Me.sFrei.Length)

            Return result

        End Function

#End Region

        ''' <summary>
        ''' Must sum exactly the fields Serialize writes, because Serialize creates its stream with
        ''' this size.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return 0I +
                Utility.SizeOf(Me.sVerwendung) +
                Utility.SizeOf(Me.sProfArt) +
                Utility.SizeOf(Me.sKbez) +
                Utility.SizeOf(Me.sFormel) +
                Utility.SizeOf(Me.sLaengenKorrektur) +
                Utility.SizeOf(Me.sFrei)

        End Function

        ''' <summary>
        ''' Writes the fields in the same order Deserialize reads them, then returns the stream
        ''' contents; the stream is closed in Finally even if a write throws.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            Dim result As Byte() = Nothing

            Dim stream As New ArchiveStream(Me.SizeOf)
            Try
                stream.WriteBytes(Utility.Serialize(Me.sVerwendung))
                stream.WriteBytes(Utility.Serialize(Me.sProfArt))
                stream.WriteBytes(Utility.Serialize(Me.sKbez))
                stream.WriteBytes(Utility.Serialize(Me.sFormel))
                stream.WriteBytes(Utility.Serialize(Me.sLaengenKorrektur))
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
