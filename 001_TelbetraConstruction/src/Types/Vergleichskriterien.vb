' Holds three Short criteria and converts them to a byte array and back. Serialize sizes an
' ArchiveStream with SizeOf, writes iPfNr, iKurs and iLage in that order and returns the bytes.
' Deserialize reads them back in the same order, so SizeOf, Serialize, Deserialize and Clone must
' be changed together when a property is added. Version is reported but is not written into the
' bytes.
Namespace Types

    ''' <summary>
    ''' Gemeinsamer Teil
    ''' </summary>
    Public NotInheritable Class Vergleichskriterien
        Implements ISimpleCloneable(Of Vergleichskriterien), ITransformable

        ''' <summary>
        ''' Nummer der Profilgruppe 'iPfNr+iKurs'
        ''' </summary>
        Public Property iPfNr As Short

        ''' <summary>
        ''' iKurs
        ''' </summary>
        Public Property iKurs As Short

        ''' <summary>
        ''' Variante unten
        ''' </summary>
        Public Property iLage As Short

        Public Sub New()

        End Sub

        ''' <summary>
        ''' The properties start at their defaults and are then filled from the bytes in the order
        ''' Deserialize reads them.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Deserialize(transformation)
        End Sub

#Region "Serialization"
        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Version of Vergleichskriterien
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim ams As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(ams, iPfNr)
                Utility.Deserialize(ams, iKurs)
                Utility.Deserialize(ams, iLage)
            Finally
                ' The Finally block closes the stream even when a read fails, and the exception
                ' still reaches the caller.
                ams.Flush()
                ams.Close()
            End Try
        End Sub

        Public Function Clone() As Vergleichskriterien Implements ISimpleCloneable(Of Vergleichskriterien).Clone
            Dim t As New Vergleichskriterien
            t.iPfNr = iPfNr
            t.iKurs = iKurs
            t.iLage = iLage
            Return t
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            size += Utility.SizeOf(iPfNr)
            size += Utility.SizeOf(iKurs)
            size += Utility.SizeOf(iLage)
            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' SizeOf gives the stream its starting size, which is the sum of the three
            ' per-property sizes.
            Dim ams As New Framework.IO.ArchiveStream(SizeOf)
            Dim s() As Byte = Nothing
            Try
                ams.WriteBytes(Utility.Serialize(iPfNr))
                ams.WriteBytes(Utility.Serialize(iKurs))
                ams.WriteBytes(Utility.Serialize(iLage))
                ' The array is taken before Finally closes the stream. If a write throws, the
                ' exception leaves the method and s is never returned.
                s = ams.ToArray
            Finally
                ams.Flush()
                ams.Close()
            End Try
            Return s
        End Function
#End Region
    End Class

End Namespace
