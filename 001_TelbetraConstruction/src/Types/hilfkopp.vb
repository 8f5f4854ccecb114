' Holds eleven auto-implemented values (16-bit integers, singles and Chars) and makes copies of
' them. It has no byte form.
Namespace Types

    Public NotInheritable Class hilfkopp
        Implements ISimpleCloneable(Of hilfkopp)

        Public Property iChange() As Int16
        Public Property qptr() As Int16
        Public Property breite() As Single
        Public Property eDicke() As Single
        Public Property eEinstAlu() As Single
        Public Property eckptr1() As Char
        Public Property eckptr2() As Char
        Public Property tptr() As Int16
        Public Property iLieferArt() As Int16
        Public Property ekopp1() As Single
        Public Property ekopp2() As Single

        ''' <summary>
        ''' Copies all eleven properties into a new instance. Every one is a value type, so the copy
        ''' is fully independent. A property added above must also be added here, or clones will
        ''' hold its default value.
        ''' </summary>
        Public Function Clone() As hilfkopp Implements ISimpleCloneable(Of hilfkopp).Clone
            Dim tCloned As hilfkopp

            tCloned = New hilfkopp()

            tCloned.iChange = iChange
            tCloned.qptr = qptr
            tCloned.breite = breite
            tCloned.eDicke = eDicke
            tCloned.eEinstAlu = eEinstAlu
            tCloned.eckptr1 = eckptr1
            tCloned.eckptr2 = eckptr2
            tCloned.tptr = tptr
            tCloned.iLieferArt = iLieferArt
            tCloned.ekopp1 = ekopp1
            tCloned.ekopp2 = ekopp2
            Return tCloned

        End Function

    End Class

End Namespace
