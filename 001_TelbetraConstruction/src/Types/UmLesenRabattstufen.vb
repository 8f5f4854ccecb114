' Holds one UmLesen__Rabattstufen record as three field objects (sSchluessel, sText, sRabattsatz)
' plus a 9-element sFrei array, and converts it to and from a byte array. Serialize writes the
' fields in declaration order into an ArchiveStream sized by SizeOf. Deserialize reads them back
' in that same order, so Serialize, Deserialize and SizeOf must list the same fields in the same
' sequence. Clone builds a fresh instance and fills it field by field. Every field starts non-null
' and the setters refuse Nothing, so the methods dereference fields without checks.
Option Strict On
Option Explicit On
Option Infer Off


Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Utility
Imports Telbetra.Construction.Types

Namespace Types

    ''' <summary>
    ''' Klasse für UmLesen__Rabattstufen-Datensätze
    ''' </summary>
    Public NotInheritable Class UmLesenRabattstufen
        Implements ISimpleCloneable(Of UmLesenRabattstufen), ITransformable

#Region "Felder"

        ''' <summary>
        ''' Each field is created on construction and, since every setter rejects Nothing, stays
        ''' non-null for the life of the object.
        ''' </summary>
        Private m_sSchluessel As New Byte24()
        Private m_sText As New Byte30()
        Private m_sRabattsatz As New Byte7()
        ''' <summary>
        ''' m_sFrei(8) declares indices 0 to 8, so the array holds 9 elements. Its length never
        ''' changes, because the sFrei setter copies into it instead of replacing it.
        ''' </summary>
        Private m_sFrei(8) As Byte1

        Private Const s_Version As Integer = 1

#End Region

#Region "Konstruktoren"

        Public Sub New()
            ' Both constructors run Initialize on the sFrei elements. The byte constructor
            ' then leaves filling them to Deserialize.
            Utility.Initialize(Of Byte1)(sFrei)
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            Me.New()
            ' Any exception from Deserialize propagates out of the constructor, so the caller
            ' never receives a partly read instance.
            Deserialize(transformation)
        End Sub

#End Region

#Region "Eigenschaften"

        Public Property sSchluessel() As Byte24
            Get
                Return m_sSchluessel
            End Get
            Set

                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If


                m_sSchluessel = value
            End Set
        End Property

        Public Property sText() As Byte30
            Get
                Return m_sText
            End Get
            Set

                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If


                m_sText = value
            End Set
        End Property

        Public Property sRabattsatz() As Byte7
            Get
                Return m_sRabattsatz
            End Get
            Set

                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If


                m_sRabattsatz = value
            End Set
        End Property

        Public Property sFrei() As Byte1()
            Get
                Return m_sFrei
            End Get
            Set

                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If

                ' Unlike the other setters, this one keeps the existing array and copies elements
                ' into it. The incoming array must therefore have exactly the 9 elements of
                ' m_sFrei; an 8- or 10-element array throws ArgumentOutOfRangeException.
                If m_sFrei.Length <> value.Length Then
                    Throw New System.ArgumentOutOfRangeException("value")
                End If

                System.Array.Copy(value, m_sFrei, value.Length)
            End Set
        End Property

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

#End Region

#Region "Methoden"

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim inStream As New ArchiveStream(transformation)

            Try
                ' The read order must match the write order in Serialize. Swapping two lines in
                ' only one of the methods would shift every later field onto the wrong bytes.
                Utility.Deserialize(inStream, sSchluessel)
                Utility.Deserialize(inStream, sText)
                Utility.Deserialize(inStream, sRabattsatz)
                Utility.Deserialize(inStream, sFrei)

            Finally
                ' Runs even when a read throws, so the stream is closed before the exception
                ' leaves.
                inStream.Flush()
                inStream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Erstellt eine eigenständig anwendbare Kopie der einvorhandenen Instanz.
        ''' </summary>
        ''' <returns>Die geklonte Instanz</returns>
        Public Function Clone() As UmLesenRabattstufen Implements ISimpleCloneable(Of UmLesenRabattstufen).Clone
            Clone = New UmLesenRabattstufen()

            Clone.sSchluessel = Me.sSchluessel.Clone()
            Clone.sText = Me.sText.Clone()
            Clone.sRabattsatz = Me.sRabattsatz.Clone()

            ' sFrei is not assigned but filled through Utility.Clone into the array that the new
            ' instance's constructor already set up.
            Utility.Clone(Me.sFrei, Clone.sFrei)
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            SizeOf = 0

            SizeOf += Utility.SizeOf(Me.sSchluessel)
            SizeOf += Utility.SizeOf(Me.sText)
            SizeOf += Utility.SizeOf(Me.sRabattsatz)
            SizeOf += Utility.SizeOf(Me.sFrei)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' SizeOf gives the stream its initial capacity, the sum of the four field sizes.
            Dim outStream As New ArchiveStream(Me.SizeOf)

            Serialize = Nothing

            Try
                outStream.WriteBytes(Utility.Serialize(Me.sSchluessel))
                outStream.WriteBytes(Utility.Serialize(Me.sText))
                outStream.WriteBytes(Utility.Serialize(Me.sRabattsatz))
                outStream.WriteBytes(Utility.Serialize(Me.sFrei))
                ' Only reached when all four writes succeed; otherwise the exception propagates
                ' after the Finally block closes the stream.
                Serialize = outStream.ToArray
            Finally
                outStream.Flush()
                outStream.Close()
            End Try
        End Function

#End Region

    End Class

End Namespace
