' Holds two Short numbers and two Byte values and can copy itself with Clone; it has no byte
' conversion.
Option Compare Binary
Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Framework

Namespace Types

    Public NotInheritable Class TreduzierteFluegelseite
        Implements ISimpleCloneable(Of TreduzierteFluegelseite)

        Public Sub New()
        End Sub

        Public Property iZwNr() As Short
        Public Property iIdx() As Short
        Public Property yAnfEcke() As Byte
        Public Property yEndEcke() As Byte

#Region " ISimpleCloneable - Methoden "

        ''' <summary>
        ''' Every member is a value type, so assigning each one gives a clone that is fully
        ''' independent of the original.
        ''' </summary>
        Public Function Clone() As TreduzierteFluegelseite Implements ISimpleCloneable(Of TreduzierteFluegelseite).Clone
            ' #Inv: Definitions-Hilfselement
            Dim result As TreduzierteFluegelseite = New TreduzierteFluegelseite()

            ' iZwNr
            result.iZwNr = Me.iZwNr
            ' iIdx
            result.iIdx = Me.iIdx
            ' yAnfEcke
            result.yAnfEcke = Me.yAnfEcke
            ' yEndEcke
            result.yEndEcke = Me.yEndEcke

            ' #Inv: Rückgabe als Clone...
            Clone = result
        End Function

#End Region ' #Region " ISimpleCloneable - Methoden "

    End Class

End Namespace
