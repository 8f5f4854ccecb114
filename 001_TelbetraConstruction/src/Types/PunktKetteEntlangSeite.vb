' Holds one point record made of a Char code, a Short number and three Single values, and converts
' it to and from a flat byte array. SizeOf adds up the per-field sizes. Serialize allocates an
' ArchiveStream of exactly that size and writes the fields one after another. Deserialize reads
' them back in the same order, so these three methods and Clone must list the fields identically.
' No version marker goes into the bytes; Version only reports the constant.
Namespace Types

	Public NotInheritable Class PunktKetteEntlangSeite
        Implements ISimpleCloneable(Of PunktKetteEntlangSeite)
        Implements ITransformable

        ''' <summary>
        ''' Reported through Version only. Serialize does not put it into the byte array, so a
        ''' changed layout cannot be recognised from the bytes themselves.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Fills every property from the array, which must follow the field order that Serialize
        ''' writes.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Deserialize(transformation)
        End Sub

        Public Property sKz As Char

        Public Property iFeldNr As Short

        Public Property ePx As Single

        Public Property ePy As Single

        Public Property eWinkel As Single


#Region "Interface ITransformable"

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' The order here must match Serialize field for field. The Finally closes the stream even
        ''' when a read throws.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim ar As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(ar, sKz)
                Utility.Deserialize(ar, iFeldNr)
                Utility.Deserialize(ar, ePx)
                Utility.Deserialize(ar, ePy)
                Utility.Deserialize(ar, eWinkel)
            Finally
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        ''' <summary>
        ''' All five properties are value types, so the copy shares nothing with the original.
        ''' </summary>
        Public Function Clone() As PunktKetteEntlangSeite Implements ISimpleCloneable(Of PunktKetteEntlangSeite).Clone
            Return New PunktKetteEntlangSeite With {
                .sKz = Me.sKz,
                .iFeldNr = Me.iFeldNr,
                .ePx = Me.ePx,
                .ePy = Me.ePy,
                .eWinkel = Me.eWinkel
            }
        End Function

        ''' <summary>
        ''' Serialize sizes its stream from this value. A field added to Serialize but not here
        ''' gives a buffer of the wrong size.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim iSize As Integer = 0
            iSize += Utility.SizeOf(Me.sKz)
            iSize += Utility.SizeOf(Me.iFeldNr)
            iSize += Utility.SizeOf(Me.ePx)
            iSize += Utility.SizeOf(Me.ePy)
            iSize += Utility.SizeOf(Me.eWinkel)
            Return iSize
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim returnValue As Byte() = Nothing

            Dim ar As New Framework.IO.ArchiveStream(Me.SizeOf)
            Try
                ar.WriteBytes(Utility.Serialize(Me.sKz))
                ar.WriteBytes(Utility.Serialize(Me.iFeldNr))
                ar.WriteBytes(Utility.Serialize(Me.ePx))
                ar.WriteBytes(Utility.Serialize(Me.ePy))
                ar.WriteBytes(Utility.Serialize(Me.eWinkel))
                ' Taken before the Finally closes the stream, so the bytes are read out while it
                ' is still open.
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
