Namespace Types

    ''' <summary>
    ''' Stellt Daten zum Fertigung der Allgemeinstatistik bereit.
    ''' </summary>
    Public NotInheritable Class AllgstatServiceDaten
        Implements ISimpleCloneable(Of AllgstatServiceDaten)

        ''' <summary>
        ''' Geschätzte Anzahl an Nachkommastellen
        ''' </summary>
        Public Property iNachKomma As Short

        ''' <summary>
        ''' In der Datei ITEST.DAT, Bedeutung der Felder Bit 7 und 8 ist positiv, 
        ''' mit der Auf-/Abrundung ist nicht klar, soll wohl datumsabhängig sein.
        ''' </summary>
        Public Property bGriffsitzBzglBeschlagsfalz As Boolean

        ''' <summary>
        ''' Flag zum Runden.
        ''' </summary>
        ''' <remarks>Ab Feldzeichen 8 (iitest.dat)</remarks>
        Public Property sRundnachkomma As Char

        ''' <summary>
        ''' Rabattdings.
        ''' Wird in ITEST.DAT vom Feldzeichen 6 auf 11 kopiert bearbeitet aber nirgends, 
        ''' deshalb habe ich nur ein volles dimming gemacht, weil ich die Bedeutung von 
        ''' Feldzeichen 6 nicht kenne
        ''' </summary>
        Public Property sRabattBeschlag As Char

        #Region "ISimpleCloneable(Of AllgstatServiceDaten) Member"
        ''' <summary>
        ''' All four members are value types (Short, Boolean, Char), so this memberwise copy gives a
        ''' fully independent object. A member added to the class must also be listed here, or the
        ''' clone keeps that member's default value.
        ''' </summary>
        Public Function Clone() As AllgstatServiceDaten Implements ISimpleCloneable(Of AllgstatServiceDaten).Clone
            Return New AllgstatServiceDaten With {
                .iNachKomma = iNachKomma,
                .bGriffsitzBzglBeschlagsfalz = bGriffsitzBzglBeschlagsfalz,
                .sRundnachkomma = sRundnachkomma,
                .sRabattBeschlag = sRabattBeschlag
            }
        End Function
        #End Region

    End Class
End Namespace
