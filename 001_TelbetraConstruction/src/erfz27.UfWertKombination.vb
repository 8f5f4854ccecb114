' Derives a combination number for a profile list from bit weights, then filters and reorders that
' list for output. It also checks and replaces field sides, reports errors and copies arrays.
' Other routines walk linked profile records to test whether two side numbers touch, gather the
' fields belonging to an insert, and read delivery-scope bitmasks into switches.
' UfWertProfil_InitWerte fills the module array miWertUfProfil, which UfWertProfil_NrKombination
' reads, so it has to run first. The touch test runs from ALLG_AnliegendeFeldseite through the
' worklist in ALLG_AnliegendeFeldseite_Ident, which filters each candidate with
' ALLG_AnliegendeFeldseite_Ident_Ok. Every routine except the AllgClassCopy overloads saves
' csFehlerzeile, sets its own number while running and puts the old value back on its normal exit.
Imports Telbetra.Construction.Constants
Imports Telbetra.Construction.Paths
Imports Telbetra.Framework
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Types.KbExtensions
Imports Telbetra.Construction.Ausgabe
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Framework.Interop
Imports Telbetra.Construction.Elements
Imports Telbetra.Construction.Fehlerbehandlung
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Translation
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.GatewayServices
Imports Telbetra.Construction.TeileFertigung

Partial Public Module erfz27
    ' Bit 4 von BSfeldueb().hz: Blendrahmeneinleger im Feld.
    Private Const f0004 As Integer = 4

#Region "Unterprogramm für Profil bei UF-Wert"

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Farbe oder Zeile auf die "Gehört zu einer Schwelle" gesetzt ist, suchen
    ''' oder andere Fehler melden, dann GESPERRT setzen, wenn alle gleich dann ok,
    ''' Kombi Nr setzen
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Function UfWertProfil_NrKombination(ByVal piAnz As Int16,
                                               ByRef ptUfProf As UfWertErmittlungProfil(),
                                               ByRef piAnzZeile As Int16,
                                               ByRef ptUfZeile As UfWertAufrufListeZeile(),
                                               ByRef piGlasDicke As Int16()) As Int16

        Dim i As Int16
        Dim iGesperrt As Int16
        Dim iErste As Int16
        Dim iLetzte As Int16
        Dim iStep As Int16

        ' The previous marker is kept so that the caller's value is back in place when this
        ' routine returns.
        Dim iFehlerzeileAlt As Int32 = csFehlerzeile
        csFehlerzeile = 6217152

        Const icMaxLage As Int16 = 2
        ' iKombiNr(0) collects the weights of the kinds in the first Case, and iKombiNr(1) and (2)
        ' collect all other kinds by their iLage. iLage must therefore lie in 0 to 2, or the Case
        ' Else index fails.
        Dim iKombiNr() As Int16 = New Int16(icMaxLage) {}
        ' Set only on some paths of the Case 4 branch. When True, the output list is built from
        ' the last entry to the first.
        Dim bMoeglichKombi10 As Boolean '0=> Teilfertigung 10, 1=> sonstige Mögliche Kombis (Teilfertigung 1,2,3,4 etc)

        ' The minimum starts high and the maximum at 0, so the first iWas 11 entry replaces both.
        ' piGlasDicke needs indexes 0 and 1.
        piGlasDicke(0) = 32000 'Init Wert für MinMax
        piGlasDicke(1) = 0

        '-------- Für jede der NrZeilen "Was" Kombinieren
        For i = 1 To piAnz
            ' ptUfProf is read from index 1 to piAnz, so index 0 is never looked at.
            Select Case ptUfProf(i).iWas

                Case 3, 6, 8, 9, 13 '- INnenecke,Nut,aeussere, Gehäuse oben, Verlust
                    ' With the weights from UfWertProfil_InitWerte, iWas 3 and 13 add 4, iWas 6
                    ' adds 32, iWas 8 adds 64 and iWas 9 adds 16, whatever the entry's iLage.
                    iKombiNr(0) = (iKombiNr(0) Or miWertUfProfil(ptUfProf(i).iWas))

                Case 11 '-- Anschlagschiene
                    ' iWas 11 entries never reach the output list and no weight is read for them.
                    ' They only widen the range of iStdPtr stored in piGlasDicke.
                    ptUfProf(i).bGesperrt = True
                    If ptUfProf(i).iStdPtr < piGlasDicke(0) Then
                        piGlasDicke(0) = ptUfProf(i).iStdPtr
                    End If
                    If ptUfProf(i).iStdPtr > piGlasDicke(1) Then
                        piGlasDicke(1) = ptUfProf(i).iStdPtr
                    End If

                Case Else
                    ' Example: an iWas 1 entry and an iWas 5 entry, both at iLage 1, give
                    ' iKombiNr(1) = 1 Or 8 = 9.
                    iKombiNr(ptUfProf(i).iLage) = iKombiNr(ptUfProf(i).iLage) Or miWertUfProfil(ptUfProf(i).iWas)
            End Select

            '-- Doppelte Vorschiebeschiene nur einmal werten, wenn vorhanden
            If ptUfProf(i).iWas <> 11 Then '- nur Vorschiebeschiene
                ' Any earlier entry with the same iWas, iLage and iStdPtr locks this one, even if
                ' that earlier entry is locked itself. Of identical entries only the first reaches
                ' the output. Their weights were already ORed above, which leaves iKombiNr
                ' unchanged because ORing the same bit twice changes nothing.
                For iGesperrt = 1 To i - 1
                    If ptUfProf(i).iWas = ptUfProf(iGesperrt).iWas Then
                        If ptUfProf(i).iLage = ptUfProf(iGesperrt).iLage Then
                            If ptUfProf(i).iStdPtr = ptUfProf(iGesperrt).iStdPtr Then
                                ptUfProf(i).bGesperrt = True
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If

        Next

        '-------------Von Außen bei Lage
        If iKombiNr(0) > 0 Then
            ' Only exact values are matched. If iKombiNr(0) holds two or more weights, for example
            ' 4 Or 32 = 36, no Case applies and the function returns the Int16 default 0.
            Select Case iKombiNr(0)

                ' 16 is the weight that InitWerte gives iWas 9.
                Case 16
                    '--------übergang zu Bandrichtung-------------------------------
                    UfWertProfil_NrKombination = 10
                ' 32 comes from iWas 6.
                Case 32
                    '/*Schraubloch fest=U'*/
                    UfWertProfil_NrKombination = 8
                ' 64 comes from iWas 8.
                Case 64
                    '/*Schraubloch lose=V'*/
                    UfWertProfil_NrKombination = 9
                ' 4 comes from iWas 3 or 13. The result then depends on bit 1 (from iWas 1) and
                ' bit 8 (from iWas 5) in the two lage slots.
                Case 4
                    '-------- Obere und untere Brüstung Kombi  -------------
                    bMoeglichKombi10 = False
                    ' Both lage slots filled: bit 1 in lage 1 is tested first, then bit 1 in lage
                    ' 2. The result is 4 when the other slot also has bit 8, else 3. Example:
                    ' iKombiNr(1) = 2 and iKombiNr(2) = 1 set bMoeglichKombi10 and, with no bit 8
                    ' in lage 1, give 3.
                    If iKombiNr(1) > 0 AndAlso iKombiNr(2) > 0 Then
                        If (iKombiNr(1) And 1) > 0 Then
                            If (iKombiNr(2) And 8) > 0 Then
                                UfWertProfil_NrKombination = 4
                            Else
                                UfWertProfil_NrKombination = 3
                            End If
                        Else
                            If (iKombiNr(2) And 1) > 0 Then
                                bMoeglichKombi10 = True
                                If (iKombiNr(1) And 8) > 0 Then
                                    UfWertProfil_NrKombination = 4
                                Else
                                    UfWertProfil_NrKombination = 3
                                End If
                            Else
                                ' Neither slot has bit 1: bit 8 in both gives 5, in only one gives
                                ' 7, in none gives 6. Only the lage 1 variant of 7 reverses the
                                ' output order.
                                If (iKombiNr(1) And 8) > 0 AndAlso (iKombiNr(2) And 8) > 0 Then
                                    UfWertProfil_NrKombination = 5
                                Else
                                    If (iKombiNr(1) And 8) > 0 Then
                                        bMoeglichKombi10 = True
                                        UfWertProfil_NrKombination = 7
                                    Else
                                        If (iKombiNr(2) And 8) > 0 Then
                                            UfWertProfil_NrKombination = 7
                                        Else
                                            UfWertProfil_NrKombination = 6
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    Else
                        ' Only one slot filled: 2 with bit 8, else 1. Only a filled lage 1
                        ' reverses the output order. With both slots 0, nothing is assigned and
                        ' the result stays 0.
                        If iKombiNr(1) > 0 Then '-----  Obere Brüstung
                            bMoeglichKombi10 = True
                            If (iKombiNr(1) And 8) > 0 Then '-----  aeussere Obere Brüstung usw.
                                UfWertProfil_NrKombination = 2
                            Else
                                UfWertProfil_NrKombination = 1
                            End If

                        Else
                            If iKombiNr(2) > 0 Then '-----  untere Brüstung
                                If (iKombiNr(2) And 8) > 0 Then '-----  aeussere Obere Brüstung usw.
                                    UfWertProfil_NrKombination = 2
                                Else
                                    UfWertProfil_NrKombination = 1
                                End If
                            End If
                        End If
                    End If

            End Select

        Else
            'Innen Bündig , Innenecke, Aussen Bündig, Aussenecke oben, Nut, Verlust

            'aussen bevorzugt!
            If (iKombiNr(1) And 1) > 0 Then

                ' Lage 1 is tested before lage 2. With bit 1 set, bit 8 as well gives 4, a slot
                ' holding exactly 1 gives 11, and any other mix gives 3. For example, iKombiNr(1)
                ' = 3 gives 3.
                If (iKombiNr(1) And 8) > 0 Then

                    UfWertProfil_NrKombination = 4

                ElseIf iKombiNr(1) = 1 Then
                    UfWertProfil_NrKombination = 11
                Else
                    UfWertProfil_NrKombination = 3
                End If

            ElseIf (iKombiNr(2) And 1) > 0 Then
                ' Same rules for lage 2, reached only when lage 1 lacks bit 1.
                If (iKombiNr(2) And 8) > 0 Then

                    UfWertProfil_NrKombination = 4

                ElseIf iKombiNr(2) = 1 Then
                    UfWertProfil_NrKombination = 11
                Else
                    UfWertProfil_NrKombination = 3
                End If

            ElseIf (iKombiNr(1) And 8) > 0 OrElse (iKombiNr(2) And 8) > 0 Then
                ' No bit 1 in either slot: bit 8 in either gives 2, otherwise 1. The 1 also covers
                ' an empty list or a list of only iWas 11 entries.
                UfWertProfil_NrKombination = 2
            Else
                UfWertProfil_NrKombination = 1
            End If
        End If

        '-------------Ausgabe Array nur gültige, unveränderter Wert da gesperrt und Glasdicke

        piAnzZeile = 0
        ' The output list is rebuilt from scratch with indexes 0 and 1. Rows are filled from index
        ' 1, and index 0 is not written.
        ptUfZeile = New UfWertAufrufListeZeile(1) {}
        Initialize(ptUfZeile)

        ' bMoeglichKombi10 makes the loop run from piAnz down to 1, otherwise from 1 up to piAnz.
        ' Locked entries are skipped in both directions.
        If bMoeglichKombi10 Then
            iErste = piAnz
            iLetzte = 1
            iStep = -1
        Else
            iErste = 1
            iLetzte = piAnz
            iStep = 1
        End If

        For i = iErste To iLetzte Step iStep
            If False = ptUfProf(i).bGesperrt Then
                piAnzZeile = piAnzZeile + 1
                ' ReDim Preserve keeps the earlier rows and sets the upper bound to the row count.
                ' Initialize is then applied to the whole array before the new row's fields are
                ' set.
                ReDim Preserve ptUfZeile(piAnzZeile)
                Initialize(ptUfZeile)

                ' 12, 13 and 14 are written as 2, 3 and 4. These are the kinds whose weights in
                ' InitWerte equal theirs (2, 4 and 0).
                Select Case ptUfProf(i).iWas
                    Case 12
                        ptUfZeile(piAnzZeile).iWas = 2
                    Case 13
                        ptUfZeile(piAnzZeile).iWas = 3
                    Case 14
                        ptUfZeile(piAnzZeile).iWas = 4
                    Case Else
                        ptUfZeile(piAnzZeile).iWas = ptUfProf(i).iWas
                End Select
                ptUfZeile(piAnzZeile).iStdPtr = ptUfProf(i).iStdPtr
                ptUfZeile(piAnzZeile).iAufbauNr = ptUfProf(i).iAufbauNr

            End If
        Next

        ' No iWas 11 entry was seen, so the minimum sentinel is replaced by 0. The maximum is then
        ' 0 as well.
        If piGlasDicke(0) = 32000 Then
            piGlasDicke(0) = 0
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Function


    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Init der Werte für den Profilbereich  bei UF-Wert erm
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Sub UfWertProfil_InitWerte()
        Dim iFehlerzeileAlt As Int32 = csFehlerzeile
        csFehlerzeile = 6217154

        ' The weights are powers of two, shared only by kinds 2 and 12 and by kinds 3 and 13.
        ' ORing them in UfWertProfil_NrKombination therefore keeps each bit recognisable. Kinds 4,
        ' 7 and 14 weigh 0 and leave a combination unchanged. Index 11 gets no weight, and iWas 11
        ' never reads one.
        miWertUfProfil(1) = 1  '/*Innenbündig=A*/
        miWertUfProfil(2) = 2  '/*Aussenbündig=B*/
        miWertUfProfil(12) = 2  '/*Aussenbündig=B*U3*/
        miWertUfProfil(3) = 4  '/*Innenecke=C*/
        miWertUfProfil(13) = 4  '/*Innenecke=C*U3*/
        miWertUfProfil(4) = 0  '/*Mittelig=D*/
        miWertUfProfil(5) = 8  '/*AussenEcke=E*/
        miWertUfProfil(6) = 32  '/*Nut = W*/
        miWertUfProfil(7) = 0  '/*Anschlagschiene=F*/
        miWertUfProfil(14) = 0  '/*Anschlagschiene=14=> 11*/
        miWertUfProfil(8) = 64  '/*Schraubloch fest=U'*/
        miWertUfProfil(9) = 16  '/*Schraubloch lose=V'*/
        miWertUfProfil(10) = 128  '/*Verlust*/

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Ist die Feldseite gültig?
    ''' So ist es bei der Anlage des Wertes in <see cref="erfz26.ALLG_Was1_Feld" />
    ''' zu sehen.
    ''' </summary>
    ''' <param name="piErsatzSeite">Wenn bei liegenden Elementen ein Ersatzfeld
    ''' auf der anderen Seite verwendet wurde, so wird dessen Nummer zurück geliefert.</param>
    ''' -----------------------------------------------------------------------------
    Public Function UfWertProfil_GueltigeFeldseite(ByVal piIdx As Int16, ByRef piErsatzSeite As Int16) As Boolean
        Dim i As Int16
        Dim iSeite1 As Int16

        Dim iFehlerzeileAlt As Int32 = csFehlerzeile
        csFehlerzeile = 6217156

        ' Defaults: the side is not valid and there is no substitute.
        UfWertProfil_GueltigeFeldseite = False
        piErsatzSeite = 0

        ' Mask 6 tests the bits worth 2 and 4 of Asc_C(kz). With neither set, the side itself is
        ' valid and piErsatzSeite stays 0.
        If (Asc_C(BS1felds(piIdx).kz) And 6) = 0 Then 'Prüfung wenn welche gültig dann bei erf suchen
            'Status keine Wand, kein Pfosten
            'oder darüber gelegt oder schon belegt
            UfWertProfil_GueltigeFeldseite = True
        Else
            ' Otherwise the neighbours from Vorgaengerflg and Nachfolgerflg, each called with 4,
            ' are tried. A neighbour qualifies when its typ followed by kurs equals that of piIdx.
            ' The predecessor is checked first, so it wins when both match.
            iSeite1 = Vorgaengerflg(piIdx, 4, BS1felds)
            i = Nachfolgerflg(piIdx, 4, BS1felds, False)
            If (BS1felds(iSeite1).typ & BS1felds(iSeite1).kurs) = (BS1felds(piIdx).typ & BS1felds(piIdx).kurs) Then
                piErsatzSeite = iSeite1
                UfWertProfil_GueltigeFeldseite = True
            Else
                If (BS1felds(i).typ & BS1felds(i).kurs) = (BS1felds(piIdx).typ & BS1felds(piIdx).kurs) Then
                    piErsatzSeite = i
                    UfWertProfil_GueltigeFeldseite = True
                End If
            End If

        End If

        csFehlerzeile = iFehlerzeileAlt
    End Function


    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' #10412
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Sub UfWertProfil_ErsatzseiteSetzen(ByVal piIdx As Int16, ByRef ptIdxAnlf As IndexAnliegendeFelderErf, ByRef ptAnlf As AnliegendeFelderErf)
        Dim iFehlerzeileAlt As Int32 = csFehlerzeile
        csFehlerzeile = 6217158

        ' Points the adjacent-field record at side piIdx and takes that side's outer coordinates
        ' through Clone.
        ptAnlf.iFeldSeite = piIdx
        ptAnlf.tKoord = BS1felds(piIdx).aussen.Clone

        ' For iSortLage 64 or 128, start and end points are exchanged, which reverses the
        ' direction of tKoord. Any other value keeps the side's own direction.
        Select Case ptIdxAnlf.iSortLage
            Case 64, 128  'Schraubloch
                '-------- Koordinate ändern bei Schraublochwert ----------'
                Swap(ptAnlf.tKoord.ax, ptAnlf.tKoord.ex)
                Swap(ptAnlf.tKoord.ay, ptAnlf.tKoord.ey)
        End Select

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Builds one message from the text for piKombiNr and a text chosen by piWas, joined by " / ".
    ''' It hands the message to ALLG_FEHL_aufnehmen and then calls ALLG_FEHL_auswerten.
    ''' </summary>
    Public Sub UfWertProfil_FehlerAusgeben(ByVal piKombiNr As Int16, ByVal piWas As Int16)
        Dim iFehlerzeileAlt As Int32 = csFehlerzeile
        csFehlerzeile = 6217160

        Dim s As String = String.Empty
        Dim sText As String = String.Empty

        ' gsUfWertFehlerTexte needs entries at index piKombiNr and at every index used below.
        s = gsUfWertFehlerTexte(piKombiNr) & " / "
        ' Codes above 2000 are tested first, so they are not taken for the 1000 range. The
        ' remainder is appended as a number: 2005 gives text 17, " / " and 5, and 1500 gives text
        ' 16, " / " and 500.
        If piWas > 2000 Then
            sText = gsUfWertFehlerTexte(17) & " / " & (piWas - 2000).ToString
        ElseIf piWas > 1000 Then
            sText = gsUfWertFehlerTexte(16) & " / " & (piWas - 1000).ToString
        Else
            ' Up to 1000, only 16, 32, 64 and 128 have a text. Any other code leaves sText empty,
            ' so the message ends with the separator.
            Select Case piWas
                Case 32 '/*Schraubloch fest=U'*/
                    sText = gsUfWertFehlerTexte(12)
                Case 128  '/*Verlust*/
                    sText = gsUfWertFehlerTexte(13)
                Case 16  '/*Schraubloch lose=V'*/
                    sText = gsUfWertFehlerTexte(14)
                Case 64
                    sText = gsUfWertFehlerTexte(15)
            End Select
        End If

        s += sText
        ALLG_FEHL_aufnehmen(2, 550, 0, s, 8055, False)
        ALLG_FEHL_auswerten(0)
        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Kopieren eines Bool-1erArray
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Function AllgClassCopy(ByVal Data As Boolean()) As Boolean()
        ' Sizing the return variable to Length - 1 gives an empty array for empty input, and the
        ' loop then does nothing. Data must not be Nothing, because Length is read without a
        ' check.
        ReDim AllgClassCopy(Data.Length - 1)
        ' aKopie refers to the same array as the return variable, so filling aKopie fills the
        ' result.
        Dim aKopie = AllgClassCopy
        For i As Integer = 0 To Data.Length - 1
            aKopie(i) = Data(i)
        Next
    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Kopieren eines Int16-1erArray
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Function AllgClassCopy(ByVal Data As Short()) As Short()
        ' Same scheme as the Boolean overload: a new array of equal length with each value copied,
        ' so the result does not share the caller's array.
        ReDim AllgClassCopy(Data.Length - 1)
        Dim aKopie = AllgClassCopy
        For i As Integer = 0 To Data.Length - 1
            aKopie(i) = Data(i)
        Next
    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Kopieren eines Int32-1erArray
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Function AllgClassCopy(ByVal Data As Integer()) As Integer()
        ' Same scheme for Integer values.
        ReDim AllgClassCopy(Data.Length - 1)
        Dim aKopie = AllgClassCopy
        For i As Integer = 0 To Data.Length - 1
            aKopie(i) = Data(i)
        Next
    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Kopieren eines Single-1erArray
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Function AllgClassCopy(ByVal Data As Single()) As Single()
        ' Same scheme for Single values.
        ReDim AllgClassCopy(Data.Length - 1)
        Dim aKopie = AllgClassCopy
        For i As Integer = 0 To Data.Length - 1
            aKopie(i) = Data(i)
        Next
    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Kopieren eines String-1erArray
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Function AllgClassCopy(ByVal Data As String()) As String()
        Try

            ' Nothing in gives Nothing out. Any exception while copying also yields Nothing rather
            ' than a partly filled array.
            If Data Is Nothing Then
                AllgClassCopy = Nothing
            Else
                ReDim AllgClassCopy(Data.Length - 1)
                Dim aKopie = AllgClassCopy
                For i As Integer = 0 To Data.Length - 1
                    aKopie(i) = Data(i)
                Next
            End If
        Catch ex As Exception
            AllgClassCopy = Nothing
        End Try
    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Kopieren eines ClassCloneable-1erArray
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Function AllgClassCopy(Of T As ISimpleCloneable(Of T))(ByVal Data As T()) As T()
        Try
            If Data Is Nothing Then
                AllgClassCopy = Nothing
            Else
                ReDim AllgClassCopy(Data.Length - 1)
                Dim aKopie = AllgClassCopy
                For i As Integer = 0 To Data.Length - 1
                    ' Each element is copied through its own Clone. A Nothing element raises an
                    ' exception, and the Catch turns that into Nothing for the whole result.
                    aKopie(i) = Data(i).Clone
                Next
            End If
        Catch ex As Exception
            AllgClassCopy = Nothing
        End Try
    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Kopieren eines ClassCloneable-2erArray
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Function AllgClassCopy(Of T As ISimpleCloneable(Of T))(ByVal Data As T(,)) As T(,)
        Try
            If Data Is Nothing Then
                AllgClassCopy = Nothing
            Else
                ' Both upper bounds are taken over, and the nested loops from 0 visit every cell.
                ' A Nothing cell makes the whole result Nothing, as in the one-dimensional
                ' overload.
                ReDim AllgClassCopy(Data.GetUpperBound(0), Data.GetUpperBound(1))
                Dim aKopie = AllgClassCopy
                For i As Integer = 0 To Data.GetUpperBound(0)
                    For j As Integer = 0 To Data.GetUpperBound(1)
                        aKopie(i, j) = Data(i, j).Clone
                    Next
                Next
            End If
        Catch ex As Exception
            AllgClassCopy = Nothing
        End Try
    End Function

#End Region 'Unterprogramm für Profil bei UF-Wert


    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' War die 2 Feldnummer anliegend und auf gleicher Seite?
    ''' 18.10.06
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Function ALLG_AnliegendeFeldseite(ByVal piVglZwNr As Int16, _
                                            ByVal piZwNr As Int32, _
                                            ByVal psKurs As String, _
                                            ByRef ptKoord As echtkoord) As Boolean

        Dim i As Int16
        Dim iIdx As Int16
        Dim iAnz As Int16
        Dim iPfNr(1) As Int16

        Dim iFehlerzeileAlt As Int32 = csFehlerzeile
        csFehlerzeile = 6217164

        ALLG_AnliegendeFeldseite = False

        ' Above 1000 the value minus 1000 is used as an index. The linked indexes are collected,
        ' and piVglZwNr matches when it equals 1000 plus any of them, piIdx itself included.
        ' Example: piZwNr 1003 and piVglZwNr 1007 give True only if 7 is reached from 3.
        If piZwNr > 1000 Then
            iIdx = piZwNr - 1000
            Call ALLG_AnliegendeFeldseite_Ident(psKurs, iIdx, iAnz, iPfNr, ptKoord)
            For i = 1 To iAnz
                If piVglZwNr = (1000 + iPfNr(i)) Then
                    ALLG_AnliegendeFeldseite = True
                    Exit For
                End If
            Next
        Else
            ' Values up to 1000 must match exactly, and ptKoord plays no part.
            If piVglZwNr = piZwNr Then
                ALLG_AnliegendeFeldseite = True
            End If
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Sub des angrenzenden Feldes wird aufgerufen
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Sub ALLG_AnliegendeFeldseite_Ident(ByVal psKurs As String, _
                                                ByVal piIdx As Int16, _
                                                ByRef piAnz As Int16, _
                                                ByRef piPfNr() As Int16, _
                                                ByRef ptKoord As echtkoord)

        Dim iFehlerzeileAlt As Int32 = csFehlerzeile
        csFehlerzeile = 6217166

        Dim i As Int16, j As Int16
        Dim sLageDurchLR(2) As String

        Initialize(sLageDurchLR, String.Empty)

        ' The iLageDurchLR of a link picks one of these strings. The link is followed only when
        ' InStr finds psKurs in it.
        sLageDurchLR(1) = "5670"     '//links startpunkt Aussenseite 1 = Innenseite
        sLageDurchLR(2) = "1234"     '//rechts startpunkt Innenseite 2 = Aussenseite

        ' The list starts with piIdx at index 1, so piPfNr must allow index 1.
        piAnz = 1
        piPfNr(1) = piIdx

        i = 1
        ' Worklist traversal: each listed index is scanned against every link. Indexes added by
        ' MBPF_Richtung_SonderAnpassung_Ident_Hinzu raise piAnz, and the Loop While test then
        ' scans them in turn, so indexes several links away are reached.
        Do
            For j = 1 To BSiz.idps  'ARRAY	  Ident Punkte 10}2r
                ' A link is followed from pnr1 to pnr2 or, when pnr1 does not match, from pnr2 to
                ' pnr1. The far index must also pass the coordinate test against ptKoord.
                If BSidps(j).pnr1 = piPfNr(i) Then
                    '--------------- angrenzende Feldseite suchen links 
                    If InStr(sLageDurchLR(BSidps(j).iLageDurchLR), psKurs) > 0 Then
                        If ALLG_AnliegendeFeldseite_Ident_Ok(BSidps(j).pnr2, ptKoord) Then
                            MBPF_Richtung_SonderAnpassung_Ident_Hinzu(BSidps(j).pnr2, piAnz, piPfNr)
                        End If
                    End If
                Else
                    '--------------------- Anliegende Wand Feldseite suchen rechts 
                    If BSidps(j).pnr2 = piPfNr(i) Then
                        If InStr(sLageDurchLR(BSidps(j).iLageDurchLR), psKurs) > 0 Then
                            If ALLG_AnliegendeFeldseite_Ident_Ok(BSidps(j).pnr1, ptKoord) Then
                                MBPF_Richtung_SonderAnpassung_Ident_Hinzu(BSidps(j).pnr1, piAnz, piPfNr)
                            End If
                        End If
                    End If
                End If
            Next j
            i = i + 1
        Loop While i <= piAnz

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Ist die identifizierte Seite mit der Aufgerufenen Seite koordinativ identisch?
    ''' 18.10.06
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Function ALLG_AnliegendeFeldseite_Ident_Ok(ByVal piIdx As Int16, ByRef ptKoord As echtkoord) As Boolean
        Dim iFehlerzeileAlt As Int32 = csFehlerzeile
        csFehlerzeile = 6217172

        Dim bOk As Boolean = False
        Dim fXM As Single
        Dim fYM As Single

        ' Midpoint of ptKoord; for example, ax 0 and ex 100 give 50.
        fXM = (ptKoord.ax + ptKoord.ex) / 2
        fYM = (ptKoord.ay + ptKoord.ey) / 2

        ' First pass: the start, end and midpoint of ptKoord are tested in turn against the
        ' segment of profile piIdx, and the first hit ends the chain.
        If PunktinStrecke(BS1prs(piIdx).koord.ax, BS1prs(piIdx).koord.ay, BS1prs(piIdx).koord.ex, BS1prs(piIdx).koord.ey, _
                                ptKoord.ax, ptKoord.ay, False, 0, False) Then
            bOk = True
        ElseIf PunktinStrecke(BS1prs(piIdx).koord.ax, BS1prs(piIdx).koord.ay, BS1prs(piIdx).koord.ex, BS1prs(piIdx).koord.ey, _
                             ptKoord.ex, ptKoord.ey, False, 0, False) Then
            bOk = True
        ElseIf PunktinStrecke(BS1prs(piIdx).koord.ax, BS1prs(piIdx).koord.ay, BS1prs(piIdx).koord.ex, BS1prs(piIdx).koord.ey, _
                             fXM, fYM, False, 0, False) Then
            bOk = True
        End If

        ' Second pass, run only when the first found nothing: the profile's own start, end and
        ' midpoint are tested against ptKoord, so the overlap is checked in both directions.
        If Not bOk Then
            fXM = (BS1prs(piIdx).koord.ax + BS1prs(piIdx).koord.ex) / 2
            fYM = (BS1prs(piIdx).koord.ay + BS1prs(piIdx).koord.ey) / 2

            If PunktinStrecke(ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, _
                      BS1prs(piIdx).koord.ax, BS1prs(piIdx).koord.ay, False, 0, False) Then
                bOk = True
            ElseIf PunktinStrecke(ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, _
                                 BS1prs(piIdx).koord.ex, BS1prs(piIdx).koord.ey, False, 0, False) Then
                bOk = True
            ElseIf PunktinStrecke(ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, _
                                 fXM, fYM, False, 0, False) Then
                bOk = True
            End If
        End If

        csFehlerzeile = iFehlerzeileAlt
        Return bOk
    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' ITO 1471
    ''' </summary>
    ''' <param name="piIdx">Index des Feldes mit BS0</param>
    ''' <param name="piAnz">Anzahl Felder die Aktiv sind oder bearbeitet wurden.</param>
    ''' <param name="piFeldNr">Array mit den Feldnummern der Aktiven Felder bzw. Feldindex der Bearbeiteten Felder.</param>
    ''' <param name="BS0einl">alle Einleger des aktuellen Durchlauf (optional)</param>
    ''' -----------------------------------------------------------------------------
    Public Function ALLG_EINL_Aktiv_FeldOk(ByVal piIdx As Int16, ByVal piAnz As Int16, ByRef piFeldNr() As Int16, ByRef BS0einl() As Teinleger) As Boolean

        Dim i As Int16 'unspez. Zählvariable 
        Dim j As Int16
        Dim iAnz As Int16

        Dim iAktiveFeldNr(1) As Int16 'Aktives Feld des Einlegers

        Dim iFehlerzeileAlt As Int32 = csFehlerzeile
        csFehlerzeile = 6217168

        ALLG_EINL_Aktiv_FeldOk = False
        iAnz = 0

        ' With bBearbeitenBldEinleger set, the active fields come from ALLG_EINL_Aktiv_Felder,
        ' which can enlarge iAktiveFeldNr through ReDim Preserve. Otherwise only the field given
        ' by the insert's ebene and rang counts.
        If gtSchalter.bBearbeitenBldEinleger Then
            Call ALLG_EINL_Aktiv_Felder(0, piIdx, iAnz, iAktiveFeldNr, BS0einl)
        Else
            iAnz = 1
            iAktiveFeldNr(1) = ALLG_FeldAusEbeneRang(BS0einl(piIdx).ebene, BS0einl(piIdx).rang)
        End If

        '--------------- Gibt es Übereinstimmung mit den aktiven Feldern
        For i = 1 To piAnz
            ' Any equal pair between piFeldNr(1 to piAnz) and the active fields gives True. piAnz
            ' = 0 gives False.
            For j = 1 To iAnz
                If iAktiveFeldNr(j) = piFeldNr(i) Then
                    ALLG_EINL_Aktiv_FeldOk = True
                    ' The marker is restored here because Exit Function skips the restore at the
                    ' end.
                    csFehlerzeile = iFehlerzeileAlt
                    Exit Function
                End If
            Next j
        Next i

        csFehlerzeile = iFehlerzeileAlt
    End Function
    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' ITO 1471
    ''' </summary>
    ''' <param name="piSuchFeld">Feld BS0 vom Sel_Feld - nur für Idx = 0 wichtig</param>
    ''' <param name="piIdx">Indx des Einlegers BS0 - wenn 0 dann suche Aktive Felder zu piSuchFeld. Falls Rahmen, dann alle Felder still</param>
    ''' <param name="piAnz">Anzahl Felder die Aktiv sind oder bearbeitet wurden.</param>
    ''' <param name="piFeldNr">Array mit den Feldnummern der Aktiven Felder bzw. Feldindex der Bearbeiteten Felder.</param>
    ''' <param name="BS0einl">alle Einleger des aktuellen Durchlauf (optional)</param>
    ''' -----------------------------------------------------------------------------
    Public Sub ALLG_EINL_Aktiv_Felder(ByVal piSuchFeld As Int16, ByVal piIdx As Int16, _
                                        ByRef piAnz As Int16, ByRef piFeldNr() As Int16, ByRef BS0einl() As Teinleger)

        Dim iFehlerzeileAlt As Int32 = csFehlerzeile
        csFehlerzeile = 6217170

        Dim X As Int16 'unspez. Zählvariable 

        Dim iFeldNr As Int16
        Dim iEbene As Int16
        Dim iRang As Int16
        Dim iEbeneBis As Int16
        Dim iRangBis As Int16
        Dim bKopfleiste As Boolean

        ' Three cases: piIdx 0 uses piSuchFeld directly, an insert with bit 2 of iChange spans a
        ' range of fields, and any other insert uses its own ebene and rang.
        bKopfleiste = False
        If piIdx = 0 Then
            iFeldNr = piSuchFeld
        Else
            If (BS0einl(piIdx).iChange And 2) > 0 Then
                bKopfleiste = True
            Else
                iFeldNr = ALLG_FeldAusEbeneRang(BS0einl(piIdx).ebene, BS0einl(piIdx).rang)
            End If
        End If


        If bKopfleiste Then
            'Feldnummern für aktuelle Einleger
            piAnz = 0

            ' Ebene and rang are compared as codes from Asc_C and turned back with Chr for
            ' ALLG_FeldAusEbeneRang.
            iEbene = Asc_C(BS0einl(piIdx).ebene)
            iRang = Asc_C(BS0einl(piIdx).rang)

            iEbeneBis = Asc_C(BS0einl(piIdx).sEbeneBis)
            iRangBis = Asc_C(BS0einl(piIdx).sRangBis)

            ' Same ebene: every rang from start to end adds one field, with the bounds swapped if
            ' given backwards. For example, rang C down to A yields A, B and C. Each ReDim
            ' Preserve keeps the upper bound equal to piAnz.
            If iEbene = iEbeneBis Then
                If iRangBis < iRang Then
                    Swap(iRang, iRangBis)
                End If
                For X = iRang To iRangBis
                    piAnz = piAnz + 1
                    ReDim Preserve piFeldNr(piAnz)
                    piFeldNr(piAnz) = ALLG_FeldAusEbeneRang(Chr(iEbene), Chr(X))
                Next
            Else
                ' Different ebene: every ebene in the range adds one field at the start rang, and
                ' sRangBis is not read in this branch.
                If iEbeneBis < iEbene Then
                    Swap(iEbene, iEbeneBis)
                End If
                For X = iEbene To iEbeneBis
                    piAnz = piAnz + 1
                    ReDim Preserve piFeldNr(piAnz)
                    piFeldNr(piAnz) = ALLG_FeldAusEbeneRang(Chr(X), Chr(iRang))
                Next
            End If
        Else
            ' A single field goes to index 1, so the caller's array needs an upper bound of at
            ' least 1.
            piAnz = 1
            piFeldNr(1) = iFeldNr
            'ME-Teilfertigung Alle Felder mit Einlegern Bearbeiten ---------'
            If gtSchalter.bBearbeitenBldEinleger AndAlso (Asc_C(BSfeldueb(piFeldNr(1)).hz) And f0004) > 0 Then
                'das Kopfteil ist bei Teilfertigung der Haupteinleger im BS0 = 1
                'wobei die Ergänzungseinleger danach folgen. Alle sind gleich
                X = piFeldNr(1)
                ' fflg(1) is followed back to the first field of the chain, then fflg(2) forward,
                ' adding each field. A code of 0 ends either walk. Example: 5 leads back to 3,
                ' then forward to 5 and 8, giving 3, 5, 8.
                While Asc_C(BSfeldueb(X).fflg(1)) > 0
                    X = Asc_C(BSfeldueb(X).fflg(1))
                End While
                piFeldNr(1) = X
                While Asc_C(BSfeldueb(X).fflg(2)) > 0
                    X = Asc_C(BSfeldueb(X).fflg(2))
                    piAnz = piAnz + 1
                    ReDim Preserve piFeldNr(piAnz)
                    piFeldNr(piAnz) = X
                End While
            End If
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Setzen eines Schalters entsprechend seiner Vorgabe bei Teilfertigung, bei der 
    ''' Vorgabe mehrerer Ebene und Rang Angaben, werden alle Fälle abgedeckt.
    ''' </summary>
    ''' <param name="piDurchlauf">Vorgaben für aktuellen Durchlauf</param>
    ''' <param name="piWas">1=Fibelprüfung, 2 Profilaufr, 4 Glasaufr, 8 Beschlagaufr</param>
    ''' <param name="piArt">Aktuelle Art der zu setzenden Boolsche Funktion. Bei Profil 1 = Grunddaten</param>
    ''' <param name="piId">Besitzt die Art mehrere unterteilungen wie Rahmen 1, 2, 3 usw, hier wird die 
    ''' Id übergeben, bei nur eine Möglichkleit wie Position, dann 0 übergeben</param>
    ''' <param name="piProfil">Wird gesetzt, wenn der Aufruf von <see cref="erfz26.ALLG_Was1_Profil" /> 
    ''' durchgeführt werden darf.</param>
    ''' <param name="piGlas">Wird gesetzt, wenn der Aufruf von <see cref="erfz26.ALLG_Was1_Glas" /> 
    ''' durchgeführt werden darf.</param>
    ''' <param name="piBeschlag">Wird gesetzt, wenn der Aufruf von <see cref="erfz26.ALLG_Was1_Beschlag" /> 
    ''' durchgeführt werden darf.</param>
    ''' -----------------------------------------------------------------------------
    Public Sub ALLG_Teilfertigung_Setzen(ByVal piDurchlauf As Int16, ByVal piWas As Int16, _
                                        ByVal piArt As Int16, ByVal piId As Int16, _
                                        Optional ByRef piProfil As Int16 = 0, _
                                        Optional ByRef piGlas As Int16 = 0, _
                                        Optional ByRef piBeschlag As Int16 = 0, _
                                        Optional ByRef piFibFeld As Int16 = 0)


        Dim lngCopyBS1zwzt As Int16

        Dim iFehlerzeileAlt As Int32 = csFehlerzeile
        csFehlerzeile = 6217174

        ' The outputs are cleared first, so a mask without a given bit leaves that switch at 0.
        piProfil = 0
        piGlas = 0
        piBeschlag = 0
        piFibFeld = 0

        ' Durchlauf 1 reads BS1z and BS1ohneAV; any other value reads the BS2 pair.
        If piDurchlauf = 1 Then
            lngCopyBS1zwzt = ALLG_Teilfertigung_Setzen_HoleWert(piWas, piArt, piId, BS1z, BS1ohneAV)
        Else
            lngCopyBS1zwzt = ALLG_Teilfertigung_Setzen_HoleWert(piWas, piArt, piId, BS2z, BS2ohneAV)
        End If

        ' Bit 2 sets piProfil, bit 4 sets piGlas, bit 8 sets piBeschlag and bit 1 sets piFibFeld,
        ' each to 1.
        If (lngCopyBS1zwzt And 2) > 0 Then
            piProfil = 1
        End If
        If (lngCopyBS1zwzt And 4) > 0 Then
            piGlas = 1
        End If
        If (lngCopyBS1zwzt And 8) > 0 Then
            piBeschlag = 1
        End If
        If (lngCopyBS1zwzt And 1) > 0 Then
            piFibFeld = 1
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Sub


    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Holt den Wert bei Vorgabe mehrerer Ebenen und Rang im Lieferumfang
    ''' </summary>
    ''' <param name="piWas">Vorgaben für aktuellen Durchlauf (Geometrie, Profil, Glas usw.)</param>
    ''' <param name="piArt">Aktuelle Art der zu setzenden Boolsche Funktion. Bei Profil 1 = Grunddaten</param>
    ''' <param name="piId">Besitzt die Art mehrere unterteilungen wie Rahmen 1, 2, 3 usw, hier wird die 
    ''' Id übergeben, bei nur eine Möglichkleit wie Position, dann 0 übergeben</param>
    ''' <param name="BS0z">Zähler des Durchlaufes</param>
    ''' <param name="BS0OhneAV">Lieferumfangdefinition des Durchlaufes</param>
    ''' -----------------------------------------------------------------------------
    Public Function ALLG_Teilfertigung_Setzen_HoleWert(ByVal piWas As Int16, _
                                                    ByVal piArt As Int16, _
                                                    ByVal piId As Int16, _
                                                    ByRef BS0z As Tzaehler, _
                                                    ByRef BS0OhneAV() As TohneAV) As Int16

        Dim iFehlerzeileAlt As Int32 = csFehlerzeile
        csFehlerzeile = 6217176

        Dim X As Int16 'unspez. Zählvariable 
        Dim iWert As Int16

        iWert = 0
        ' Entries 1 to iOhneAV are scanned. An entry counts when iArt and iId match and its iWas
        ' shares a bit with piWas. The entry's whole iWas is ORed in, including bits outside
        ' piWas.
        For X = 1 To BS0z.iOhneAV
            If BS0OhneAV(X).iArt = piArt Then
                If BS0OhneAV(X).iId = piId Then
                    If (BS0OhneAV(X).iWas And piWas) > 0 Then
                        iWert = iWert Or BS0OhneAV(X).iWas
                        ' The scan stops once the collected bits equal piWas exactly. For example,
                        ' piWas 6 with entries 2 and 4 stops after the second. With no entry
                        ' matching, the result is 0.
                        If iWert = piWas Then
                            Exit For
                        End If
                    End If
                End If
            End If
        Next

        ALLG_Teilfertigung_Setzen_HoleWert = iWert

        csFehlerzeile = iFehlerzeileAlt
    End Function

End Module
