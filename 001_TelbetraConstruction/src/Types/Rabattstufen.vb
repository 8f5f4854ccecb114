' Pairs a FixedString created with length 2 with a Single, and converts them to and from a byte
' array. The sRabattstufe setter always builds a new FixedString at the length of the existing
' field, so the length from the initializer survives every assignment and Clone. SizeOf, Serialize
' and Deserialize handle the text first and the Single second, and must stay in that order.
Namespace Types

	Public NotInheritable Class Rabattstufen
        Implements ISimpleCloneable(Of Rabattstufen)
        Implements ITransformable

        ''' <summary>
        ''' Exposed through Version only; the byte layout carries no version.
        ''' </summary>
        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Created here, before any constructor body runs, so the setter and Deserialize always
        ''' find a field whose length can be kept.
        ''' </summary>
        Private m_sRabattstufe As New Telbetra.Construction.Text.FixedString(2)


        Public Sub New()

        End Sub

        ''' <summary>
        ''' The bytes must hold the text followed by the Single, as Serialize writes them.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Deserialize(transformation)
        End Sub

        Public Property sRabattstufe As Telbetra.Construction.Text.FixedString
            Get
                Return m_sRabattstufe
            End Get
            Set(value As Telbetra.Construction.Text.FixedString)
                ' Nothing is rejected rather than clearing the field, so sRabattstufe is never
                ' Nothing.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Copies into a new instance, so later changes to the caller's object do not reach
                ' this one.
                m_sRabattstufe = New Telbetra.Construction.Text.FixedString(m_sRabattstufe.Length, value)
            End Set
        End Property

        Property eRabatt As Single


#Region "Interface ITransformable"

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim ar As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(ar, sRabattstufe)
                Utility.Deserialize(ar, eRabatt)
            Finally
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Clones the text, and the setter then copies it again, so the two objects never share a
        ''' FixedString.
        ''' </summary>
        Public Function Clone() As Rabattstufen Implements ISimpleCloneable(Of Rabattstufen).Clone
            Return New Rabattstufen With {
                .sRabattstufe = Me.sRabattstufe.Clone,
                .eRabatt = Me.eRabatt
            }
        End Function

        ''' <summary>
        ''' Must equal what Serialize writes, since that method allocates its stream from this
        ''' value.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim iSize As Integer = 0
            iSize += Utility.SizeOf(Me.sRabattstufe)
            iSize += Utility.SizeOf(Me.eRabatt)
            Return iSize
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim returnValue As Byte() = Nothing

            Dim ar As New Framework.IO.ArchiveStream(Me.SizeOf)
            Try
                ar.WriteBytes(Utility.Serialize(Me.sRabattstufe))
                ar.WriteBytes(Utility.Serialize(Me.eRabatt))
                returnValue = ar.ToArray
            Finally
                ar.Flush()
                ar.Close()
            End Try

            Return returnValue
        End Function

#End Region

    End Class

End Namespace
