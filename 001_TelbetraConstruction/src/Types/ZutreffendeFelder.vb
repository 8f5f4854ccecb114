' Records one construction field found in the construction selection, how many criteria matched
' for it, and whether all queried criteria matched. Serialize writes the three values, and
' Deserialize or the byte-array constructor reads them back, both as iFeldNr, iAnzKrit,
' bAlleKriterienOk in that order. Clone copies them one to one.
Imports Telbetra.Framework

Namespace Types
''' <summary>Enthält die zutreffenden Felder für den aktuellen Satz</summary>
Public NotInheritable Class ZutreffendeFelder
    Implements ISimpleCloneable(Of ZutreffendeFelder)
    Implements ITransformable

    ''' <summary>
    ''' ... die in der Konstruktionsauswahl ermittelt wurde(Konstruktionsfeld im Dialog)
    ''' </summary>
    Public Property iFeldNr As Short
    ''' <summary>
    ''' Anzahl der zutreffenden Kriterien für dieses Feld
    ''' </summary>
    Public Property iAnzKrit As Short
    ''' <summary>
    ''' wenn alle abgefragten Kriterien zutreffen ist dieses Flag true;
    ''' </summary>
    Public Property bAlleKriterienOk As Boolean

#Region "ITransformable Members"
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
        ' Reads the three values in the order Serialize writes them. Finally closes the stream
        ' whether or not a read throws.
        Dim stream = New IO.ArchiveStream(transformation)
        Try
            Call Utility.Deserialize(stream, iFeldNr)
            Call Utility.Deserialize(stream, iAnzKrit)
            Call Utility.Deserialize(stream, bAlleKriterienOk)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    Public Function Clone() As ZutreffendeFelder Implements ISimpleCloneable(Of ZutreffendeFelder).Clone
        Return New ZutreffendeFelder With {
                .iFeldNr = Me.iFeldNr,
                .iAnzKrit = Me.iAnzKrit,
                .bAlleKriterienOk = Me.bAlleKriterienOk
            }
    End Function

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' Counts the same three fields that Serialize writes, so the stream it presizes fits
        ' exactly.
        Return (0) + Utility.SizeOf(iFeldNr) + Utility.SizeOf(iAnzKrit) + Utility.SizeOf(bAlleKriterienOk)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' ToArray is taken inside Try, before Finally closes the stream.
        Dim stream = New IO.ArchiveStream(SizeOf())
        Try
            stream.WriteBytes(Utility.Serialize(iFeldNr))
            stream.WriteBytes(Utility.Serialize(iAnzKrit))
            stream.WriteBytes(Utility.Serialize(bAlleKriterienOk))
            Return stream.ToArray
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Function

End Class
End Namespace
