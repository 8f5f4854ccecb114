Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports erfz25

Partial Public Module erf110n

#Region "Public Sub/Function"
    '--------------------------------------------------------------------------------
    ' STDK_Ausfuehrung_IdxAusf
    '--------------------------------------------------------------------------------
    Public Function STDK_Ausfuehrung_IdxAusf( _
                ByRef psProfil As String, _
                ByRef piAusfNr As Short, _
                ByRef piPtrProfil As Short) _
                           As Short

        Dim iPtrAusf As Short
        Dim iPtrAktProfil As Short
        Dim iPtr As Short

        Dim lFehlerzeileZwischen As Integer
        ' Each function here saves csFehlerzeile, sets its own code, and must restore the saved
        ' value on every exit path, including early exits.
        lFehlerzeileZwischen = csFehlerzeile
        csFehlerzeile = 6023008

        ' ausfuehrung hinzu,  Gruppe init. Ein Profil kann mehrere Ausfuehrungen haben.
        ' Jede Ausfuehrung zeigt auf sich selbst, den ersten Eintrag setzt Profil
        ' Ist Ausfuehrung bei 2. Aufbau gefunden, wird Ptr. Neu gesetzt.

        ' Bei Aufruf von der Dll der Einzelausgabe wurden oft mehrere Ausfuehrungen mit gleichen Daten aufgebaut.
        ' Dies wurde so geändert.

        For iPtr = 1 To SSKz.iAktAusfProf
            ' Only the first entry with this profile name counts. piPtrProfil is set from it as an
            ' out value, and iPtrAusf becomes the head of that profile's variant chain, or 0 when
            ' it has none.
            If SSKaktausfprof(iPtr).sProfil = psProfil Then
                piPtrProfil = SSKaktausfprof(iPtr).iPtrProf
                '----------------------------------------------------------------------------------------------------------
                '15.08.01 Service 6023 ruft Service 6021 auf. Wenn Ausfuehrung schon aufgebaut war; ging dies nicht..
                '----------------------------------------------------------------------------------------------------------
                'Wenn schon Ausfuehrungsangaben da waren, wurde die neue dran
                'gehaengt und das Flag geaendert. Jetzt wird neu aufgebaut. (alter Zugriff war immer auf die Erste)
                '
                Select Case SSKaktausfprof(iPtr).sProfArt
                    Case "H" : iPtrAusf = SSKhpv(piPtrProfil).iPtrAusf
                    Case "G" : iPtrAusf = SSKgll(piPtrProfil).iPtrAusf
                    Case "D" : iPtrAusf = SSKdi(piPtrProfil).iPtrAusf
                    Case "V" : iPtrAusf = SSKvs(piPtrProfil).iPtrAusf
                    Case "Z" : iPtrAusf = SSKzp(piPtrProfil).iPtrAusf
                    Case "R" : iPtrAusf = SSArollprof(piPtrProfil).iPtrAusf
                    Case Else
                End Select
                Exit For
            End If
        Next

        ' geht noch lineare Liste der Profilausfuehrungen durch.
        ' letzten Eintrag finden und Ptr. setzen

        iPtrAktProfil = iPtrAusf
        ' The variants form a singly linked list in SSKausf through iPtrAusf, ended by 0. This
        ' walks to the tail. For example, head 3 -> 7 -> 0 gives tail 7, and the new entry is
        ' linked from 7.
        If iPtrAktProfil > 0 Then
            Do
                If SSKausf(iPtrAktProfil).iPtrAusf = 0 Then Exit Do
                iPtrAktProfil = SSKausf(iPtrAktProfil).iPtrAusf
            Loop
        End If

        ' The new variant always takes the next free index, which is also the return value.
        SSKz.iAusf += 1
        ReDim Preserve SSKausf(SSKz.iAusf)
        Utility.Initialize(SSKausf)

        ' An empty chain gets the new index as its head in the profile list of the matching kind.
        ' Otherwise the old tail points to it, so variants stay in insertion order.
        If iPtrAusf = 0 Then
            Select Case SSKaktausfprof(iPtr).sProfArt
                Case "H" : SSKhpv(piPtrProfil).iPtrAusf = SSKz.iAusf
                Case "G" : SSKgll(piPtrProfil).iPtrAusf = SSKz.iAusf
                Case "D" : SSKdi(piPtrProfil).iPtrAusf = SSKz.iAusf
                Case "V" : SSKvs(piPtrProfil).iPtrAusf = SSKz.iAusf
                Case "Z" : SSKzp(piPtrProfil).iPtrAusf = SSKz.iAusf
                Case "R" : SSArollprof(piPtrProfil).iPtrAusf = SSKz.iAusf
                Case Else
            End Select
        ElseIf iPtrAktProfil > 0 Then
            SSKausf(iPtrAktProfil).iPtrAusf = SSKz.iAusf
        End If

        STDK_Ausfuehrung_IdxAusf = SSKz.iAusf

        csFehlerzeile = lFehlerzeileZwischen
    End Function

    '--------------------------------------------------------------------------------
    ' STDK_Auswahl_Zusatzprofil
    '--------------------------------------------------------------------------------
    Public Function STDK_AuswahlZusatzprofil( _
                ByVal psProfArt As FixedString, _
                ByRef psProfil As String, _
                ByRef psBez As String, _
                Optional ByRef pbZusDaten As Boolean = False, _
                Optional ByRef peMechAbw As Single = 0, _
                Optional ByRef peTechAbw As Single = 0, _
                Optional ByRef peKgLfm As Single = 0, _
                Optional ByRef piTanz As Short = 0, _
                Optional ByRef piTptr As Short = 0, _
                Optional ByVal psProfvariante As String = "") _
                         As Short

        ' Forwards to the String overload with the kind as text, so both overloads behave alike.
        Return STDK_AuswahlZusatzprofil(psProfArt.ToString(), _
                                        psProfil, psBez, pbZusDaten, peMechAbw, peTechAbw, peKgLfm, piTanz, piTptr, _
                                        psProfvariante)
    End Function


    Public Function STDK_AuswahlZusatzprofil( _
                ByVal psProfArt As String, _
                ByRef psProfil As String, _
                ByRef psBez As String, _
                Optional ByRef pbZusDaten As Boolean = False, _
                Optional ByRef peMechAbw As Single = 0, _
                Optional ByRef peTechAbw As Single = 0, _
                Optional ByRef peKgLfm As Single = 0, _
                Optional ByRef piTanz As Short = 0, _
                Optional ByRef piTptr As Short = 0, _
                Optional ByVal psProfvariante As String = "") _
                         As Short


        Dim iPtrProfil As Short
        Dim sProfilLocal As String

        Dim lFehlerzeileZwischen As Integer
        lFehlerzeileZwischen = csFehlerzeile
        csFehlerzeile = 6023010
        ' Mit Eingabemputting, zusaetzl. 2 Iterates koennen ablaufen. - Leerzeichen streichen.

        sProfilLocal = Trim(psProfil)

        'Jeder zulaessige Profil_Typ wird untersucht.
        ' 1) laufen alle Profil_Typen durch (SELECT_CASE)
        ' 2a) setzen pipTrprof Ptr.

        'Fall Hauptprofil
        Select Case psProfArt
            ' The lookup uses the trimmed copy, and psProfil itself is not changed. Only the main
            ' profile kind passes psProfvariante on.
            Case "H" 'Fall Hauptprofil
                ' Aufruf STD_HP_ZU_AUF_HP --> pro Profilaufruf kann nur eine Variante untersucht werden.
                ' 1. Laeuft Hauptprofil durch, schreibt Satz in Arbeitsdatei wenn erforderlich und holt alle
                '    notwendigen Daten vom Formelprogramm.
                ' 2. Wird jede Variante, die Angabe vom, bis, von, bis_ABW hat, erneut untersucht.
                '    Je nach Ergebnis wird der Satz aus Arbeitsdatei in die HP-verw. Var. uebertragen.
                '    (passendes Hauptprofil raussuchen!!)
                iPtrProfil = STDK_Hauptprofil(sProfilLocal, True, psProfvariante)

                ' When nothing is found, psBez and the optional outputs keep the caller's values
                ' and 0 is returned.
                If iPtrProfil > 0 Then
                    ' Uebergeben nur Bezeichnung. Alle anderen Parameter koennen in Programm per Variante
                    ' "AG" wird nur weggeprueft. Die Variante wird aber nicht substituiert.
                    psBez = SSKhpv(iPtrProfil).sBez
                    ' For main profiles, the deviations and weight per metre come from the
                    ' main-profile table via iPtrHP. The time fields come from the variant entry.
                    If pbZusDaten Then
                        ' Benötigte Zusatzdaten (in HP Tabelle vorhanden !) kopieren.
                        peMechAbw = SSKhp(SSKhpv(iPtrProfil).iPtrHP).eMechAbw
                        peTechAbw = SSKhp(SSKhpv(iPtrProfil).iPtrHP).eTechAbw
                        peKgLfm = SSKhp(SSKhpv(iPtrProfil).iPtrHP).eKgLfm
                        piTanz = SSKhpv(iPtrProfil).iTanz
                        piTptr = SSKhpv(iPtrProfil).iTptr
                    End If
                End If

            Case "G" 'Fall Glasleiste(n) 

                ' Führt kompletten Aufbau der Glasleisten aus. Geht ebenfalls auch in die Formel.
                ' Auffinden und ggf. Anhaengen der Glasleisten ist Bestandteil des Services.
                iPtrProfil = STDK_GlasLeiste(sProfilLocal, True, )

                If iPtrProfil > 0 Then
                    psBez = SSKgll(iPtrProfil).sBez
                    If pbZusDaten Then
                        peMechAbw = SSKgll(iPtrProfil).eMechAbw
                        peTechAbw = SSKgll(iPtrProfil).eTechAbw
                        peKgLfm = SSKgll(iPtrProfil).eKgLfm
                        piTanz = SSKgll(iPtrProfil).iTanz
                        piTptr = SSKgll(iPtrProfil).iTptr
                    End If
                End If

            Case "D" 'Fall Dichtprofil

                iPtrProfil = STDK_Dichtprofil(sProfilLocal, True)

                If iPtrProfil > 0 Then
                    psBez = SSKdi(iPtrProfil).sBez
                    If pbZusDaten Then
                        peMechAbw = SSKdi(iPtrProfil).eMechAbw
                        peTechAbw = SSKdi(iPtrProfil).eTechAbw
                        peKgLfm = SSKdi(iPtrProfil).eKgLfm
                        piTanz = SSKdi(iPtrProfil).iTanz
                        piTptr = SSKdi(iPtrProfil).iTptr
                    End If
                End If

            Case "V" 'Fall Verstaerkungsprofil

                iPtrProfil = STDK_Verstaerkung(sProfilLocal, True)

                If iPtrProfil > 0 Then
                    psBez = SSKvs(iPtrProfil).sBez
                    If pbZusDaten Then
                        peMechAbw = SSKvs(iPtrProfil).eMechAbw
                        peTechAbw = SSKvs(iPtrProfil).eTechAbw
                        peKgLfm = SSKvs(iPtrProfil).eKgLfm
                        piTanz = SSKvs(iPtrProfil).iTanz
                        piTptr = SSKvs(iPtrProfil).iTptr
                    End If
                End If

            Case "Z" 'Fall Zusatzprofil 

                iPtrProfil = STDK_Zusatzprofil(sProfilLocal, True)

                If iPtrProfil > 0 Then
                    psBez = SSKzp(iPtrProfil).sBez
                    If pbZusDaten Then
                        peMechAbw = SSKzp(iPtrProfil).eMechAbw
                        peTechAbw = SSKzp(iPtrProfil).eTechAbw
                        peKgLfm = SSKzp(iPtrProfil).eKgLfm
                        piTanz = SSKzp(iPtrProfil).iTanz
                        piTptr = SSKzp(iPtrProfil).iTptr
                    End If
                End If

            Case "R" 'Fall Rollproil

                iPtrProfil = STDK_RollProfil(sProfilLocal, True)

                If iPtrProfil > 0 Then
                    psBez = SSArollprof(iPtrProfil).sBez
                    If pbZusDaten Then
                        peMechAbw = SSArollprof(iPtrProfil).eMechAbw
                        peTechAbw = SSArollprof(iPtrProfil).eTechAbw
                        peKgLfm = SSArollprof(iPtrProfil).eKgLfm
                        piTanz = SSArollprof(iPtrProfil).iTanz
                        piTptr = SSArollprof(iPtrProfil).iTptr
                    End If
                End If

            ' An unknown kind leaves iPtrProfil at 0, so 0 is returned without any lookup.
            Case Else

        End Select

        STDK_AuswahlZusatzprofil = iPtrProfil

        csFehlerzeile = lFehlerzeileZwischen
    End Function

    '--------------------------------------------------------------------------------
    ' STDK_AUTO_ZULAESSIGKEIT_IM_SYSTEM_HINZUFUEGEN
    '--------------------------------------------------------------------------------
    ' Prueft, ob Eintrag fuer Profilartikel/Beschlag/Bez/RolllProfil vorhanden ist, wenn nicht,
    ' wird er angehaengt.

    Public Sub STDK_AutoZulInSystem_Hinzu(ByRef pyWas As Byte, ByRef piPtrWas As Short)

        Dim iIndex As Short
        Dim lFehlerzeileZwischen As Integer
        lFehlerzeileZwischen = csFehlerzeile
        csFehlerzeile = 6023011

        ' A pointer of 0 or less means there is nothing to record.
        If piPtrWas <= 0 Then
            csFehlerzeile = lFehlerzeileZwischen
            Exit Sub
        End If

        For iIndex = 1 To SSKz.iZul
            ' An approval counts as present only when all four keys match. The target side comes
            ' from mtAutoZulSys, which must hold the intended system before this is called.
            If SSKzul(iIndex).iPtrWas = piPtrWas And SSKzul(iIndex).iPtrWo = mtAutoZulSys.iPtrWo And SSKzul(iIndex).yWas = pyWas And SSKzul(iIndex).yWo = mtAutoZulSys.yWo Then
                csFehlerzeile = lFehlerzeileZwischen
                Exit Sub
            End If
        Next

        SSKz.iZul += 1
        ReDim Preserve SSKzul(SSKz.iZul)
        Initialize(SSKzul)

        SSKzul(SSKz.iZul).iPtrWas = piPtrWas
        SSKzul(SSKz.iZul).iPtrWo = mtAutoZulSys.iPtrWo
        SSKzul(SSKz.iZul).yWas = pyWas
        SSKzul(SSKz.iZul).yWo = mtAutoZulSys.yWo
        ' New entries are always marked as allowed. Existing entries are never changed here.
        SSKzul(SSKz.iZul).bZulaessig = True
        csFehlerzeile = lFehlerzeileZwischen
    End Sub

    '--------------------------------------------------------------------------------
    ' STDK_Service_BereitsDa für KKI / KKO / F1 ....
    '--------------------------------------------------------------------------------
    Public Function STDK_Service_BereitsDa(ByRef piServiceNr As Short, _
                                           ByRef piAnzParaServ As Short, _
                                           ByRef psParaServ() As String) As Boolean

        Dim iServ As Short
        Dim bVorhanden As Boolean
        Dim iPtr As Short
        Dim lTemp As Integer
        Dim lFehlerzeileZwischen As Integer
        lFehlerzeileZwischen = csFehlerzeile
        csFehlerzeile = 6023012
        ' Geht parametriertes Vorhalten durch, um Service mit
        ' selben Parametersatz zu suchen. Auf maximale Prmz Anzahl gesetzt
        STDK_Service_BereitsDa = False

        ' The first matching entry wins. piServiceNr plays no part in the match and only names the
        ' service in the log line.
        For iServ = 1 To giAnzServ

            ' The parameter count must match first. With zero parameters, the first cached entry
            ' that has none matches at once.
            If gtVerwServ(iServ).iAnzPara = piAnzParaServ Then

                bVorhanden = True

                ' einzelnen Prmz. vergleichen
                iPtr = 0
                ' The stored parameters of one cache entry are a contiguous slice of gsParaServ,
                ' and psParaServ is read from index 1. For example, lStartPara 10 with 3
                ' parameters compares psParaServ(1..3) with gsParaServ(10..12).
                For lTemp = gtVerwServ(iServ).lStartPara To gtVerwServ(iServ).lStartPara + gtVerwServ(iServ).iAnzPara - 1
                    iPtr = iPtr + 1
                    If psParaServ(iPtr) <> gsParaServ(lTemp) Then
                        bVorhanden = False
                        Exit For
                    End If
                Next

                ' alle Prmz. vergleichen
                If bVorhanden Then
                    ' Hier wird der Service aufbereitet, der also schon da ist.
                    If gbKkiKkoServiceWithoutFiles Then
                        ' lPos -1 makes the following reads start at the beginning of the cached
                        ' string list.
                        glInOutStringList = gtVerwServ(iServ).lKkoStringList
                        gtInOutStatus.bUseStringList = True
                        gtInOutStatus.lPos = -1
                        gtInOutStatus.bEOF = False
                    Else
                        ' A hit with no stored data still returns True and leaves the input buffer
                        ' as it was.
                        If gtVerwServ(iServ).lLgData > 0 Then
                            gtInOutStatus.lBytes = gtVerwServ(iServ).lLgData
                            ' ReDim gives lBytes + 1 elements, and the copy fills indices 0 to
                            ' lBytes - 1. For example, 100 bytes gives indices 0 to 100, of which
                            ' 0 to 99 are filled.
                            ReDim gyInOutPuffer(gtInOutStatus.lBytes)
                            gtInOutStatus.bEOF = False
                            gtInOutStatus.lPos = 2
                            gtInOutStatus.iWas = enuInOutWas.NONE

                            Buffer.BlockCopy(gyDataServ, _
                                             gtVerwServ(iServ).lStartData, _
                                             gyInOutPuffer, _
                                             0, _
                                             gtInOutStatus.lBytes)
                        End If
                    End If
                    If gtSchalter.bLoggen Then
                        Loggen("servsuch ok : Cache used for Service : " & _
                               piServiceNr.ToString() & " (" & _
                               STDK_ServiceName(piServiceNr) & ")")
                    End If

                    STDK_Service_BereitsDa = True
                    Exit For
                End If
            End If
        Next

        csFehlerzeile = lFehlerzeileZwischen
    End Function

    '--------------------------------------------------------------------------------
    ' STDK_Service_BereitsDa = für F1 ....
    '--------------------------------------------------------------------------------
    Public Function STDK_Service_BereitsDaF1(ByRef piAnzParaServ As Short, _
                                              ByRef psParaServ() As String) As Boolean
        Dim iServ As Short
        Dim bVorhanden As Boolean
        Dim iPtr As Short
        Dim lTemp As Integer
        Dim lFehlerzeileZwischen As Integer
        lFehlerzeileZwischen = csFehlerzeile
        csFehlerzeile = 6023013
        ' Geht parametriertes Vorhalten durch, um Service mit
        ' selben Parametersatz zu suchen. Auf maximale Prmz Anzahl gesetzt
        STDK_Service_BereitsDaF1 = False

        For iServ = 1 To giAnzServF1

            ' Besides the parameters, the flag count must equal SSKz.iZultestWo. Each stored flag
            ' must also equal the sPruef of SSKzultestWo at the same position.
            If gtVerwServF1(iServ).iAnzPara = piAnzParaServ And gtVerwServF1(iServ).iAnzFlg = SSKz.iZultestWo Then
                bVorhanden = True

                ' Parameter testen
                iPtr = 0
                For lTemp = gtVerwServF1(iServ).lStartPara To gtVerwServF1(iServ).lStartPara + gtVerwServF1(iServ).iAnzPara - 1
                    iPtr = iPtr + 1
                    If psParaServ(iPtr) <> gsParaServF1(lTemp) Then
                        bVorhanden = False
                        Exit For
                    End If
                Next

                If bVorhanden Then
                    ' Flags testen

                    iPtr = 0
                    For lTemp = gtVerwServF1(iServ).lStartFlg To gtVerwServF1(iServ).lStartFlg + gtVerwServF1(iServ).iAnzFlg - 1
                        iPtr = iPtr + 1
                        If SSKzultestWo(iPtr).sPruef <> gsFlgServF1(lTemp) Then
                            bVorhanden = False
                            Exit For
                        End If
                    Next

                    If bVorhanden Then

                        If gbKkiKkoServiceWithoutFiles Then
                            glInOutStringList = gtVerwServF1(iServ).lKkoStringList
                            gtInOutStatus.bUseStringList = True
                            gtInOutStatus.lPos = -1
                            gtInOutStatus.bEOF = False
                        Else
                            If gtVerwServF1(iServ).lLgData > 0 Then
                                gtInOutStatus.lBytes = gtVerwServF1(iServ).lLgData
                                ReDim gyInOutPuffer(gtInOutStatus.lBytes)
                                gtInOutStatus.bEOF = False
                                gtInOutStatus.lPos = 2
                                gtInOutStatus.iWas = enuInOutWas.NONE
                                Buffer.BlockCopy(gyDataServF1, _
                                                 gtVerwServF1(iServ).lStartData, _
                                                 gyInOutPuffer, _
                                                 0, _
                                                 gtInOutStatus.lBytes)
                            End If
                        End If

                        STDK_Service_BereitsDaF1 = True
                        ' This log line is written whether or not gtSchalter.bLoggen is set.
                        Loggen("servsuchF1 ok")
                        Exit For
                    End If
                End If
            End If
        Next

        csFehlerzeile = lFehlerzeileZwischen
    End Function

    '--------------------------------------------------------------------------------
    ' STDK_BaugruppenprofileLesen
    '--------------------------------------------------------------------------------
    ' Ruft die Bearbeitungsservices auf. Nach einem Leerlauf prueft der Aufruf jeden BP
    ' noch einmal ab - vorher war reihenfolge der aufrufe unterschiedlich (erster aufruf
    ' war auch schon von der systemdeklaration abhängig. Würde nach einem 2.lauf sichergestellt
    ' vorkommen.
    Public Sub STDK_BaugruppenprofileLesen()

        Dim iPtr As Short

        Dim lFehlerzeileZwischen As Integer
        lFehlerzeileZwischen = csFehlerzeile
        csFehlerzeile = 6023014

        ' hier Erzeugung der Profildaten des Beschlages. Kein direkter Eingriff der
        ' formeln.

        Dim iProfPtr As Short
        Dim sProfilNr As String
        sProfilNr = String.Empty

        For iPtr = 1 To SSKz.iBp

            If Not SSKbp(iPtr).bServiceAufgerufen Then
                ' The flag is set before the service call, so each entry is read once per run even
                ' if nothing is found. Later calls only handle entries added since.
                SSKbp(iPtr).bServiceAufgerufen = True

                sProfilNr = SSKbp(iPtr).sKbez

                ' Anmerkung: Wird 6028 einmal aufgerufen, sind alle Kombinationsprofile(VS,ZP,RP) schon aufgebaut.
                '(Waere auch 6036, wenn Kooperationsbeschlaege...._
                iProfPtr = 0
                Select Case SSKbp(iPtr).sProfArt
                    Case "H" 'Fall Hauptprofil
                        ' Aufruf STD_HP_ZU_AUF_HP --> pro Profilaufruf kann nur eine Variante untersucht werden.
                        ' 1. Laeuft Hauptprofil durch, schreibt Satz in Arbeitsdatei wenn erforderlich und holt alle
                        '    notwendigen Daten vom Formelprogramm.
                        ' 2. Wird jede Variante, die Angabe vom, bis, von, bis_ABW hat, erneut untersucht.
                        '    Je nach Ergebnis wird der Satz aus Arbeitsdatei in die HP-verw. Var. uebertragen.
                        '    (passendes Hauptprofil raussuchen!!)
                        iProfPtr = STDK_Hauptprofil(sProfilNr, True, SSKbp(iPtr).sProfvar)

                    Case "D" 'Fall Dichtprofil
                        iProfPtr = STDK_Dichtprofil(sProfilNr, True)
                    Case "G" ' Fall Glasleiste
                        ' Fuehrt kompletten Aufbau der Glasleisten aus. Geht ebenfalls auch in die Formel.
                        ' Auffinden und ggf. Anhaengen der Glasleisten ist Bestandteil des Services.
                        iProfPtr = STDK_GlasLeiste(sProfilNr, True)

                        ' Dichtungsaufbau nachholen, wenn erforderlich.
                        ' Der oben aufgebaute Aufbau(>6028>) retouniert eine Glasleiste und Begleitprofile.
                        ' Die Dichtungsprofile für die Kombinationsprofile werden nicht ermittelt.
                        ' Kommt z.B vor , wenn heute eine GLL (ohne VS) verbaut ist und
                        ' gestern dies Kombinationsprofil verbaut war.
                        SSKbp(iPtr).iPtrDG = STDK_Dichtprofil(SSKbp(iPtr).sDichtGll, True)

                    Case "Z" ' Fall Zusatzprofil
                        iProfPtr = STDK_Zusatzprofil(sProfilNr, True)

                    Case "R" 'Fall Rollproil
                        iProfPtr = STDK_RollProfil(sProfilNr, True)

                    Case Else
                End Select
                ' iPtrHP holds the pointer into the list of this entry's own kind, not only into
                ' main profiles.
                SSKbp(iPtr).iPtrHP = iProfPtr
            End If
        Next

        csFehlerzeile = lFehlerzeileZwischen
    End Sub

    '--------------------------------------------------------------------------------
    '* Funktion STDK_DatumZeit
    '*
    '* Liefert das Datum der neuesten 'SPS' zurück
    '* Dies ist dann das Datum wann das letzte mal die Datenbank geändert wurde
    '*
    '--------------------------------------------------------------------------------

    Function STDK_DatumZeit() As String
        Dim iKkiReturnCode As Short
        Dim lFehlerzeileZwischen As Integer
        lFehlerzeileZwischen = csFehlerzeile
        csFehlerzeile = 6023015
        Dim sTdbName As String = String.Empty
        Dim sSuchSchluessel As String = String.Empty
        Dim sName As String = String.Empty
        Dim sWert As String = String.Empty
        STDK_DatumZeit = String.Empty
        ' kein Tdb Name einlesen bei Holz
        If CSaftmerk.material.IsWood() Then
            csFehlerzeile = lFehlerzeileZwischen
            Exit Function
        End If

        Dim sPara(1) As String
        Initialize(sPara, String.Empty)
        STDK_Service_Open(50, _
                          0, String.Empty, _
                          0, sPara, _
                          sTdbName, iKkiReturnCode, _
                          0, String.Empty, String.Empty)

        If iKkiReturnCode = 0 Then
            ' Every record is read to the end, so if "Zeitpunkt" occurs more than once the last
            ' value wins. An empty result means the key was absent or the service failed.
            While Not EOF_C()
                sSuchSchluessel = Input_C()
                STDK_HoleDaten(sSuchSchluessel, sName, sWert)
                If sName = "Zeitpunkt" Then
                    STDK_DatumZeit = sWert
                End If
            End While
            STDK_Service_Close(sTdbName)

            csFehlerzeile = lFehlerzeileZwischen
            Exit Function
        End If

        csFehlerzeile = lFehlerzeileZwischen
    End Function

    '--------------------------------------------------------------------------------
    ' STDK_Dichtprofil
    '--------------------------------------------------------------------------------
    ' Sucht das Dichtprofil in der Liste. Beim Serviceaufruf wird es bei Bedarf
    ' ueber den Service gelesen und angehaengt.
    Public Function STDK_Dichtprofil(ByRef psProf As String, _
                                     Optional ByRef pbServiceAufruf As Boolean = False) As Short

        Dim iPtrNeu As Short
        Dim iAnzPara As Short
        Dim iReturnCode As Short
        Dim iPtrAllg As Short
        Dim bGefunden As Boolean
        Dim iPtr As Short
        Dim lServiceArt As Integer

        Dim lFehlerzeileZwischen As Integer
        lFehlerzeileZwischen = csFehlerzeile
        csFehlerzeile = 6023016
        Dim sTdbName As String = String.Empty
        Dim sName As String = String.Empty
        Dim sSuchSchluessel As String = String.Empty
        Dim sWert As String = String.Empty
        STDK_Dichtprofil = 0

        ' A name of only spaces counts as empty. With a service call this returns 0 and opens
        ' nothing.
        If RTrim(psProf) = String.Empty And pbServiceAufruf Then
            csFehlerzeile = lFehlerzeileZwischen
            Exit Function
        End If

        For iPtr = 1 To SSKz.iDi
            ' This is an exact match on the untrimmed name. With a service call, a hit returns
            ' here without opening the service.
            If SSKdi(iPtr).sKbez = psProf Then
                STDK_Dichtprofil = iPtr
                If pbServiceAufruf Then
                    csFehlerzeile = lFehlerzeileZwischen
                    Exit Function
                End If
                bGefunden = True
                Exit For
            End If
        Next

        If pbServiceAufruf Then
            ' Service kind 2 is used for AluPlus material and 66 for all others.
            If CSaftmerk.material.IsAluPlus Then
                lServiceArt = 2
            Else
                lServiceArt = 66
            End If

            Dim sPara(1) As String
            Initialize(sPara, String.Empty)
            STDK_ParameterHinzu(psProf, iAnzPara, sPara)
            STDK_Service_Open(13, _
                              lServiceArt, String.Empty, _
                              iAnzPara, sPara, _
                              sTdbName, iReturnCode, _
                              0, String.Empty, String.Empty)

            ' On a failed open the error is recorded, 0 is returned and nothing is read.
            If iReturnCode <> 0 Then
                ALLG_FEHL_aufnehmen(2, 7002, 12, psProf, iReturnCode, False)
                csFehlerzeile = lFehlerzeileZwischen
                Exit Function
            End If
        End If

        ' Without a service call this reads from whatever input stream is already open, so the
        ' caller must have it positioned at a gasket record. A gasket already in the list still
        ' has its record read up to "/DichtProfil", which keeps the stream aligned for the caller.
        While Not EOF_C()
            sSuchSchluessel = Input_C()
            STDK_HoleDaten(sSuchSchluessel, sName, sWert)
            If bGefunden Then
                If sName = "/DichtProfil" Then Exit While
            Else
                Select Case sName
                    ' "0" means the gasket is unknown. The error is recorded, the rest of the
                    ' record is skipped and 0 is returned. The second record is only made in
                    ' program 1 when position reading is on or csanzeige is not empty.
                    Case "Exist"
                        If sWert = "0" Then
                            ALLG_FEHL_aufnehmen(2, 7002, 12, psProf, 104, False)
                            If xiProgramm = 1 And (xbLesenPos Or csanzeige > String.Empty) Then
                                ALLG_FEHL_aufnehmen(4, 7002, 12, psProf, 104, False)
                            End If
                            bGefunden = True
                        Else
                            SSKz.iDi += 1
                            ReDim Preserve SSKdi(SSKz.iDi)
                            Initialize(SSKdi)
                            STDK_Dichtprofil = SSKz.iDi
                            iPtrNeu = SSKz.iDi
                        End If

                    ' A positive iPtrAllg means an existing entry is used instead. psProf is
                    ' overwritten with that entry's name, its index is returned, and the remaining
                    ' sections are skipped. Otherwise psProf takes the name of the newly appended
                    ' entry.
                    Case "Allg"
                        STDK_Dichtprofil_Allg(iPtrAllg)
                        If iPtrAllg > 0 Then
                            bGefunden = True
                            psProf = SSKdi(iPtrAllg).sKbez
                            STDK_Dichtprofil = iPtrAllg
                        Else
                            psProf = SSKdi(SSKz.iDi).sKbez
                        End If

                    Case "Verwendung"
                        STDK_Dichtprofil_Verwendung()

                    Case "Masse"
                        STDK_Dichtprofil_Masse()

                    Case "Formel"
                        ' Formel and Zeiten write into the last list entry, so they rely on the
                        ' "Exist" section having appended the new gasket before them.
                        STDK_Dichtprofil_Formel(SSKdi(SSKz.iDi).iPtrFormel)

                    Case "Zeiten"
                        STDK_Zeiten(SSKdi(SSKz.iDi).iTptr, SSKdi(SSKz.iDi).iTanz)

                    Case "ListeAktiv"
                        ' iPtrNeu is still 0 if no entry was appended in this call.
                        STDK_ListeAktiv(4, iPtrNeu, False, True, 0)

                    Case "/DichtProfil"
                        Exit While

                    Case Else
                End Select
            End If
        End While

        ' The service is closed only when this call opened it. A stream belonging to the caller
        ' stays open.
        If pbServiceAufruf Then
            STDK_Service_Close(sTdbName)
        End If

        csFehlerzeile = lFehlerzeileZwischen
    End Function

#End Region


End Module
