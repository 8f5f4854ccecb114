Imports Telbetra.Framework

Namespace Types

    ''' <summary>
    ''' Anschlusseiten klasse
    ''' </summary>
    Public NotInheritable Class anschlusseite
        Implements ISimpleCloneable(Of anschlusseite)
        
        ''' <summary>
        ''' Kennzahl (L,R)
        ''' </summary>
        ''' <remarks>wird aus xt gesetzt</remarks>
        Public Property kz As Char
        
        ''' <summary>
        ''' Segmennummer
        ''' </summary>
        Public Property snr As Short
        
        ''' <summary>
        ''' Index-Segmennummer
        ''' </summary>
        Public Property idsnr As Short
        
        ''' <summary>
        ''' Breite
        ''' </summary>
        ''' <remarks>Wird von der Segmenttabelle als EPX[1]+EPX[0] gesetzt</remarks>
        Public Property breite As Single
        
        ''' <summary>
        ''' Gehrungswinkel Profil
        ''' </summary>
        Public Property gp As Single
        
        ''' <summary>
        ''' Gehrungswinkel Wechsel
        ''' </summary>
        Public Property gf As Single
        
        ''' <summary>
        ''' Eckenungleich
        ''' </summary>
        Public Property eckef As Short
        
        ''' <summary>
        ''' Ecke in Gegenrichtung ungleich
        ''' Substraktion ecke-eckef aus Haupt-Segmenttabelle
        ''' </summary>
        Public Property eckegf As Short
        
        ''' <summary>
        ''' Aufdopplungsart
        ''' </summary>
        Public Property vart As Short
        
        ''' <summary>
        ''' Windowsseite des Segments in der Aufdopplung
        ''' </summary>
        Public Property vptr As Short
        
        ''' <summary>
        ''' Falzmass des Segments ab Null vom Anfang des Profils
        ''' </summary>
        Public Property falz As Single
        
        ''' <summary>
        ''' Segmentlaengenveraenderung durch die Falzdifferenz
        ''' </summary>
        Public Property eFalzFormel As Single
        
        ''' <summary>
        ''' Segmentlaengenveraenderung durch Laengenzugabe
        ''' </summary>
        Public Property eLgZugabe As Single
        
        ''' <summary>
        ''' Schlussecke des Segments
        ''' </summary>
        Public Property eZE As Single

    #Region "ISimpleCloneable(of anschlusseite) Members"
        ''' <summary>
        ''' Every member is a Char, Short or Single, so this memberwise copy is complete and the
        ''' clone shares nothing with the original. A member added to the class must be listed here
        ''' as well, otherwise the clone silently keeps the type default, zero or ChrW(0), and code
        ''' working on the copy sees that value instead.
        ''' </summary>
        Public Function Clone() As anschlusseite Implements ISimpleCloneable(Of anschlusseite).Clone
            ' Values are copied as they stand; no member such as breite is recomputed from the
            ' segment data.
            Return New anschlusseite With {
                .kz = kz,
                .snr = snr,
                .idsnr = idsnr,
                .breite = breite,
                .gp = gp,
                .gf = gf,
                .eckef = eckef,
                .eckegf = eckegf,
                .vart = vart,
                .vptr = vptr,
                .falz = falz,
                .eFalzFormel = eFalzFormel,
                .eLgZugabe = eLgZugabe,
                .eZE = eZE
            }
        End Function
    #End Region

    End Class
    
End Namespace
