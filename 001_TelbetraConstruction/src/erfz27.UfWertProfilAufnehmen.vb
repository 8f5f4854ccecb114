' Collects profile entries for a Uf value determination (add-ons, inserts, glazing identifiers)
' into a growing array, sums the profile areas taken from their outlines, and orders adjoining
' fields along a straight edge. The collecting routines find matching records in the shared tables
' and pass each one to UfWertProfil_Aufnehmen, which appends one entry to ptUfProf and increments
' piAnz, so callers thread the same count and array through all of them. UfWertProfil_Qm reads
' that array: for each entry it builds outline sides, cuts them to the section where required, and
' adds up the areas. UfWertProfil_Bockseiten appends frame/bar segments to a list of adjoining
' fields and then sorts that list with UfWertProfil_SortiereGerade.
Option Strict Off
Option Explicit On

Imports System.Math
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Framework
Imports Telbetra.Framework.Interop

Partial Public Module erfz27

    ''' <summary>
    ''' Appends one kind-1 entry for each add-on that belongs to frame/bar piZwNr and is not
    ''' excluded by its flag.
    ''' </summary>
    Public Sub UfWertProfil_HoleAufdopplungen(piLage As Short, piZwNr As Short, ByRef piAnz As Short, ByRef ptUfProf() As Types.UfWertErmittlungProfil)
        '
        ' Aufdopplungen an der angegebenen Umleimerseite zw_nr aufnehmen.
        '
        Dim idr As Short

        ' Each routine here saves the shared csFehlerzeile, sets its own constant and writes the
        ' saved value back before returning, so the caller's value is in force again after the
        ' call.
        Const csFehlerzeilenOffset = 6217120
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = csFehlerzeilenOffset

        ' The scan runs only when the frame/bar record reports at least one add-on; the count
        ' itself is not used as the loop bound.
        If BS1zwbld(piZwNr).anzaufd > 0 Then
            ' BS1aufdf is walked as an index table from 1 to BS1z.aufdf; zero entries are gaps and
            ' are skipped, and non-zero ones point into BS1aufd.
            For idr = 1 To BS1z.aufdf
                If BS1aufdf(idr) > 0 Then
                    ' Entries whose flag character has bit value 8 set are left out. For example,
                    ' a code of 9 is skipped and a code of 1 is taken.
                    If (Asc_C(BS1aufd(BS1aufdf(idr)).kz) And 8) = 0 Then
                        If BS1aufd(BS1aufdf(idr)).snr = piZwNr Then
                            ' Each match carries the add-on index and its standard pointer;
                            ' UfWertProfil_Aufnehmen grows the array and the count.
                            UfWertProfil_Aufnehmen(1, BS1aufdf(idr), BS1aufd(BS1aufdf(idr)).stdptr, piLage, piAnz, ptUfProf)
                        End If
                    End If
                End If
            Next idr
        End If
        csFehlerzeile = iFehlerzeileAlt
    End Sub


    ''' <summary>
    ''' Collects the inserts of one field side. piWas 1 takes the arched-area inserts and stores
    ''' them as kind 4; any other value takes parallel/edge-offset inserts and stores them as kind 7
    ''' or 14.
    ''' </summary>
    Public Sub UfWertProfil_HoleEinleger(piWas As Short, piFeldNr As Short, piFeldSeite As Short, piLage As Short, ByRef piAnz As Short, ByRef ptUfProf() As Types.UfWertErmittlungProfil)
        '
        ' Einleger an dem angegebenen Feld bzw. der angegebenen Feldseite aufnehmen.
        '
        Dim ienr As Short
        Dim izwnr As Short
        Dim iwas As Short
        Dim ifsdr As Short
        Dim ioblfs As Short
        Dim ifldfs As Short
        Dim bEinlVorh As Boolean

        Const csFehlerzeilenOffset = 6217122
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = csFehlerzeilenOffset

        ' ifsdr and ioblfs start as the given field and side. They change only when a secondary
        ' field is resolved to its main field below.
        ifsdr = piFeldNr
        ioblfs = piFeldSeite
        bEinlVorh = False
        If piWas = 1 Then
            '   Mauerbogenbereichseinleger
            ifldfs = MBBE_IdxBldfeldseite(BS1felds(piFeldSeite).snr, BS1fz, BS1bldfeldsteil, piFeldNr)
            ' A result of 0 or less means no matching field side, so nothing is collected.
            If ifldfs > 0 Then
                If BS1bldfelds(ifldfs).iAnzEinl > 0 Then
                    bEinlVorh = True
                    iwas = 4
                End If
            End If
            ' Bits 1 or 2 of hz mark a secondary field. For those, the fflg chain is followed to
            ' the main field: fflg(1) toward the start when the side's course is one of 1 to 4,
            ' fflg(2) toward the end otherwise. The walk relies on the chain ending in a value of
            ' 0 or less.
            If bEinlVorh Then
                '   Haupt- oder Nebenfeldseite ?
                If (Asc_C(BSfeldueb(piFeldNr).hz) And 3) > 0 Then
                    '   Nebenfeld zu Hauptfeld übergehen
                    '   Hauptfeldnr
                    If InStr("1234", BS1felds(piFeldSeite).kurs) > 0 Then
                        '   linke nebenfeldseite
                        Do
                            If Asc_C(BSfeldueb(ifsdr).fflg(1)) <= 0 Then
                                '   feldanfang
                                Exit Do
                            Else
                                ' The next field number is read from the character code of the
                                ' chain link.
                                ifsdr = Asc_C(BSfeldueb(ifsdr).fflg(1))
                            End If
                        Loop
                    Else
                        Do
                            '   rechte nebenfeldseite
                            If Asc_C(BSfeldueb(ifsdr).fflg(2)) <= 0 Then
                                '   feldende
                                Exit Do
                            Else
                                ifsdr = Asc_C(BSfeldueb(ifsdr).fflg(2))
                            End If
                        Loop
                    End If
                    ' The side index is looked up again only if the walk reached another field.
                    ' This makes the corner numbers compared below belong to the main field.
                    If piFeldNr <> ifsdr Then
                        '   andere feldseite des hauptfelds ermitteln
                        ioblfs = MBBE_IdxUrfeldseite(ifsdr, ifldfs, BS1fz, BS1bldfeldsteil)
                    End If
                End If
            End If
        Else
            '   Parallel-/Kantenversatzeinleger
            If BS1felds(piFeldSeite).anzeinl > 0 Then
                bEinlVorh = True
                ' Bit 64 of hz selects kind 14 instead of 7. UfWertProfil_Aufnehmen and
                ' UfWertProfil_Qm treat both kinds alike.
                If (Asc_C(BSfeldueb(piFeldNr).hz) And 64) > 0 Then
                    '   puffer an parallel/kantenversatzfeld
                    iwas = 14
                Else
                    '   einleger normal
                    iwas = 7
                End If
            End If
        End If

        ' An snr above 1000 on the original field side is used directly as the frame number.
        ' Smaller values are resolved through BS1bld, so that izwnr can be compared with the
        ' inserts' zwnr either way.
        If bEinlVorh Then
            '   blendrahmen oder blausteg an feldseite feststellen
            If BSurfelds(BS1felds(ioblfs).snr).snr > 1000 Then
                '   blendrahmen
                izwnr = BSurfelds(BS1felds(ioblfs).snr).snr
            Else
                '   blausteg
                izwnr = BS1bld(BSurfelds(BS1felds(ioblfs).snr).snr).snr
            End If
            For ienr = 1 To BS1fz.einlf
                If BS1einlf(ienr) > 0 Then
                    ' Masking with 9 keeps bit values 1 and 8 only, so the entry matches only when
                    ' exactly the wanted combination is set. With piWas 1, codes 1 and 3 match
                    ' while 9 does not; with piWas 0, only codes that have neither bit match.
                    If (Asc_C(BS1einl(BS1einlf(ienr)).kz) And 9) = piWas Then      'nur Einleger oder Leiste
                        ' An insert is taken only if its level and rank equal those of the
                        ' (possibly resolved) field, and its frame/bar number and both corner
                        ' numbers equal those of the side.
                        If _
                        BSfeldueb(ifsdr).ebene = BS1einl(BS1einlf(ienr)).ebene AndAlso
                            BSfeldueb(ifsdr).rang = BS1einl(BS1einlf(ienr)).rang AndAlso
                            izwnr = BS1einl(BS1einlf(ienr)).zwnr AndAlso
                            BS1felds(ioblfs).anfecke = BS1einl(BS1einlf(ienr)).anfecke AndAlso
                            BS1felds(ioblfs).endecke = BS1einl(BS1einlf(ienr)).endecke Then
                            ' iwas is 4, 7 or 14, depending on the branch taken above.
                            UfWertProfil_Aufnehmen(iwas, BS1einlf(ienr), BS1einl(BS1einlf(ienr)).stdptr, piLage, piAnz,
                                                   ptUfProf)
                        End If
                    End If
                End If
            Next ienr
        End If
        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Appends three entries describing the glazing at one side: the smallest glazing-table value,
    ''' the thinnest glass and the thickest glass found over all matching glass sides of the field's
    ''' glass ring.
    ''' </summary>
    Public Sub UfWertProfil_HoleVerglasungskennung(piFeldNr As Short, piSeite As Short, piLage As Short, ByRef piAnz As Short, ByRef ptUfProf() As Types.UfWertErmittlungProfil)
        '
        ' Verglasungskennung an der angegebenen Seite aufnehmen.
        '
        Dim iglr As Short
        Dim iglgr As Short
        Dim iglsr As Short
        Dim iwdr As Short
        Dim iVgl As Short
        Dim iVglmin As Short
        Dim iVglmax As Short
        Dim iFbmax As Short
        Dim iPtrVgTab As Short
        Dim iGlasdicke As Short
        Dim ibTrefferseite, ibEinzelglas As Boolean
        Dim iloegr, iloegr2, iGlas As Short

        Const csFehlerzeilenOffset = 6217124
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = csFehlerzeilenOffset

        Dim sKurst(2) As String
        Initialize(sKurst, String.Empty)
        ' When both tables have the same upper bound, thickness and table pointer are read per
        ' glass side from BSgllfelds using the side index. Otherwise they come from the field that
        ' the glass entry belongs to.
        ibEinzelglas = (UBound(BSglasseite) = UBound(BSgllfelds))
        ' These are the start values for the running minima and maximum. If no side matches, these
        ' start values are what gets appended.
        iFbmax = 32000
        iVglmax = 0
        ' piLage picks the accepted course codes: 1 accepts 5, 6, 7 and 0, and 2 accepts 1 to 4.
        ' Only these two values are valid indexes.
        sKurst(1) = "5670"
        sKurst(2) = "1234"

        iVglmin = 1000

        ' Only the ring that starts at gptr(1) is walked. A value of 0 or less means no glazing,
        ' and then nothing is appended.
        iglgr = BSfeldueb(piFeldNr).gptr(1)
        iglr = iglgr
        If iglr > 0 Then
            ' Both loops run over circular lists. BSglas.wptr leads back to the starting glass and
            ' BSglasseite.wptr back to the first side, so each side of each glass is visited once.
            Do
                iglsr = BSglas(iglr).aptr
                If iglsr > 0 Then
                    iwdr = iglsr
                    Do
                        ibTrefferseite = False
                        ' Side numbers above 5000 denote a foreign glazing. The stored urseite
                        ' minus 5000 is converted through the two lookups to a glazing number, and
                        ' the side matches when 5000 plus that number equals piSeite. For example,
                        ' piSeite 5003 matches when the lookups return 3.
                        If piSeite > 5000 Then
                            '   fremde verglasung

                            If InStr(sKurst(piLage), BSglasseite(iwdr).sKurs) > 0 AndAlso BSglasseite(iwdr).urseite > 5000 Then
                                '   ist eine seite des richtigen verglasungsteils einer fremden verglasung
                                iloegr = BSglasseite(iwdr).urseite - 5000
                                iloegr2 = SPR_IndexBenutzerAusHSspr(iloegr)
                                iGlas = GLAS_SprausHSpr(iloegr, iloegr2)
                                If piSeite = 5000 + iGlas Then
                                    ibTrefferseite = True
                                End If
                            End If
                        Else
                            '   eigene verglasung
                            If BSglasseite(iwdr).urseite = piSeite Then
                                ibTrefferseite = True
                            End If
                        End If
                        If ibTrefferseite Then
                            '   diese glasseite übernehmen
                            If ibEinzelglas Then
                                ' The thickness is rounded to whole units before it is compared
                                ' and used for the table lookup.
                                iGlasdicke = CShort(ALLG_Runden(BSgllfelds(iwdr).eGlasdicke, 0))
                                iPtrVgTab = SSKvgseite(BSgllfelds(iwdr).iPtrProfil).iPtrVgTab
                            Else
                                iGlasdicke = CShort(ALLG_Runden(FLLG_HoleGlasDicke(BSglas(iglr).feldnr, BSglasupd(iglr).fuptr, False), 0))
                                iPtrVgTab = BSfeldueb(BSglas(iglr).feldnr).iPtrVgltab
                            End If
                            If iGlasdicke > iVglmax Then
                                iVglmax = iGlasdicke
                            End If
                            If iGlasdicke < iFbmax Then
                                iFbmax = iGlasdicke
                            End If
                            '   min. aus Verglasungstab ( = WDM ) suchen
                            iVgl = STDK_DatenAusVglTab(4, 0, iPtrVgTab, CSng(iGlasdicke), True)
                            If iVgl < iVglmin Then
                                iVglmin = iVgl
                            End If
                        End If
                        iwdr = BSglasseite(iwdr).wptr
                    Loop Until iwdr = iglsr
                End If
                ' This moves to the next glass of the ring. Once back at the start, three index-0
                ' entries are appended: kind 10 with the smallest table value, then kind 11 with
                ' the thinnest glass and kind 11 with the thickest glass.
                iglr = BSglas(iglr).wptr
            Loop Until iglr = iglgr
            '
            UfWertProfil_Aufnehmen(10, 0, iVglmin, piLage, piAnz, ptUfProf)
            UfWertProfil_Aufnehmen(11, 0, iFbmax, piLage, piAnz, ptUfProf)
            UfWertProfil_Aufnehmen(11, 0, iVglmax, piLage, piAnz, ptUfProf)
        End If
        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Appends one profile entry and fills in its build-up number, which comes from the calculation
    ''' profile that the kind and index lead to.
    ''' </summary>
    Public Sub UfWertProfil_Aufnehmen(piWas As Short, piIdx As Short, piStdPtr As Short, piLage As Short, ByRef piAnz As Short, ByRef ptUfProf() As Types.UfWertErmittlungProfil)
        '
        ' Profil/Profilbildgruppe aufnehmen.
        '

        Dim iprfr As Short
        Dim ibldgr As Short
        Dim iaufbnr As Short

        Const csFehlerzeilenOffset = 6217126
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = csFehlerzeilenOffset

        iaufbnr = 0
        ' piAnz is both the count and the last used index. The array is grown by one with its
        ' contents kept, so entries start at 1 and entry 0 is unused.
        piAnz = piAnz + 1
        ReDim Preserve ptUfProf(piAnz)
        Initialize(ptUfProf)
        ptUfProf(piAnz).iWas = piWas
        ptUfProf(piAnz).iIdx = piIdx
        ptUfProf(piAnz).iStdPtr = piStdPtr
        ptUfProf(piAnz).iLage = piLage
        ptUfProf(piAnz).bGesperrt = False

        ' The kind decides which calculation index is looked up. When the standard pointer marks a
        ' profile group, no lookup happens and the build-up number stays 0; kinds without a case
        ' here, such as 1, 10 and 11, also get 0.
        Select Case piWas
            Case 2                  ' Eckverbindung
                If Not (SSKhpv(piStdPtr).bIstProfilBgrp) Then
                    iprfr = VSTI_HoleIdxBerechnung(2, piIdx, 0)
                End If
            Case 12                  '   Ecktrennung mit Blausteg
                If Not (SSKhpv(piStdPtr).bIstProfilBgrp) Then
                    ' For kind 12, the lookup uses the snr stored on the BSblaustlg entry rather
                    ' than the index itself.
                    iprfr = VSTI_HoleIdxBerechnung(2, BSblaustlg(piIdx).snr, 0)
                End If
            Case 3                  ' Pfosten
                ' Pointers of 5000 and above are not used as SSKhpv indexes, so they leave the
                ' build-up number at 0.
                If piStdPtr < 5000 Then
                    If Not (SSKhpv(piStdPtr).bIstProfilBgrp) Then
                        iprfr = VSTI_HoleIdxBerechnung(4, piIdx, 0)
                    End If
                End If
            Case 13                 ' Pfosten an Ecktrennung
                If Not (SSKhpv(piStdPtr).bIstProfilBgrp) Then
                    iprfr = VSTI_HoleIdxBerechnung(4, BSpfaustlg(piIdx).ebene, 0)
                End If
            Case 4                  ' Leiste
                '
                ' Fall 4 und 9 zusammengelegt
                ' da StdPtr im Prüfprofil leitender Parameter
                ' können immer die Leistenprofile genommen werden
                '
                If Not (SSKhpv(piStdPtr).bIstProfilBgrp) Then
                    iprfr = VSTI_HoleIdxBerechnung(9, piIdx, 0)
                End If
            Case 5                      ' Flügelkennung
                '
                ' Fall 5 wird konsistent zum Bauteildialog
                ' mit Index auf BSbeschlagf abgehandelt
                '
                If Not (SSKhpv(piStdPtr).bIstProfilBgrp) Then
                    iprfr = VSTI_HoleIdxBerechnung(6, piIdx, 0)
                End If
            Case 7, 14                ' Einleger / Puffer an Parallelversatz
                If Not (SSKhpv(piStdPtr).bIstProfilBgrp) Then
                    ' For an insert spanning several fields, the additional inserts are searched
                    ' for an unsplit one with the same frame number and layer and a positive
                    ' width. The first whose profile has a build-up number above 0 ends the
                    ' search; otherwise iprfr keeps the last match's index, or 0 if nothing
                    ' matched.
                    If BS1einl(piIdx).bGeteilt Then
                        '   Einleger zwischen mehreren Feldern
                        '   Zusatzeinleger im ersten Feld in der Schnittebene heraussuchen
                        For iENr1 As Short = 1 To BS1fz.iEinlZus
                            '
                            If (Not BS1zuseinl(iENr1).bGeteilt) AndAlso
                               BS1zuseinl(iENr1).zwnr = BS1einl(piIdx).zwnr AndAlso
                               BS1zuseinl(iENr1).iSchicht = BS1einl(piIdx).iSchicht AndAlso
                               BS1zuseinl(iENr1).breite > 0 Then

                                iprfr = VSTI_HoleIdxBerechnung(15, iENr1, 0)
                                If VSTprofile(iprfr).iAufbauNr > 0 Then
                                    Exit For
                                End If

                            End If
                        Next
                    Else
                        '   Einleger innerhalb eines Felds
                        iprfr = VSTI_HoleIdxBerechnung(9, piIdx, 0)
                    End If
                End If

            Case 6                      ' Blendrahmen
                ' The frame number is the side's original snr minus 1000, in line with the
                ' numbering in which frames lie above 1000.
                ibldgr = BSurfelds(BS1felds(piIdx).snr).snr - 1000
                If Not (SSKhpv(piStdPtr).bIstProfilBgrp) Then
                    iprfr = VSTI_HoleIdxBerechnung(5, ibldgr, 0)
                End If

            Case 8              ' Sprosse
                If Not (SSKhpv(piStdPtr).bIstProfilBgrp) Then
                    iprfr = VSTI_HoleIdxBerechnung(7, piIdx, 0)
                End If
        End Select
        ' iprfr is 0 when no lookup ran, and then the entry keeps build-up number 0.
        If iprfr > 0 Then
            iaufbnr = VSTprofile(iprfr).iAufbauNr
        End If
        ptUfProf(piAnz).iAufbauNr = iaufbnr
        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Builds the outline of each collected entry, reduces it to the section when required, and
    ''' returns the sum of the areas.
    ''' </summary>
    Public Function UfWertProfil_Qm(piWas As Short, ByRef pbSchnittAE() As Boolean, _
                                    ByRef ptSchnittAE() As Types.echtkoord, ByRef piFeldNr() As Short, ByRef piAnz As Short, ByRef ptUfProf() As Types.UfWertErmittlungProfil, _
                                    ByRef ptUfDz() As Types.UfWertDaemmzonendaten) As Single

        '-------------------------------------------------------------------------------
        ' Proz berechnet die Fläche der Profile
        '
        '   Parameter:  pbSchnittAE(1 BSebene + 1)      b:      Schnittebene ?
        '               ptSchnittAE(1 BSebene + 1)          r:      Schnittecken
        '               piFeldNr(1 To piAnz)                r:      FeldNr für (MBB-)U-Werte
        '               piAnz                               r:      Anzahl der Profile
        '               ptUfProf(1 to piAnz)                r:      Profildaten
        '               ptUfDz()                            r:      Dämmzonen (bei Alu-Plus)
        '
        ' Ergebnis :    Fläche
        '
        ' Package/Funktion : Finestra/UfWertProfil_Qm
        '-------------------------------------------------------------------------------

        Dim iprofr As Short                 ' Profilindex
        Dim iAnzsr As Short
        Dim iLage As Short
        Dim igr As Short
        Dim iblumar As Short
        Dim rFlAll, rFlaeche As Single       ' Rahmenfläche / Fläche
        Dim tRechte(1) As UmrissSeite
        Dim tErstRechte(1) As UmrissSeite

        Const csFehlerzeilenOffset = 6217128
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = csFehlerzeilenOffset

        Initialize(tRechte)
        Initialize(tErstRechte)
        '
        ' Daemmzonenwerte ermitteln; ptUfDz() enthaelt Daemmzonen-Kennbezeichner
        ' alt: tcSchluessel
        ReDim ptUfDz(0)
        ' The zone output is reset on every call to one entry 0 with empty identifiers. For
        ' Alu-Plus material, each profile then adds its zone data in the loop.
        Initialize(ptUfDz)
        ptUfDz(0).sKbez(0) = ""
        ptUfDz(0).sKbez(1) = ""
        '
        For iprofr = 1 To piAnz
            If CSaftmerk.material.IsAluPlus Then
                UfWertProfil_Qm_DaemmzonenDaten(ptUfProf(iprofr).iWas, ptUfProf(iprofr).iStdPtr, ptUfDz)
            End If
            iLage = ptUfProf(iprofr).iLage
            ' The outline buffers and counters are cleared for each profile, so the sides of one
            ' profile do not carry over into the next.
            iAnzsr = 0
            ReDim tErstRechte(1)
            Initialize(tErstRechte)
            igr = 0
            ReDim tRechte(1)
            Initialize(tRechte)

            '
            '* UMRISSLINIEN ERMITTELN *'
            '
            '--- EINZELNE PROFILE ---
            Select Case ptUfProf(iprofr).iWas

                Case 1     '- Aufdopplung -'
                    UMRI_Aufdopplung(False, 1, 1, ptUfProf(iprofr).iIdx, BS1z, BS1aufd, BS1zusaufd, BS1kpmaufd,
                                     BS1zwbld, BS1iverb, BS1zkverb, BS1aufdgehr, BS1bldupd, iAnzsr,
                                     tErstRechte)
                    ' If bit 16 is set in the flag of the add-on's frame/bar, the position is
                    ' mirrored: 3 - iLage turns 1 into 2 and 2 into 1. Only the section split
                    ' below uses this value.
                    If (Asc_C(BS1zwbld(BS1aufd(ptUfProf(iprofr).iIdx).snr).kz) And 16) > 0 Then
                        iLage = 3 - iLage
                    End If

                Case 2     '- Eckverbindung -'
                    UMRI_Blendrahmen(1, 1, ptUfProf(iprofr).iIdx, BS1bld, BS1prs, BS1averb, BS1akverb, BS1zverb, iAnzsr,
                                     tErstRechte, True, False, True, False, False)

                Case 12     '- Ecktrennung mit Blausteg -'
                    ' The switch is raised only around this outline call and cleared right after
                    ' it, so it is not set for later entries of the loop.
                    gtSchalter.bWechselProfil = True
                    UMRI_Blendrahmen(1, 1, ptUfProf(iprofr).iIdx, BSblaustlg, BS1prs, BS1averb, BS1akverb, BS1zverb,
                                     iAnzsr,
                                     tErstRechte, True, False, True, False, False)
                    gtSchalter.bWechselProfil = False

                Case 3     '- Pfosten -'
                    Dim iud As Short = ptUfProf(iprofr).iIdx
                    UMRI_Pfosten(1, ptUfProf(iprofr).iIdx, iud, BS1z, BS1bldueb, BS1bld, BS1prs, BS1averb, BS1akverb, BS1iverb, BS1zverb,
                                 BS1pmbld, BS1bnbld, iAnzsr, tErstRechte, False,
                                 True, False, False)

                Case 13     '- Pfosten an Ecktrennung -'
                    Dim iud As Short = ptUfProf(iprofr).iIdx
                    ' The stored index is overwritten with iud after the call, and the returned
                    ' number is passed as the third argument of the post outline.
                    Dim ibuef As Short = UMRI_Bild_Pfosten_UrNr(iud)
                    ptUfProf(iprofr).iIdx = iud
                    iud = ibuef
                    gtSchalter.bWechselProfil = True
                    UMRI_Pfosten(1, ptUfProf(iprofr).iIdx, iud, BS1z, BS1bldueb, BS1bld, BSpfaustlg, BS1averb, BS1akverb, _
                                BS1iverb, BS1zverb, BS1pmbld, BS1bnbld, iAnzsr, tErstRechte, False, _
                                False, True, False)
                    gtSchalter.bWechselProfil = False

                Case 5     '- Flügel -'
                    ' For wing and coupling outlines, the field number is taken from piFeldNr at
                    ' the entry's position, so piFeldNr needs entries for every position in use.
                    UMRI_Fluegel(1, 1, piFeldNr(ptUfProf(iprofr).iLage), ptUfProf(iprofr).iIdx, BS1felds, BS1prs,
                                 BS1averb, BS1akverb, iAnzsr, tErstRechte, False, True)

                Case 4    '- Leiste -'
                    UMRI_Einleger(1, 1, 1, ptUfProf(iprofr).iIdx, BS1fz, BS1bldfelds,
                                  BS1felds, BS1einl, BS1zuseinl, BS1sprmeinl, BS1iverb, BS1einlgehr, iAnzsr, tErstRechte,
                                  False)

                Case 7, 14    '- Einleger -'
                    UMRI_Einleger(0, 1, 1, ptUfProf(iprofr).iIdx, BS1fz, BS1bldfelds,
                                  BS1felds, BS1einl, BS1zuseinl, BS1sprmeinl, BS1iverb, BS1einlgehr, iAnzsr, tErstRechte,
                                  False)

                Case 8      ' Sprossen
                    UMRI_Sprosse(ptUfProf(iprofr).iIdx, iAnzsr, tErstRechte, False, 0, True)  ' tcVerw   nicht gefüllt !

                Case 9    '- Kopplung -'
                    UMRI_Kopplung(1, 1, piFeldNr(ptUfProf(iprofr).iLage), ptUfProf(iprofr).iIdx, BS1z, BS1zwbld,
                                  BS1bldupd, _
                                  BS1koppueb, BS1koppteil, BS1koppkoord, BS1koppfeld, iAnzsr, tErstRechte)
            End Select

            ' When the first side is typed a or i, the side returned as the right side has its
            ' type switched between a and i.
            If InStr("ai", tErstRechte(1).sTyp) > 0 Then
                iblumar = UMRI_ALLG_IndexRechteSeite(iAnzsr, tErstRechte, 1)
                If tErstRechte(iblumar).sTyp = "a" Then
                    tErstRechte(iblumar).sTyp = "i"
                Else
                    tErstRechte(iblumar).sTyp = "a"
                End If
            End If

            '
            ' Fläche ermitteln
            '
            If ptUfProf(iprofr).iWas <> 6 AndAlso ptUfProf(iprofr).iWas <> 10 AndAlso ptUfProf(iprofr).iWas <> 11 Then

                ' Kinds 6, 10 and 11 add no area. For the other kinds, an outline that starts with
                ' a side of type k is measured as a circular part, and any other outline goes
                ' through the split or is measured whole.
                If tErstRechte(1).sTyp = "k" Then
                    rFlaeche = UfWertProfil_Qm_Kreis(pbSchnittAE, ptSchnittAE, igr, tRechte, iAnzsr, tErstRechte)
                Else
                    Select Case ptUfProf(iprofr).iWas
                        ' Kinds 1 to 4, 12 and 13 are always cut to the section. The other kinds
                        ' are cut only when piWas is 1; otherwise the whole outline is measured,
                        ' with igr set to iAnzsr.
                        Case 1 To 4, 12, 13
                            UfWertProfil_Qm_Teil(iLage, pbSchnittAE, ptSchnittAE, igr, tRechte, iAnzsr, tErstRechte)
                        Case Else
                            If piWas = 1 Then
                                '   Wenn der (MBB-)U_Werte-Vorgang die Teilungsparameter auch projiziert,
                                '   kann die Rahmen-/Flügelteilung durchgeführt werden
                                UfWertProfil_Qm_Teil(iLage, pbSchnittAE, ptSchnittAE, igr, tRechte, iAnzsr, tErstRechte)
                            Else
                                '   und kann die Projektion der Teilungsparameter nicht übernommen werden, so wird das Eckteil (gilt insbesondere für Konstruktion) des
                                '   Rahmens / Flügels verwendet.
                                igr = iAnzsr
                                tRechte = tErstRechte
                            End If
                    End Select
                    rFlaeche = UfWertProfil_Qm_ErmittleFlaeche(igr, tRechte)
                    '
                    '   Füllungen unterscheiden sich in Ihrer Fläche, da sich am Überschlag auch
                    '   die Spaltmasse auswirken. Daher sollen alle Formen eines Einlegers
                    '   aufsummiert werden.
                End If
                ' The areas of all entries are summed, so several shapes of one insert each add
                ' their share.
                rFlAll = rFlAll + rFlaeche
            End If
        Next iprofr

        UfWertProfil_Qm = rFlAll
        csFehlerzeile = iFehlerzeileAlt
    End Function

    ''' <summary>
    ''' Orders entries 1 to iAnzFeld ascending by start y for codes 16 and 64, and by start x for 32
    ''' and 128; other codes leave the order as it is. Each pair i&lt;j is compared and swapped when
    ''' out of order, so y values 30, 10, 20 become 10, 30, 20 and then 10, 20, 30.
    ''' </summary>
    Public Sub UfWertProfil_SortiereGerade(ByRef ptIndexAnlf As IndexAnliegendeFelderErf, ByRef ptAnlFeld() As AnliegendeFelderErf)

        Dim iAFr1, iAFr2 As Short

        Const csFehlerzeilenOffset = 6217130
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = csFehlerzeilenOffset

        Select Case ptIndexAnlf.iSortLage
            Case 16, 64
                For iAFr1 = 1 To ptIndexAnlf.iAnzFeld - 1
                    For iAFr2 = iAFr1 + 1 To ptIndexAnlf.iAnzFeld
                        If ptAnlFeld(iAFr1).tKoord.ay > ptAnlFeld(iAFr2).tKoord.ay Then
                            Swap(ptAnlFeld(iAFr1), ptAnlFeld(iAFr2))
                        End If
                    Next iAFr2
                Next iAFr1
            Case 32, 128
                For iAFr1 = 1 To ptIndexAnlf.iAnzFeld - 1
                    For iAFr2 = iAFr1 + 1 To ptIndexAnlf.iAnzFeld
                        If ptAnlFeld(iAFr1).tKoord.ax > ptAnlFeld(iAFr2).tKoord.ax Then
                            Swap(ptAnlFeld(iAFr1), ptAnlFeld(iAFr2))
                        End If
                    Next iAFr2
                Next iAFr1
        End Select
        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Adds the frame/bar segments given in piIdNr(1 to piAnzId) to the adjoining-field list as
    ''' entries with field number 0, turns each segment to the sort direction, and re-sorts the
    ''' whole list.
    ''' </summary>
    Public Sub UfWertProfil_Bockseiten(piAnzId As Short, ByRef piIdNr() As Short, _
                        ByRef ptIdxAnlf As IndexAnliegendeFelderErf, ByRef ptAnlf() As AnliegendeFelderErf)

        Dim idr As Short

        Const csFehlerzeilenOffset = 6217132
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = csFehlerzeilenOffset

        For idr = 1 To piAnzId
            ' Entries are appended after any that are already present, and the count in ptIdxAnlf
            ' is the last used index.
            ptIdxAnlf.iAnzFeld = ptIdxAnlf.iAnzFeld + 1
            ReDim Preserve ptAnlf(ptIdxAnlf.iAnzFeld)
            Initialize(ptAnlf)
            ptAnlf(ptIdxAnlf.iAnzFeld).iFeldNr = 0
            ptAnlf(ptIdxAnlf.iAnzFeld).iFeldSeite = piIdNr(idr)
            ' The coordinates are cloned, so the swaps below change only the copy and not
            ' BS1zwbld.
            ptAnlf(ptIdxAnlf.iAnzFeld).tKoord = BS1zwbld(piIdNr(idr)).aussen.Clone()
            Select Case ptIdxAnlf.iSortLage
                Case 16, 64
                    ' The segment is turned so that its start has the smaller y (codes 16 and 64)
                    ' or the smaller x (32 and 128). For example, ay 500 and ey 100 are stored as
                    ' ay 100 and ey 500, which is the start value the sort uses.
                    If BS1zwbld(piIdNr(idr)).aussen.ay > BS1zwbld(piIdNr(idr)).aussen.ey Then
                        Swap(ptAnlf(ptIdxAnlf.iAnzFeld).tKoord.ax, ptAnlf(ptIdxAnlf.iAnzFeld).tKoord.ex)
                        Swap(ptAnlf(ptIdxAnlf.iAnzFeld).tKoord.ay, ptAnlf(ptIdxAnlf.iAnzFeld).tKoord.ey)
                    End If
                Case 32, 128
                    If BS1zwbld(piIdNr(idr)).aussen.ax > BS1zwbld(piIdNr(idr)).aussen.ex Then
                        Swap(ptAnlf(ptIdxAnlf.iAnzFeld).tKoord.ax, ptAnlf(ptIdxAnlf.iAnzFeld).tKoord.ex)
                        Swap(ptAnlf(ptIdxAnlf.iAnzFeld).tKoord.ay, ptAnlf(ptIdxAnlf.iAnzFeld).tKoord.ey)
                    End If
            End Select
        Next idr
        ' The sort covers every entry in the list, including those present before this call.
        UfWertProfil_SortiereGerade(ptIdxAnlf, ptAnlf)
        csFehlerzeile = iFehlerzeileAlt
    End Sub

End Module
