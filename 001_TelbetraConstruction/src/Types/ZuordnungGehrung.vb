Namespace Types
    ''' <summary>
    ''' Mitre assignment record of three Int16 values, stored as iIdxKonter, iIdxDurch, iLage in
    ''' that order. Equals is not overridden.
    ''' </summary>
    Public NotInheritable Class ZuordnungGehrung
        Implements ISimpleCloneable(Of ZuordnungGehrung)
        Implements ITransformable

        ''' <summary>
        ''' Version returns this constant. Deserialize reads no version from the bytes, so the
        ''' three-value layout is assumed.
        ''' </summary>
        Private Const s_Version As Integer = 1

#Region "Public-Properties"
#End Region

#Region "Public-Interface"
        Public Sub New()
        End Sub

        ''' <summary>
        ''' The fields are zero before this call, and Deserialize then overwrites all three. An
        ''' exception from it escapes the constructor, so no object is returned.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub

        Public Property iIdxKonter() As Int16
            Get
                Return m_iIdxKonter
            End Get
            Set(ByVal value As Int16)
                m_iIdxKonter = value
            End Set
        End Property

        Public Property iIdxDurch() As Int16
            Get
                Return m_iIdxDurch
            End Get
            Set(ByVal value As Int16)
                m_iIdxDurch = value
            End Set
        End Property

        Public Property iLage() As Int16
            Get
                Return m_iLage
            End Get
            Set(ByVal value As Int16)
                m_iLage = value
            End Set
        End Property

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' The order must match Serialize and SizeOf. All three fields share one type, so a
        ''' mismatch does not fail; it silently swaps values.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' The three reads take consecutive values from the start of the array. Any bytes after
            ' the third value are not read.
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(Of Int16)(stream, iIdxKonter)
                Utility.Deserialize(Of Int16)(stream, iIdxDurch)
                Utility.Deserialize(Of Int16)(stream, iLage)
            Finally
                ' The stream closes even when a read fails. Values already read by then are not
                ' rolled back.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Clone() As ZuordnungGehrung Implements ISimpleCloneable(Of ZuordnungGehrung).Clone
            ' All three values are Int16 and copied by value, so changing the clone afterwards
            ' never affects the original, and the reverse holds too.
            Return New ZuordnungGehrung With {
                .iIdxKonter = Me.iIdxKonter,
                .iIdxDurch = Me.iIdxDurch,
                .iLage = Me.iLage}
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' If Utility gives each Int16 two bytes, the record is 3 × 2 = 6 bytes.
            Return 0 + Utility.SizeOf(Of Int16)(Me.iIdxKonter) + Utility.SizeOf(Of Int16)(Me.iIdxDurch) + _
                Utility.SizeOf(Of Int16)(Me.iLage)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is sized from SizeOf before writing. The writes follow the order
            ' iIdxKonter, iIdxDurch, iLage, which is the order Deserialize reads them back.
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf)
            ' This is returned only after ToArray has run. If a write throws, the exception leaves
            ' first and Nothing is never returned.
            Dim transformation() As Byte = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(Of Int16)(iIdxKonter))
                stream.WriteBytes(Utility.Serialize(Of Int16)(iIdxDurch))
                stream.WriteBytes(Utility.Serialize(Of Int16)(iLage))
                transformation = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return transformation
        End Function
#End Region

#Region "Non-Public Interface"
        ''' <summary>
        ''' All three start at zero, so a record built with New() serializes as three zero values.
        ''' </summary>
        Private m_iIdxKonter As Int16
        Private m_iIdxDurch As Int16
        Private m_iLage As Int16
#End Region
    End Class

End Namespace
