' Holds the values matched for a frame part: its LSP number and three Single measures. Serialize
' writes the four values as bytes, and Deserialize or the byte-array constructor reads them back,
' always in the order lLSPnr, eNippelMass, eMontageMass, eLichteRahm. SizeOf sums the same four
' fields to presize the stream, and Clone copies them one to one.
Imports Telbetra.Framework

Namespace Types
''' <summary>Enthält das zutreffende Rahmenteil für das Rahmenteil in der Datei R__SPF</summary>
Public NotInheritable Class ZutreffendesRahmenteil
    Implements ISimpleCloneable(Of ZutreffendesRahmenteil)
    Implements ITransformable


    ''' <summary>
    ''' Enthält die LSP-Nummer des Rahmenteils
    ''' </summary>
    Public Property lLSPnr As Integer

    Public Property eNippelMass As Single

    Public Property eMontageMass As Single

    Public Property eLichteRahm As Single

#Region "ITransformable Members"
    ''' <summary>
    ''' Format version reported through ITransformable. It goes with the four-field layout that
    ''' Serialize and Deserialize share.
    ''' </summary>
    Private Const s_Version As Integer = 1
    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property
#End Region

    Sub New()

    End Sub
    Sub New(transformation As Byte())
        Deserialize(transformation)
    End Sub
    Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
        ' Reads the four values in the order Serialize writes them. Finally closes the stream even
        ' if a read throws.
        Dim stream = New IO.ArchiveStream(transformation)
        Try
            Call Utility.Deserialize(stream, lLSPnr)
            Call Utility.Deserialize(stream, eNippelMass)
            Call Utility.Deserialize(stream, eMontageMass)
            Call Utility.Deserialize(stream, eLichteRahm)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    Public Function Clone() As ZutreffendesRahmenteil Implements ISimpleCloneable(Of ZutreffendesRahmenteil).Clone
        Return New ZutreffendesRahmenteil With {
                .lLSPnr = Me.lLSPnr,
                .eNippelMass = Me.eNippelMass,
                .eMontageMass = Me.eMontageMass,
                .eLichteRahm = Me.eLichteRahm
            }
    End Function

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' Adds up the same four fields that Serialize writes.
        Return (0) + Utility.SizeOf(lLSPnr) + Utility.SizeOf(eNippelMass) + Utility.SizeOf(eMontageMass) + Utility.SizeOf(eLichteRahm)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' ToArray is taken before Finally closes the stream.
        Dim stream = New IO.ArchiveStream(SizeOf())
        Try
            stream.WriteBytes(Utility.Serialize(lLSPnr))
            stream.WriteBytes(Utility.Serialize(eNippelMass))
            stream.WriteBytes(Utility.Serialize(eMontageMass))
            stream.WriteBytes(Utility.Serialize(eLichteRahm))
            Return stream.ToArray
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Function

End Class
End Namespace
