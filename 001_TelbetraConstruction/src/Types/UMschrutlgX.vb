' Pairs one Byte2 value, snr, with a fixed array of two UMschreckeX records and serializes them as
' snr followed by both records. It mirrors UMschrutlg, using UMschreckeX records in place of
' UMschrecke. Deserialize, Serialize and SizeOf handle snr and ecke in the same order. Clone
' copies snr through its own Clone and copies the records through Utility.Clone into the new
' instance's array.
Option Explicit On
Option Strict On

Imports Telbetra.ApplicationServices
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class UMschrutlgX
        Implements ISimpleCloneable(Of UMschrutlgX)
        Implements ITransformable

        Private m_snr As New Byte2
        ''' <summary>
        ''' Upper bound 1, so this holds two UMschreckeX elements. Both constructors prepare them
        ''' with Utility.Initialize.
        ''' </summary>
        Private m_ecke(1) As UMschreckeX
        Private Const s_Version As Integer = 1

        Public Sub New()
            MyBase.New()
            Utility.Initialize(Of UMschreckeX)(Me.ecke)
        End Sub

        ''' <summary>
        ''' Repeats the Initialize call rather than chaining to the parameterless constructor, so
        ''' the array is ready before Deserialize reads snr and then both records.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            MyBase.New()
            Utility.Initialize(Of UMschreckeX)(Me.ecke)
            Me.Deserialize(transformation)
        End Sub

        Public Property snr() As Byte2
            Get
                Return Me.m_snr
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_snr = value
            End Set
        End Property

        ''' <summary>
        ''' The setter accepts only a 2-element array and copies its element references into the
        ''' existing array. The getter returns the live array, so changes to ecke(1) through it
        ''' affect this instance.
        ''' </summary>
        Public Property ecke() As UMschreckeX()
            Get
                Return Me.m_ecke
            End Get
            Set(ByVal value As UMschreckeX())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (Me.m_ecke.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_ecke, value.Length)
            End Set
        End Property

#Region "ITransformable-Implementation"

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim memory As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(memory, Me.snr)
                Utility.Deserialize(memory, Me.ecke)
            Finally
                memory.Flush()
                memory.Close()
            End Try
        End Sub

#End Region

#Region "ISimpleCloneable(Of UMschrutlgX)-Implementation"

        Public Function Clone() As UMschrutlgX Implements ISimpleCloneable(Of UMschrutlgX).Clone
            Dim result As New UMschrutlgX
            result.snr = Me.snr.Clone
            Utility.Clone(Me.ecke, result.ecke)

            Return result
        End Function

#End Region

#Region "Utility"

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim result As Integer
            result += Utility.SizeOf(Me.snr)
            result += Utility.SizeOf(Me.ecke)

            Return result
        End Function

        ''' <summary>
        ''' Writes snr and then the ecke array, in the order Deserialize reads them. The stream is
        ''' created from the SizeOf total.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim memory As New ArchiveStream(Me.SizeOf)
            Dim result As Byte() = Nothing

            Try
                memory.WriteBytes(Utility.Serialize(Me.snr))

                memory.WriteBytes(Utility.Serialize(Me.ecke))

                result = memory.ToArray
            Finally
                memory.Flush()
                memory.Close()
            End Try

            Return result
        End Function

#End Region

    End Class

End Namespace
