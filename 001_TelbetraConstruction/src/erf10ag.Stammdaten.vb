Option Explicit On
#Region "Imports"

Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.StdRollladen
Imports Telbetra.Construction.Services.Outgoing
Imports Telbetra.Construction.Text
Imports Telbetra.Framework

#End Region ' Imports

Partial Public Module erf10ag
#Region "3 Rahmendaten lesen und berechnen"
    ''' <summary>
    ''' piWas is a bit set: 1 reads and checks the data, 2 computes fittings and construction, 4
    ''' marks a re-read. With piWas = 3 both parts run and the readers get 0. With piWas = 5 only
    ''' reading runs and the readers get 5.
    ''' </summary>
    Public Sub AUFT_LesenUndBerechnenPosition(ByVal piWas As Short)
        Dim lsFehlerzeileAlt As Integer
        Dim liInd As Short
        Dim liWieder As Short
        Dim lbWieder As Boolean
        Dim lfzeit As Single
        Dim lsKbez As String
        Dim liSystem(0 To 2) As String
        lsFehlerzeileAlt = csFehlerzeile
        csFehlerzeile = 6401012
        lsKbez = String.Empty
        ' All three system slots start empty. Slot 0 is never filled here, so VTMB_Ablauf always
        ' gets an empty string there.
        Utility.Initialize(liSystem, String.Empty)
        ' Rahmendaten lesen und berechnen
        If (piWas And 1) > 0 Then
            ' Kopfdaten und Position einlesen
            lfzeit = CSng(DateAndTime.Timer)
            ' On a re-read the readers get the whole piWas value, not just bit 4; otherwise they
            ' get 0.
            If (piWas And 4) > 0 Then
                liWieder = piWas
            Else
                liWieder = 0
            End If
            ' The Unicode document flag selects the reader; both variants get the same argument.
            If gtDaten67.bUnicodeBeleg Then
                KDIP_einlesen(liWieder)
            Else
                KDIPX_einlesen(liWieder)
            End If
            ' Keeps the handle position as read in sGriffsitzErf for entries 1 to BSz.feldupd;
            ' nothing is copied when that count is below 1.
            For liInd = 1 To BSz.feldupd
                BSfeldupd(liInd).sGriffsitzErf = BSfeldupd(liInd).sGriffsitz.Value
            Next
            ' Timer counts seconds since midnight, so the logged difference is in seconds; lfzeit
            ' is a Single, which costs precision late in the day.
            Loggen("Zeit KDIPeinlesen: " & CStr(DateAndTime.Timer - lfzeit))
            ' Fuellung einlesen und pruefen
            lfzeit = CSng(DateAndTime.Timer)
            If (piWas And 4) > 0 Then
                liWieder = piWas
            Else
                liWieder = 0
            End If
            With CSaftmerk
                ' Clears a gstatus flag through ALLG_SetzeBit before the filling readers run, so
                ' they start from a reset state.
                ALLG_SetzeBit(.gstatus, 193, 0)
                If gtDaten67.bUnicodeBeleg Then
                    KDIP_einlesenFuellung(liWieder)
                Else
                    KDIPX_einlesenFuellung(liWieder)
                End If
            End With
            Loggen("Zeit KDIPeinlesenFuellung: " & CStr(DateAndTime.Timer - lfzeit))
            If xiFehlanz > 0 Then
                ' Collected errors are evaluated only when merkmal2 bit 8 or merkmal3 bit 4 is
                ' set, or in program mode 2.
                If (Asc_C(CSaftmerk.merkmal2) And 8) > 0 Or (Asc_C(CSaftmerk.merkmal3) And 4) > 0 Or xiProgramm = 2 Then
                    ALLG_FEHL_auswerten(0)
                Else
                    ' Fehler loeschen und beim Durchlauf Status 1 id 04 auswerten
                    xiFehlanz = 0
                    ' Otherwise the errors are discarded. The routine returns early with the error
                    ' line restored, so the geometry check and the fittings pass are skipped.
                    ALLG_FEHL_Direktmeldungloeschen(-1)
                    csFehlerzeile = lsFehlerzeileAlt
                    Exit Sub
                End If
            End If
            ' Geometrie oder Materialaenderungen seit letzter Abfrage??
            If (Asc_C(CSaftmerk.gstatus) And 32) = 32 Then
                ' When gstatus bit 32 signals geometry or material changes, gstatus bit 1 is set;
                ' otherwise merkmal6 bit 64 is set.
                ALLG_SetzeBit(CSaftmerk.gstatus, 1, 1)
            Else
                ALLG_SetzeBit(CSaftmerk.merkmal6, 64, 1)
            End If
            ' Tangentialen Uebergang aufgrund der Hoehen pruefen
            UMR_tangentialerUebergang()
            If (anzprs > 0) Then
                ' Profilsumme berechnen und Anschlaege pruefen
                PRS_identitaet(-1)
                ' Profile sums and stops are computed only when profiles are present (anzprs > 0).
                ' With none, both counters are forced to 1 instead.
                VPAW_ablauf(0)
            Else
                CSanzweb = 1
                CSanzseb = 1
            End If
        End If

        ' Beschlaege und Konstruktion berechnen
        If (piWas And 2) > 0 Then
            ' Fittings are computed only while gstatus bit 32 is set. Without it, bit 2 of piWas
            ' has no effect.
            If (Asc_C(CSaftmerk.gstatus) And 32) = 32 Then
                liSystem(1) = "ULAZPBVTF"
                ' Wood-aluminium elements get a second system list, so fittings for the aluminium
                ' side are computed as well.
                If (CSaftmerk.material.IsWoodAluminum) = True Then 'holzalu? ja->auch Beschlaege fuer den alu-bereich
                    liSystem(2) = "LAZPBVTF"
                End If
                ' The user's fitting-status-at-end setting is switched off only while VTMB_Ablauf
                ' runs and is then restored, so the caller sees it unchanged.
                lbWieder = gtBenutzer.bStatusBeschlagBeiEnde
                gtBenutzer.bStatusBeschlagBeiEnde = False
                lfzeit = CSng(DateAndTime.Timer)
                VTMB_Ablauf(1, liSystem, True)
                Loggen("Zeit VTMBablauf: " & CStr(DateAndTime.Timer - lfzeit))
                ALLG_SetzeBit(CSaftmerk.aktion, 8, 0)
                gtBenutzer.bStatusBeschlagBeiEnde = lbWieder
                If xiFehlanz > 0 Then
                    ALLG_FEHL_auswerten(0)
                End If
                ' The identity check of the finished filling runs only in program mode 1.
                If xiProgramm = 1 Then FertigfuellungAufIdentitaetPruefen()
            End If
        End If

        csFehlerzeile = lsFehlerzeileAlt
    End Sub

#End Region ' " 3 Rahmendaten lesen und berechnen "

#Region "4 Alle Stammdaten lesen "
    ''' <summary>
    ''' Resolves the roller shutter system from CSaftmerk.rolladen. When the pointer is not
    ''' positive, no shutter data is changed. Case, curtain and operating systems are read only
    ''' under one of the two shutter licences. Strap height and connection pointers are set for any
    ''' found system.
    ''' </summary>
    Public Sub AUFT_LesenStammdatenRolladen(ByRef piDummy As Short)
        Dim lsFehlerzeile_Alt As Integer
        Dim lsBezEinstellwinkel As String
        Dim liIdx As Short
        Dim leRGBDatenBasis As Gateways.StdRollladen.[Global].KastenRGBResult
        Dim lsKastenKbez As String
        ' moegliche Standard-Rolladendaten lesen
        lsFehlerzeile_Alt = csFehlerzeile
        csFehlerzeile = 6401014
        lsBezEinstellwinkel = String.Empty
        If gbNeueRollladenStammdaten Then
            ' Mind eine At-Kasten-Tabelle vorhanden ?
        End If
        With CSaftmerk
            .iPtrRolladensystem = STDRV_Rolladensystem(1, CSaftmerk.rolladen.Value)
            If .iPtrRolladensystem > 0 Then
                If SingletonBase(Of LicenseData, Lazy(Of LicenseData)).Instance.RollerShutterDetailProfile Or SingletonBase(Of LicenseData, Lazy(Of LicenseData)).Instance.RollerShutter Then
                    If (gbNeueRollladenStammdaten) = True Then
                        ' RGB-Kasten wieder lesen
                        leRGBDatenBasis = StdRollladenKastenRGBService.Execute(.sHerstellerRollladen, Right("000" & LTrim(Str(CSaftmerk.iRollAusfuehrung(2))), 4))
                        ' A failed call leaves iRGBKasten as it was. A missing RGB or a blank red
                        ' value clears only the flag in slot 0, and slots 1 to 3 keep old values.
                        If leRGBDatenBasis.CallReturn = True Then
                            If Not leRGBDatenBasis.RGB Is Nothing AndAlso Trim$(leRGBDatenBasis.RGB.Rot) <> "" Then
                                .iRGBKasten(0) = 1
                                .iRGBKasten(1) = CShort(StringTools.Val(leRGBDatenBasis.RGB.Rot))
                                .iRGBKasten(2) = CShort(StringTools.Val(leRGBDatenBasis.RGB.Gruen))
                                .iRGBKasten(3) = CShort(StringTools.Val(leRGBDatenBasis.RGB.Blau))
                            Else
                                .iRGBKasten(0) = 0
                            End If
                        End If
                        ' The same lookup is made for the cover colour, keyed by
                        ' iRollAusfuehrung(3) and written to iRGBKastenBlende.
                        leRGBDatenBasis = StdRollladenKastenRGBService.Execute(.sHerstellerRollladen, Right("000" & LTrim(Str(CSaftmerk.iRollAusfuehrung(3))), 4))
                        If leRGBDatenBasis.CallReturn = True Then
                            If Not leRGBDatenBasis.RGB Is Nothing AndAlso Trim$(leRGBDatenBasis.RGB.Rot) <> "" Then
                                .iRGBKastenBlende(0) = 1
                                .iRGBKastenBlende(1) = CShort(StringTools.Val(leRGBDatenBasis.RGB.Rot))
                                .iRGBKastenBlende(2) = CShort(StringTools.Val(leRGBDatenBasis.RGB.Gruen))
                                .iRGBKastenBlende(3) = CShort(StringTools.Val(leRGBDatenBasis.RGB.Blau))
                            Else
                                .iRGBKastenBlende(0) = 0
                            End If
                        End If
                    End If
                    STDRV_Kastensystem(False, .sKastenSystem.Value, "X", False, False, True, False, 0)
                    lsKastenKbez = RTrim$(.sKasten.Value)
                    ' Linear search for the first case whose trimmed code matches. Without a
                    ' match, iPtrKasten and the delivery type keep their previous values.
                    For liIdx = 1 To SRSz.iKasten
                        If RTrim$(SRSkasten(liIdx).sKbez) = lsKastenKbez Then
                            BSrollallg(1).iPtrKasten = liIdx
                            BSrollallg(1).iLieferArtKasten = CSaftmerk.iLieferArt(8)
                            Exit For
                        End If
                    Next liIdx
                    STDRV_Panzersystem(False, .sPanzerSystem.Value, "X", False, True, False, 0)
                    BSrollallg(1).iPtrBedienSystem = STDRV_Bediensystem(False, .sBediensystem.Value, False, True, False)
                End If
                BSrollallg(1).iBedienSeite = CSaftmerk.iBedienSeite
                ' "=" binds tighter than "And", so this holds when merkmal9 bit 32 is set and
                ' aktion3 bit 128 is clear.
                If CBool((Asc_C(CSaftmerk.merkmal9)) And 32) And CBool((Asc_C(CSaftmerk.aktion3)) And 128) = False Then
                    ' Kundenbedienungstyp: der Bediener ist einstellbar
                    If gtDaten67.bBedienSeiteNachWahl = True Then
                        ' An operating side other than 1 or 2 leaves eGurthoehe unchanged; side 1
                        ' uses rollmasse(4) and side 2 uses rollmasse(5).
                        If BSrollallg(1).iBedienSeite = 1 Then
                            BSrollallg(1).eGurthoehe = CSaftmerk.rollmasse(4)
                        ElseIf BSrollallg(1).iBedienSeite = 2 Then
                            BSrollallg(1).eGurthoehe = CSaftmerk.rollmasse(5)
                        End If
                    Else
                        ' Standardpanzerdaten
                        BSrollallg(1).eGurthoehe = CSaftmerk.rollmasse(4)
                    End If
                Else
                    ' Standardpanzerdaten - Bedienseite ist schon festgelegt
                    If BSrollallg(1).iBedienSeite = 1 Then
                        BSrollallg(1).eGurthoehe = CSaftmerk.rollmasse(4)
                    ElseIf BSrollallg(1).iBedienSeite = 2 Then
                        BSrollallg(1).eGurthoehe = CSaftmerk.rollmasse(5)
                    End If
                End If
                ' The clear frame size is taken from the minimum clear size of the resolved
                ' shutter system.
                CSaftmerk.eLichteRahmen = SRSsys(CSaftmerk.iPtrRolladensystem).eMinLichte
                CSaftmerk.iPtrAnsOben = STDRV_RolladenAnschlussOben(CSaftmerk.rollanoben.Value, True)
                CSaftmerk.iPtrAnsUnten = STDRV_RolladenAnschlussUnten(CSaftmerk.rollanunten.Value, True)
            End If
        End With
        csFehlerzeile = lsFehlerzeile_Alt
    End Sub

    ''' <summary>
    ''' Reads standard master data by material and then always reads the shutter and blind/screen
    ''' data. psNutFalz is passed by reference to STDH_Variantendaten, which runs only for wood
    ''' material and only when the call is not a direct one from data entry.
    ''' </summary>
    Public Sub AUFT_LesenStandardStammdaten(ByRef psNutFalz() As String)
        Dim lsFehlerzeileAlt As Integer
        Dim liInd As Short
        Dim liIdxObj As Short
        Dim liRc As Short
        Dim lsKbez As String
        Dim lsNutFalz As String

        lsFehlerzeileAlt = csFehlerzeile
        csFehlerzeile = 6401016
        lsKbez = String.Empty
        lsNutFalz = String.Empty
        If gbKommeAusErfassung = True Then
            ' Scheiben 1. Raum
            If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
                For liInd = 1 To 2
                    ' Strings compare against eleven spaces, so a blank field of up to eleven
                    ' characters is skipped and no glazing pointer is set.
                    If (CSaftmerk.vgltab(liInd) > Space(11)) Then
                        lsKbez = Trim$(CSaftmerk.vgltab(liInd).Value)
                        gtSpezDat.iPtrVgTab(liInd) = STDK_Verglasung(lsKbez, True)
                    End If
                Next
            End If
            If CSaftmerk.material.IsAluminumOrPlasticsOrWoodAluminiumOrAluPlus AndAlso SSKvorbeleg(1).bBogenAlsU Then
                ' 07.02.2018 D20322 Biegeteilberechnung aktivieren.
                gtSpezDat.bBiegeteilberechnung = True
            End If
        End If

        If CSaftmerk.material.IsAluminumOrPlasticsOrWoodAluminiumOrAluPlus Then
            ' grds aus bkd1
            If gbAuswertungAusErfassungDirectCall = False Then
                ' 20.07.2017 D18686 Profilgruppe (1) Serie (2) muss aus den Grundprofildaten stammen
                STDK_PruefeProfilGruppeSerie()
                STDK_GrdAusfDaten()
                STDK_BestellNrGenerierung()
                For liIdxObj = 2 To 4
                    STDK_PaletteDrucktext(liIdxObj)
                Next liIdxObj
                STDK_ManuelleGrdRGB()
            End If
            If gtVerglGrdDat.bStammdatenInitialisieren(0) = True Then
                STDK_Speziell()
            End If
            If SSKvorbeleg(1).bBogenAlsU Then
                gtSpezDat.bBiegeteilberechnung = True ' Biegeteilberechnung aktivieren.
            End If
            SSKz.iIdxRsys = STDK_Rahmensystem(CSaftmerk.bldkunst, False, False, CSaftmerk.sAluPlusVar(0))
            If xiFehlanz > 0 Then ALLG_FEHL_auswerten(0)
            If gbAuswertungAusErfassungDirectCall = False Then
                AUFT_EvSystemePruefen()
            End If

            ' Standardfluegelsysteme
            If CSaftmerk.material.IsWoodAluminum = False Then
                ' For sash system reading, program mode 1 sets the read-standard flag and other
                ' modes suppress status-4 errors. Both flags are cleared again afterwards.
                If xiProgramm = 1 Then
                    gtDaten67.bLeseStandard = True
                Else
                    gtSchalter.bKeinFehlerBeiStatus4 = True
                End If
                For liInd = 1 To 2
                    ' A sash slot whose code is empty keeps its previous system index.
                    If Len(CSaftmerk.flgkunst(liInd)) > 0 Then
                        gtDaten67.iStdFlgSysK(liInd) = STDK_Fluegelsystem(CSaftmerk.flgkunst(liInd), False, CSaftmerk.sAluPlusVar(liInd))
                    End If
                Next

                gtDaten67.bLeseStandard = False
                gtSchalter.bKeinFehlerBeiStatus4 = False
            End If

            If CSaftmerk.material.IsWoodAluminum = False Then
                ' Scheiben
                For liInd = 1 To 2
                    If (CSaftmerk.vgltab(liInd) > Space(11)) Then
                        lsKbez = Trim$(CSaftmerk.vgltab(liInd).Value)
                        gtSpezDat.iPtrVgTab(liInd) = STDK_Verglasung(lsKbez, True)
                    End If
                Next
            End If
        End If

        ' Rahmensystem
        If CSaftmerk.material.IsWoodOrWoodAluminum = True Then
            ' Reads the wood frame system and its four longitudinal profiles. Errors are evaluated
            ' and the read is repeated until the evaluation returns 0 or program mode is 2.
            ' Without errors the loop ends at once.
            Do
                SSHz.iIdxRsys = STDH_systemlesen(Trim$(CSaftmerk.bldholz.Value), False, False)
                For liInd = 1 To 4
                    SSHblds(SSHz.iIdxRsys).aptr(liInd) = STDH_Laengsprofil(21, CSaftmerk.aprofil(liInd))
                Next

                If xiFehlanz = 0 Then
                    Exit Do
                End If
                ALLG_FEHL_auswerten(liRc)
            Loop Until liRc = 0 Or xiProgramm = 2

            If gbAuswertungAusErfassungDirectCall = False Then
                AUFT_EvSystemePruefen()
            End If
            ' Standardfluegelsysteme
            gtDaten67.bLeseStandard = True
            For liInd = 1 To 2
                If Len(CSaftmerk.flgholz(liInd)) > 0 Then
                    gtDaten67.iStdFlgSysH(liInd) = STDH_flgsystemlesen("F", CSaftmerk.flgholz(liInd), False, liInd)
                End If
            Next
            ' When a wood-aluminium element uses the same wood sash on both sides, slot 2 takes
            ' the system index already held in slot 1.
            If CSaftmerk.material.IsWoodAluminum And CSaftmerk.flgholz(1) = CSaftmerk.flgholz(2) Then
                gtDaten67.iStdFlgSysK(2) = gtDaten67.iStdFlgSysK(1)
            End If
            gtDaten67.bLeseStandard = False
            STDH_Segmentdaten(-1)
            STDH_Falzwechseltabelle()
            If gbAuswertungAusErfassungDirectCall = False Then
                STDH_Variantendaten(psNutFalz)
            End If
            ' Profile bar data is read only when initialisation flag 5 is set and the call is not
            ' a direct one.
            If gtVerglGrdDat.bStammdatenInitialisieren(5) = True AndAlso gbAuswertungAusErfassungDirectCall = False Then
                STMP_Allgemein()
                STMP_SprossenTypen()
            End If
        End If

        ' Bearbeitungssysteme fuer Sprossensysteme
        If CSaftmerk.material.IsAluPlus Then
            ' Processing systems for glazing bar systems are read only for AluPlus.
            AUFT_BearbeitungsSysteme()
        End If
        ' Rolladen
        AUFT_LesenStammdatenRolladen(-1)
        ' Jalousie / Fliegengitter
        AUFT_LesenStammdatenJalousieFliegengitter()
        If gbAuswertungAusErfassungDirectCall = False Then
            AUFT_LesenFModi()
        End If
        If xiFehlanz > 0 Then
            ' Here errors are evaluated when merkmal2 bit 8 is clear, unlike the position routine,
            ' which evaluates when that bit is set. Otherwise the errors are discarded as there.
            If (Asc_C(CSaftmerk.merkmal2) And 8) = 0 Or (Asc_C(CSaftmerk.merkmal3) And 4) > 0 Or xiProgramm = 2 Then
                ALLG_FEHL_auswerten(0)
            Else
                ' Fehler loeschen und beim Durchlauf Status 1 id 04 auswerten
                xiFehlanz = 0
                ALLG_FEHL_Direktmeldungloeschen(-1)
            End If
        End If
        csFehlerzeile = lsFehlerzeileAlt
    End Sub


#End Region ' 4 Alle Stammdaten lesen

#Region "4.3 Alle Stammdaten lesen Jalousie/Fliegengitter"
    ''' <summary>
    ''' Resolves venetian blind data when iVorhAnbaute bit 2 is set, and insect screen data when bit
    ''' 4 is set. Only a positive system index leads to reading finish, operating type and colours.
    ''' </summary>
    Public Sub AUFT_LesenStammdatenJalousieFliegengitter()
        Dim lsFehlerzeileAlt As Integer
        lsFehlerzeileAlt = csFehlerzeile
        csFehlerzeile = 6401018

        If (gtDaten67.iVorhAnbaute And 2) > 0 Then
            BSallgJ(0).iSys = STDJ_System(CSaftmerk.sSystemJ)
            ' in STDJ_System kann das funktionierende System bereits
            ' so korrigiert werden, dass keine Faelschliche Fehlermeldung
            ' auftritt
            If BSallgJ(0).iSys > 0 Then
                ' These pointers are written only for a found system. With index 0 they keep their
                ' earlier values.
                BSallgJ(0).iSysAusf = STDJ_SystemAusf(CSaftmerk.sSystemAusfJ)
                BSallgJ(0).iBedArt = STDJ_BedienArt(CSaftmerk.sBedienArtJ)
                BSallgJ(0).iAusfLamGew = STDJ_Farbe(CSaftmerk.sLamellenFarbe)
            End If
        End If
        If (gtDaten67.iVorhAnbaute And 4) > 0 Then
            BSallgF(0).iSys = STDF_System(CSaftmerk.sSystemF)
            ' in STDF_System kann das funktionierende System bereits
            ' so korrigiert werden, dass keine Faelschliche Fehlermeldung
            ' auftritt
            If BSallgF(0).iSys > 0 Then
                BSallgF(0).iSysAusf = STDF_SystemAusf(CSaftmerk.sSystemAusfF)
                BSallgF(0).iBedArt = STDF_BedienArt(CSaftmerk.sBedienArtF)
                ' The fabric colour goes into iAusfLamGew, the field used for slat colour on the
                ' blind, and the rail colour goes into iAusfSch.
                BSallgF(0).iAusfLamGew = STDF_Farbe(CSaftmerk.sGewebeFarbe)
                BSallgF(0).iAusfSch = STDF_Farbe(CSaftmerk.sSchienenFarbe)
            End If
        End If
        csFehlerzeile = lsFehlerzeileAlt
    End Sub

#End Region ' " 4.3 Alle Stammdaten lesen Jalousie/Fliegengitter "

End Module
