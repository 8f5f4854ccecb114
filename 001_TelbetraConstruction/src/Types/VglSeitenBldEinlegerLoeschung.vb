Namespace Types

    ''' <summary>
    ''' Kopf, BOS, .., Angebot  müssen um die Einleger verringert werden!
    ''' </summary>
    Public NotInheritable Class VglSeitenBldEinlegerLoeschung
        Implements ISimpleCloneable(Of VglSeitenBldEinlegerLoeschung)

        ''' <summary>
        '''  break order in Kopf, BOS, .., Angebot
        ''' </summary>
        Public Property iUrSeite As Short

        ''' <summary>
        ''' break order in BLDEIN + TEILEIN
        ''' </summary>
        Public Property iBldSeite As Short

        ''' <summary>
        '''  break num zum WEITER Aufruf in BLDEIN
        ''' </summary>
        Public Property iZwNr As Short


        ''' <summary>
        ''' All three fields are Short, so the With initializer produces a complete, independent
        ''' copy.
        ''' </summary>
        Public Function Clone() As VglSeitenBldEinlegerLoeschung Implements ISimpleCloneable(Of VglSeitenBldEinlegerLoeschung).Clone
            Return New VglSeitenBldEinlegerLoeschung With {.iUrSeite = iUrSeite, .iBldSeite = iBldSeite, .iZwNr = iZwNr}
        End Function
    End Class

End Namespace
