Imports System.Runtime.InteropServices
Imports Telbetra.Construction.Text

Namespace Types
    ''' <summary>
    ''' Record for one main frame profile. Every array field is created once with a fixed length and
    ''' is never replaced. Getters hand out the live array, so callers change elements in place.
    ''' Setters only copy elements into the existing array and refuse Nothing or a different length,
    ''' so a reference obtained earlier keeps showing the current values.
    ''' </summary>
    Public NotInheritable Class TKShauptprofil
        Implements ISimpleCloneable(Of TKShauptprofil)

#Region " Struktur "

        ''' <summary>
        ''' Vorderseitenbreite, x-Position mit Faktor 1000000 gerechnet, 
        ''' auf Meter umrechnen
        ''' </summary>
        Public Property eBreite As Single
        ''' <summary>
        ''' Breite innen, x-Position mit Faktor 1000000 gerechnet, 
        ''' auf Meter umrechnen
        ''' </summary>
        Public Property eBrI As Single
        ''' <summary>
        ''' Breite Deckzugabe, x-Position mit Faktor 1000000 gerechnet, 
        ''' auf Meter umrechnen
        ''' </summary>
        Public Property eBrDz As Single
        ''' <summary>
        ''' Türband Breite, auf Meter umrechnen
        ''' </summary>
        ''' <remarks>Deprecated, da ab Revision 1.36 obsolet</remarks>
        Private m_eTuerband As Single() = New Single(1) {}
        ''' <summary>
        ''' Türband Frei Breite, auf Meter umrechnen
        ''' </summary>
        Private m_eTuerbandFrei As Single() = New Single(1) {}
        ''' <summary>
        ''' Falzversatz, Y-Koordinaten, auf Meter umrechnen
        ''' </summary>
        Private m_eFlgVersatz As Single() = New Single(1) {}
        ''' <summary>
        ''' Faktor, um den der Aufdeckflügel breiter ist als der 
        ''' Endanschlagflügel, meist 1,2
        ''' </summary>
        Public Property eFlgAufdeck As Single
        ''' <summary>
        ''' Ausgenuhrte Dicke, auf Meter umrechnen
        ''' </summary>
        Public Property eDicke As Single
        ''' <summary>
        ''' Positive Abweichung der techn.Ansichts-Breite 
        ''' von der minimalen Profilbreite
        ''' </summary>
        Public Property eTechAbw As Single
        ''' <summary>
        ''' Positive Abweichung der mech.Ansichts-Breite 
        ''' von der minimalen Profilbreite
        ''' </summary>
        Public Property eMechAbw As Single
        ''' <summary>
        ''' Techn. und mech. Profilabweichung 
        ''' (techn.,mech, max.Abweichung) (0:techn. 1:mech. 2:Max)
        ''' </summary>
        Private m_eTechMechAbw As Single(,) = New Single(1, 2) {}
        ''' <summary>
        ''' Kilogramm pro Lfm, auf Meter umrechnen
        ''' </summary>
        Public Property eKgLfm As Single
        ''' <summary>
        ''' Summe der Verbreiterung der Blendrahmenzarge 
        ''' bei innenliegendem Tiefling, geht nicht mehr in den ANG ein
        ''' </summary>
        ''' <remarks>
        ''' Deprecated in Revision 1.20 (14.01.2005), ersetzt durch <see cref="TKShauptprofil.eAbzugAussenFG"/>
        ''' </remarks>
        Public Property eRedGlasAb As Single
        ''' <summary>
        ''' Flächenträgheitsmoment bezgl. der x-Achse, auf cm4 umrechnen
        ''' </summary>
        Public Property eIx As Single
        ''' <summary>
        ''' Flächenträgheitsmoment bezgl. der y-Achse, auf cm4 umrechnen
        ''' </summary>
        Public Property eIy As Single
        ''' <summary>
        ''' Abzug auf die ausgenutete Höhe für äußere Fries-Gitter (siehe Hstab.Erg|Innen|Aussen.Abzug)
        ''' </summary>
        ''' <remarks>
        ''' Deprecated in Revision 1.42 (18.03.2009), da als Redundanzfrei (FestAb) realisiert.
        ''' Durch Berechnungen/Optimierungen via H- und DStäbe geht es nicht, daher doch als Property signifikant mit drin.
        ''' </remarks>
        Private m_eAbzugAussenFG As Single() = New Single(3) {}
        ''' <summary>
        ''' Zugabe auf die ausgenutete Höhe für innere Fries-Gitter (siehe Hstab.Erg|Innen|Aussen.Zugabe)
        ''' </summary>
        ''' <remarks>
        ''' Deprecated in Revision 1.42 (18.03.2009, da als Redundanzfrei (FestAb) realisiert.
        ''' Durch Berechnungen/Optimierungen via H- und DStäbe geht es nicht, daher doch als Property signifikant mit drin.
        ''' </remarks>
        Private m_eZugabeInnenFG As Single() = New Single(3) {}
        ''' <summary>
        ''' Abzug Blendrahmen | Zarge unten (früher PAbzug1)
        ''' </summary>
        Public Property eAbzugBldrUnten As Single
        ''' <summary>
        ''' Tabellen-Verwaltungsschlüssel
        ''' </summary>
        Public Property iPtrVgTab As Int16
        ''' <summary>
        ''' Option-Kalkulation
        ''' </summary>
        Public Property iOptiKalk As Int16
        ''' <summary>
        ''' Verweis auf Gewichtskennzeichen
        ''' </summary>
        Public Property iPtrGewKl As Int16
        ''' <summary>
        ''' Verweis Varianten Verbundkennzeichen
        ''' </summary>
        Public Property iPtrVbKzVar As Int16
        ''' <summary>
        ''' Variante Füllungseinheit
        ''' </summary>
        Public Property iZulFuellVar As Int16
        ''' <summary>
        ''' Aufteilung zu Falzkennzeichen, Indizes: 0-Bi, 1-fA, 2-VG (Feldgröße von 2 auf 3 erweitert nach Rev. 1.15, 19.09.2003)
        ''' </summary>
        Private m_iPtrFalzKz As Int16() = New Int16(2) {}
        ''' <summary>
        ''' Zeiger auf eine Formel für sämtliche Dichtungen
        ''' </summary>
        ''' <remarks>
        ''' Deprecated, da ab Revision 1.26 obsolet
        ''' </remarks>
        Public Property iPtrFormel As Int16
        ''' <summary>
        ''' Verweis VBZ-Optionen
        ''' </summary>
        Public Property iVptr As Int16
        ''' <summary>
        ''' Anzahl Varianten
        ''' </summary>
        Public Property iVanz As Int16
        ''' <summary>
        ''' Typnummer
        ''' </summary>
        Public Property iTypNr As Int16
        ''' <summary>
        ''' Verweis Eckblatt
        ''' </summary>
        Public Property iPtrEgBl As Int16
        ''' <summary>
        ''' Verwendungslage
        ''' </summary>
        Public Property iVerwLage As Int16
        ''' <summary>
        ''' Farbkennzeichen 0-innen, 1-aussen
        ''' </summary>
        Public Property yFarbKz As Byte
        ''' <summary>
        ''' Farbdesign-Zuordnung
        ''' </summary>
        Public Property yFarbzuordnung As Byte
        ''' <summary>
        ''' Bauart-Projekt für Falzkennzeichen Dichtung
        ''' </summary>
        Public Property yBauArtPR As Byte
        ''' <summary>
        ''' Verwendbar für VBZ-Kennzeichen 
        ''' </summary>
        Private m_yVerw As Byte() = New Byte(12) {}
        ''' <summary>
        ''' Kennung Schlüssel
        ''' </summary>
        Private m_sKennung As New FixedString(3)

        ''' <summary>
        ''' Kurzbezeichnung
        ''' </summary>
        Private m_sKbez As String = String.Empty
        ''' <summary>
        ''' Bezeichnung
        ''' </summary>
        Private m_sBez As String = String.Empty
        ''' <summary>
        ''' Onlinetext
        ''' </summary>
        Private m_sOnline As String = String.Empty
        ''' <summary>
        ''' Skizzen-Dateiname
        ''' </summary>
        Private m_sSkizze As String = String.Empty
        ''' <summary>
        ''' Tiefenfeld
        ''' </summary>
        Private m_sTiefenfeld As String() = New String(1) {}
        ''' <summary>
        ''' Materialfeld
        ''' </summary>
        Private m_sMaterialfeld As String() = New String(1) {}

#End Region

        ''' <summary>
        ''' Standardkonstruktor der Klasse
        ''' </summary>
        Public Sub New()
            MyBase.New()

            ' Lengths come from the field declarations, where VB gives the upper bound, not the
            ' count. Single(1) holds 2 elements, Single(1, 2) holds 6, Single(3) holds 4, Int16(2)
            ' holds 3, Byte(12) holds 13 and String(1) holds 2.
            Utility.Initialize(Me.eTuerband, 0.0F)
            Utility.Initialize(Me.eTuerbandFrei, 0.0F)
            Utility.Initialize(Me.eFlgVersatz, 0.0F)
            Utility.Initialize(Me.eTechMechAbw, 0.0F)
            Utility.Initialize(Me.eAbzugAussenFG, 0.0F)
            Utility.Initialize(Me.eZugabeInnenFG, 0.0F)
            Utility.Initialize(Me.iPtrFalzKz, 0S)
            Utility.Initialize(Me.yVerw, CByte(0))
            ' A new String array holds Nothing in each slot; both string arrays are handed
            ' String.Empty here. The numeric arrays above already start at zero.
            Utility.Initialize(Me.sTiefenfeld, String.Empty)
            Utility.Initialize(Me.sMaterialfeld, String.Empty)
        End Sub

#Region " Property Accessors "

        ''' <summary>
        ''' Türband Breite, auf Meter umrechnen
        ''' </summary>
        ''' <remarks>Deprecated, da ab Revision 1.36 obsolet</remarks>
        Public Property eTuerband As Single()
            Get
                ' Returns the stored array, not a copy. Writing eTuerband(0) changes this record,
                ' and later assignments stay visible through that reference.
                Return Me.m_eTuerband
            End Get
            Set(value As Single())
                ' Only a 2-element array is accepted. Its elements are copied, so later changes to
                ' the caller's array do not reach this record.
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                If (Me.m_eTuerband.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_eTuerband, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Türband Frei Breite, auf Meter umrechnen
        ''' </summary>
        Public Property eTuerbandFrei As Single()
            Get
                Return Me.m_eTuerbandFrei
            End Get
            Set(value As Single())
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                If (Me.m_eTuerbandFrei.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_eTuerbandFrei, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Falzversatz, Y-Koordinaten, auf Meter umrechnen
        ''' </summary>
        Public Property eFlgVersatz As Single()
            Get
                Return Me.m_eFlgVersatz
            End Get
            Set(value As Single())
                ' eFlgVersatz keeps 2 elements under the same rule.
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                If (Me.m_eFlgVersatz.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_eFlgVersatz, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Techn. und mech. Profilabweichung 
        ''' (techn.,mech, max.Abweichung) (0:techn. 1:mech. 2:Max)
        ''' </summary>
        Public Property eTechMechAbw As Single(,)
            Get
                ' The getter returns the stored 2 x 3 array itself, so writing eTechMechAbw(1, 2)
                ' changes this record directly.
                Return Me.m_eTechMechAbw
            End Get
            Set(value As Single(,))
                ' Length counts every element of the 2-D array, 2 x 3 = 6, so only the total is
                ' compared. The parameter type already fixes the rank at 2. A 3 x 2 array passes
                ' too, and Array.Copy then fills in flattened row order: source element (1, 0) is
                ' flat index 2 and lands in (0, 2) here.
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                If (Me.m_eTechMechAbw.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_eTechMechAbw, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Abzug auf die ausgenutete Höhe für äußere Fries-Gitter (siehe Hstab.Erg|Innen|Aussen.Abzug)
        ''' </summary>
        Public Property eAbzugAussenFG As Single()
            Get
                Return Me.m_eAbzugAussenFG
            End Get
            Set(value As Single())
                ' Exactly 4 elements, matching Single(3) in the declaration; 3 or 5 throw
                ' ArgumentOutOfRangeException.
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                If (Me.m_eAbzugAussenFG.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_eAbzugAussenFG, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Zugabe auf die ausgenutete Höhe für innere Fries-Gitter (siehe Hstab.Erg|Innen|Aussen.Zugabe)
        ''' </summary>
        Public Property eZugabeInnenFG As Single()
            Get
                Return Me.m_eZugabeInnenFG
            End Get
            Set(value As Single())
                ' Exactly 4 elements, the same length as eAbzugAussenFG.
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                If (Me.m_eZugabeInnenFG.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_eZugabeInnenFG, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Aufteilung zu Falzkennzeichen, Indizes: 0-Bi, 1-fA, 2-VG
        ''' </summary>
        Public Property iPtrFalzKz As Int16()
            Get
                Return Me.m_iPtrFalzKz
            End Get
            Set(value As Int16())
                ' Exactly 3 elements, one for each index 0 to 2 named in the summary.
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                If (Me.m_iPtrFalzKz.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_iPtrFalzKz, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Verwendbar für VBZ-Kennzeichen 
        ''' </summary>
        Public Property yVerw As Byte()
            Get
                Return Me.m_yVerw
            End Get
            Set(value As Byte())
                ' Exactly 13 elements, from the upper bound 12 in the declaration.
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                If (Me.m_yVerw.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_yVerw, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Kennung Schlüssel
        ''' </summary>
        Public Property sKennung As Text.FixedString
            Get
                Return Me.m_sKennung
            End Get
            Set(value As Text.FixedString)
                ' The new FixedString takes its length from the current one, 3 from the
                ' declaration, so that length survives any assignment. This record gets a new
                ' instance rather than the one passed in.
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                Me.m_sKennung = New FixedString(Me.m_sKennung.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Kurzbezeichnung
        ''' </summary>
        Public Property sKbez As String
            Get
                Return Me.m_sKbez
            End Get
            Set(value As String)
                ' Nothing is refused, so sKbez always holds a string; String.Empty is allowed.
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                Me.m_sKbez = value
            End Set
        End Property

        ''' <summary>
        ''' Bezeichnung
        ''' </summary>
        Public Property sBez As String
            Get
                Return Me.m_sBez
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                Me.m_sBez = value
            End Set
        End Property

        ''' <summary>
        ''' Onlinetext
        ''' </summary>
        Public Property sOnline As String
            Get
                Return Me.m_sOnline
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                Me.m_sOnline = value
            End Set
        End Property

        ''' <summary>
        ''' Skizzen-Dateiname
        ''' </summary>
        Public Property sSkizze As String
            Get
                Return Me.m_sSkizze
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                Me.m_sSkizze = value
            End Set
        End Property

        ''' <summary>
        ''' Tiefenfeld
        ''' </summary>
        Public Property sTiefenfeld As String()
            Get
                Return Me.m_sTiefenfeld
            End Get
            Set(value As String())
                ' Only the array reference is checked. Elements are copied as they are, including
                ' any Nothing, into the existing 2-element array.
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                If (Me.m_sTiefenfeld.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_sTiefenfeld, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Materialfeld
        ''' </summary>
        Public Property sMaterialfeld As String()
            Get
                Return Me.m_sMaterialfeld
            End Get
            Set(value As String())
                ' Exactly 2 elements, copied element by element like sTiefenfeld.
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                If (Me.m_sMaterialfeld.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_sMaterialfeld, value.Length)
            End Set
        End Property

#End Region

#Region " Methods "

        ''' <summary>
        ''' The copy comes from the default constructor, so it owns arrays of the same declared
        ''' lengths. Values are written into those arrays, and no array is shared with this record.
        ''' </summary>
        Public Function Clone() As TKShauptprofil Implements ISimpleCloneable(Of TKShauptprofil).Clone
            Dim copy As New TKShauptprofil
            With copy

                .eBreite = Me.eBreite
                .eBrI = Me.eBrI
                .eBrDz = Me.eBrDz
                ' Both arrays have the same declared length, so Array.Copy needs no length check.
                ' Writing into .eTuerband skips the setter, with the same result.
                Array.Copy(Me.eTuerband, .eTuerband, Me.eTuerband.Length)
                Array.Copy(Me.eTuerbandFrei, .eTuerbandFrei, Me.eTuerbandFrei.Length)
                Array.Copy(Me.eFlgVersatz, .eFlgVersatz, Me.eFlgVersatz.Length)
                .eFlgAufdeck = Me.eFlgAufdeck
                .eDicke = Me.eDicke
                .eTechAbw = Me.eTechAbw
                .eMechAbw = Me.eMechAbw
                ' Both sides are 2 x 3, so the flattened copy keeps every index pair in place.
                Array.Copy(Me.eTechMechAbw, .eTechMechAbw, Me.eTechMechAbw.Length)
                .eKgLfm = Me.eKgLfm
                ' Deprecated fields are still carried over, so the copy matches the source in
                ' every stored value.
                .eRedGlasAb = Me.eRedGlasAb
                .eIx = Me.eIx
                .eIy = Me.eIy
                Array.Copy(Me.eAbzugAussenFG, .eAbzugAussenFG, Me.eAbzugAussenFG.Length)
                Array.Copy(Me.eZugabeInnenFG, .eZugabeInnenFG, Me.eZugabeInnenFG.Length)
                .eAbzugBldrUnten = Me.eAbzugBldrUnten
                .iZulFuellVar = Me.iZulFuellVar
                .iPtrVgTab = Me.iPtrVgTab
                .iOptiKalk = Me.iOptiKalk
                .iPtrGewKl = Me.iPtrGewKl
                .iPtrVbKzVar = Me.iPtrVbKzVar
                Array.Copy(Me.iPtrFalzKz, .iPtrFalzKz, Me.iPtrFalzKz.Length)
                .iPtrFormel = Me.iPtrFormel
                .iVptr = Me.iVptr
                .iVanz = Me.iVanz
                .iTypNr = Me.iTypNr
                .iPtrEgBl = Me.iPtrEgBl
                .iVerwLage = Me.iVerwLage
                .yFarbKz = Me.yFarbKz
                .yFarbzuordnung = Me.yFarbzuordnung
                .yBauArtPR = Me.yBauArtPR
                Array.Copy(Me.yVerw, .yVerw, Me.yVerw.Length)
                ' The setter builds a new FixedString of the copy's length from this value, so the
                ' copy never holds the same instance as this record.
                .sKennung = Me.sKennung.Clone()
                ' Strings are immutable, so sharing the same String instance with the source
                ' cannot let one record change the other.
                .sKbez = Me.sKbez
                .sBez = Me.sBez
                .sOnline = Me.sOnline
                .sSkizze = Me.sSkizze
                ' The target is the copy's own 2-element array, created by its constructor.
                Utility.Clone(Me.sTiefenfeld, .sTiefenfeld)
                Utility.Clone(Me.sMaterialfeld, .sMaterialfeld)
            End With
            Return copy
        End Function

#End Region

    End Class
End Namespace
