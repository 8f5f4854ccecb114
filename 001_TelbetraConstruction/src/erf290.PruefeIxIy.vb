' Gathers reinforcement data for one glass side and registers the elements to be reinforced in the
' Ix and Iy lists. VSTI_InfoAusGlasseite sorts what the glass side sits on (Sprosse, field side,
' Ansatzrahmen, Blendrahmen, Pfosten, Koppelprofil, Glasleiste) into slots 0 to 2 of iWas, iIdx
' and iStdPtr of a VstInfoAusGlasseite, and sets the bit sets iZusatz and iVerb. VSTI_PruefeIx,
' VSTI_PruefeIy and VSTI_GenerelleVerstaerkung branch on those slots and bits. The two Pruefe
' routines register elements and profiles through the Aufnehmen calls and use VSTI_HoleFelder to
' find the adjoining VSTanlfeld entries. Each routine writes its own marker into the shared
' csFehlerzeile and restores the caller's value before it returns.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility

Partial Module erf290


    ''' <summary>
    ''' Fills ptInfo for glass side piIdx. Slot 0 holds the element the side belongs to (7 Sprosse,
    ''' 6 field side). Slot 1 holds the frame it sits on (4 Ansatzrahmen, 2 Blendrahmen, 5
    ''' Glasleiste). Slot 2 holds a further piece (3 Pfosten, 1 Koppelprofil, 13 Stulp add-on). The
    ''' routine ORs bits into iZusatz and iVerb and never clears them, so whatever the caller passes
    ''' in is kept.
    ''' </summary>
    Public Sub VSTI_InfoAusGlasseite(ByVal piFeldNr As Short, ByVal pbFib As Boolean, ByVal piIdx As Short, ByRef ptInfo As VstInfoAusGlasseite)
        Dim ix As Short
        Dim i As Short
        Dim izw As Short
        Dim iRol As Short
        Dim iPtrSpr As Short
        Dim iPrPtr As Short
        Dim iStulpNr As Short
        Dim iVariante As Short
        Dim iSvar As Short
        Dim iPtrSvar As Short
        Dim iGl(1) As Short

        ' Saves the caller's marker so it can be restored at the end, then sets this routine's own
        ' marker.
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6037026
        With BSglasseite(piIdx)
            ' bSenkrecht must be known first, because the iZusatz bits 1 and 2 are set only for
            ' sides that are not vertical.
            ptInfo.bSenkrecht = VSTI_Senkrecht(.sKurs, .tKoord, ptInfo.iLageLO)
        End With
        ' A urseite above 5000 holds a Sprosse pointer offset by 5000. For example, 5003 gives
        ' iPtrSpr 3.
        If BSglasseite(piIdx).urseite > 5000 Then
            '------------------------------------------------------------------------------------------
            'uebertragrahmen
            iPtrSpr = BSglasseite(piIdx).urseite - 5000
            iRol = SPR_IndexBenutzerAusHSspr(iPtrSpr)
            ix = GLAS_SprausHSpr(iPtrSpr, iRol)
            ptInfo.iWas(0) = 7
            ptInfo.iIdx(0) = ix
            i = 1
            ' If bit 128 is set in kztyp, slot 2 of the user's qptr and variante is used instead
            ' of slot 1.
            If (Asc_C(BSspr(ix).kztyp) And 128) = 128 Then i = 2
            iPrPtr = BSsprbenutzer(iRol).daten.qptr(i)
            ' When the user has no direct profile pointer, the standard pointer of its Sprosse
            ' variant is used instead.
            If iPrPtr = 0 Then
                iVariante = BSsprbenutzer(iRol).daten.variante(i)
                iPrPtr = SSKsprvar(iVariante).iStdPtr(1)
            End If
            ptInfo.iStdPtr(0) = iPrPtr
        Else
            ' Otherwise urseite is a field side index, and the field it belongs to leads through
            ' BSurfelds to the frame.
            ix = BSglasseite(piIdx).urseite
            ptInfo.iWas(0) = 6
            ptInfo.iIdx(0) = ix
            ptInfo.iStdPtr(0) = BS1felds(ix).stdptr
            iSvar = BSurfelds(BS1felds(ix).snr).snr
            ' An snr above 1000 marks an Ansatzrahmen offset by 1000. For example, 1007 means
            ' BS1prs entry 7. A lower value is used directly as a BS1bld index.
            If iSvar > 1000 Then
                '------------------------------------------------------------------------------------------
                'Ansatzrahmen
                iSvar -= 1000
                ptInfo.iWas(1) = 4
                ptInfo.iIdx(1) = iSvar
                ptInfo.iStdPtr(1) = BS1prs(iSvar).stdptr
                'liegt ein Pfosten am Ansatzrahmen
                If BS1prs(iSvar).stdptr > 5000 Then
                    '------------------------------------------------------------------------------------------
                    'Pfosten am Ansatzrahmen
                    For i = 1 To BS1z.pfu
                        ' Takes the first Pfosten whose pnr is this Ansatzrahmen. If none matches,
                        ' slot 2 keeps the value ptInfo came in with.
                        If BS1pfueb(i).pnr = iSvar Then
                            ptInfo.iWas(2) = 3
                            ptInfo.iIdx(2) = i
                            Exit For
                        End If
                    Next
                End If
            Else
                '------------------------------------------------------------------------------------------
                'Blend- bzw. Zwischenrahmen
                ptInfo.iWas(1) = 2
                ptInfo.iIdx(1) = iSvar
                ptInfo.iStdPtr(1) = BS1bld(iSvar).stdptr

                ' A Blendrahmen snr above 1000 points, less 1000, to a Koppelprofil number. The
                ' first BS1koppueb entry with that pnr is stored in slot 2.
                If BS1bld(iSvar).snr > 1000 Then
                    '------------------------------------------------------------------------------------------
                    'ansatzrahmen an Koppelprofilen
                    izw = BS1bld(iSvar).snr - 1000
                    For i = 1 To BS1kz.kpu
                        If BS1koppueb(i).pnr = izw Then
                            ptInfo.iWas(2) = 1
                            ptInfo.iIdx(2) = i
                            Exit For
                        End If
                    Next

                Else
                    'Riegel am Blendrahmen an dem unten und oben Flügel liegen müssten

                    If Not ptInfo.bSenkrecht Then
                        ' A horizontal side on a Blendrahmen whose kurs occurs in "234" (for
                        ' example "3") gets iZusatz bit 2.
                        If InStr("234", BS1bld(iSvar).kurs) > 0 Then
                            ptInfo.iZusatz = ptInfo.iZusatz Or 2
                            'mit cpa check
                            If (Asc_C(CSaftmerk.merkmal5) And 4) = 4 Then
                                ' Bit 4 needs a positive roller shutter system pointer before
                                ' SRSsys is indexed. VSTI_GenerelleVerstaerkung and VSTI_PruefeIx
                                ' test this bit to choose the Cpa handling.
                                If CSaftmerk.iPtrRolladensystem > 0 AndAlso SRSsys(CSaftmerk.iPtrRolladensystem).eVerstAb > 0 Then
                                    ptInfo.iZusatz = ptInfo.iZusatz Or 4
                                End If
                            End If

                        End If
                    End If
                End If
            End If
            ' The Riegel bit and the Glasleiste lookup apply only outside a Fib.
            If pbFib = False Then
                'Riegel am Flügel in denen unten der/die blendrahmen liegen
                'aber man derf nur die info für einen riil mitgeben -> der erste
                If ptInfo.bSenkrecht = False AndAlso InStr("670", BS1felds(ix).kurs) > 0 Then
                    ' Bit 1 marks a horizontal field side whose kurs occurs in "670".
                    ' VSTI_PruefeIy uses it to reinforce the field profile itself.
                    ptInfo.iZusatz = ptInfo.iZusatz Or 1
                End If

                'glasleisten abfragen
                If (Asc_C(BSurfelds(BS1felds(ix).snr).kz) And 128) > 0 Then
                    'wenn eine glasleiste vorhanden ist
                    izw = BSurfelds(BS1felds(ix).snr).snr - 1000
                    ' A Glasleiste overwrites slot 1, so an Ansatzrahmen or Blendrahmen found
                    ' above is replaced by the Glasleiste at BS1prs index snr - 1000.
                    ptInfo.iWas(1) = 5
                    ptInfo.iIdx(1) = izw
                    ptInfo.iStdPtr(1) = BS1prs(izw).stdptr

                    'Welche Stulpnummer hat das Profil??
                    iStulpNr = (CInt(StringTools.Val(BS1felds(ix).kurs)) + 1) \ 2
                    iSvar = BSfeldupd(piFeldNr).iStVar(iStulpNr)
                    iPtrSvar = STDK_StulpVariante(BSfeldueb(piFeldNr).fsys(1), iSvar, True, False)
                    ' Only a Stulp variant with an add-on pointer fills slot 2 with kind 13.
                    ' VSTI_PruefeIx and VSTI_PruefeIy read iIdx(2) > 0 as the sign that it exists.
                    If SSKstvar(iPtrSvar).iStZusPtr > 0 Then
                        ptInfo.iWas(2) = 13
                        ptInfo.iIdx(2) = izw
                        ptInfo.iStdPtr(2) = SSKstvar(iPtrSvar).iStZusPtr
                    Else
                        ' Clearing slot 2 drops any Pfosten or Koppelprofil hit stored earlier, so
                        ' a later iIdx(2) > 0 test can only mean the Stulp add-on.
                        ptInfo.iWas(2) = 0
                        ptInfo.iIdx(2) = 0
                    End If
                End If
            End If
        End If
        '------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------
        'Kraftangriff und Reihenfolge?
        'dazu muss auch der nachfolger bzw. vorgänger der glasseite kontrolliert werden
        'prüfen ob im Glasverlauf ein Pfosten oder eine Sprosse kommt
        'Das prüfen des Vorgänger bzw. Nachfolgers muss reichen

        iGl(0) = NachfolgerGlasseite(piIdx, 0)
        ' Only the direct successor and predecessor glass sides are checked for a Pfosten or
        ' Sprosse in the glass run. The loop variable ix is reused because its earlier value is no
        ' longer needed.
        iGl(1) = VorgaengerGlasseite(piIdx)
        For ix = 0 To 1
            ' A neighbour on a Sprosse (urseite above 5000) sets iVerb bit 2.
            If BSglasseite(iGl(ix)).urseite > 5000 Then
                ptInfo.iVerb = ptInfo.iVerb Or 2
            Else
                i = BSurfelds(BS1felds(BSglasseite(iGl(ix)).urseite).snr).snr
                If i > 1000 Then
                    'iVerb = 1 -> gilt wenn es ein feld oder ein blendrahmen ist der verstaerkt wird
                    'iVerb = 2 -> gilt wenn es eine sprosse ist die verstaerkt wird
                    i -= 1000
                    ' A neighbour on an Ansatzrahmen profile sets iVerb bit 1 only when bit 32 of
                    ' the profile's kz is clear.
                    If (Asc_C(BS1prs(i).kz) And 32) = 0 Then
                        ptInfo.iVerb = ptInfo.iVerb Or 1
                    End If
                End If
            End If
        Next
        csFehlerzeile = iFehlerzeile
    End Sub

    ''' <summary>
    ''' Adds the pair (piWas, piIdx) to the VSTgenerell pool unless an equal pair is already there.
    ''' The linear scan keeps the pool free of duplicates, and entries occupy indexes 1 to
    ''' VSTz.iGenerell.
    ''' </summary>
    Public Sub VSTI_GenerelleVerstaerkungAufnehmen(ByVal piWas As Short, ByVal piIdx As Short)

        Dim id As Short

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6037028
        For id = 1 To VSTz.iGenerell
            If VSTgenerell(id).iWas = piWas AndAlso VSTgenerell(id).iIdx = piIdx Then
                'genannte idx ist bereits in der liste vorhanden
                csFehlerzeile = iFehlerzeile
                ' The early exit has to restore the marker too, because the normal restore at the
                ' end is skipped.
                Exit Sub
            End If
        Next id
        'die genannte idx bis jetzt noch nicht im generellem pool, aufnehmen
        VSTz.iGenerell += 1
        ' ReDim Preserve grows the array by one and keeps existing entries, so index iGenerell is
        ' the new slot.
        ReDim Preserve VSTgenerell(VSTz.iGenerell)
        Call Initialize(VSTgenerell)
        VSTgenerell(VSTz.iGenerell).iWas = piWas
        VSTgenerell(VSTz.iGenerell).iIdx = piIdx
        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Returns True when the element needs continuous reinforcement, based on iZusatz, iVerb and
    ''' slot 2 from VSTI_InfoAusGlasseite and the SSKvorbeleg(1) switches. Any piWas other than 2, 4
    ''' or 11 returns False.
    ''' </summary>
    Public Function VSTI_GenerelleVerstaerkung(ByVal pbFib As Boolean, ByVal piWas As Short, ByVal piIdx As Short, ByRef ptInfo As VstInfoAusGlasseite) As Boolean

        'Build a function which will return true if the Element needs continous reinf. see bug CDBNET-185

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6037030
        Dim bRueckgabeWert As Boolean = False
        Dim varHelper As Short

        With ptInfo
            Select Case piWas

                Case 2
                    ' Glasseite an Blendrahmen
                    If (.iZusatz And 4) > 0 Then
                        ' Glasseite an Blendrahmen, mit Cpa-Verbindung
                        varHelper = BS1bld(piIdx).snr
                        ' When the Blendrahmen has Aufdopplungen, those are registered in the
                        ' generell pool, but the result is not set here. Control then falls
                        ' through to the iVerb checks below.
                        If BS1zwbld(varHelper).anzaufd > 0 Then
                            VSTI_GenerelleVerstaerkung_Aufdopplung(varHelper)
                        ElseIf AbstandAnachB(BS1bld(piIdx).aussen.ax, BS1bld(piIdx).aussen.ay,
                                             BS1bld(piIdx).aussen.ex, BS1bld(piIdx).aussen.ey) >= SRSsys(CSaftmerk.iPtrRolladensystem).eVerstAb Then
                            'Die glasseite eines blendrahmens an der  rolladenführung wird immer verstärkt
                            bRueckgabeWert = True
                            ' The outer line is at least eVerstAb long, for example 1200 against
                            ' 1000, so the result is True. Exit Select skips the iVerb checks.
                            Exit Select
                        End If
                    End If

                    ' iVerb bit 2 (Sprosse neighbour) counts only inside a Fib. Bit 1
                    ' (Ansatzrahmen neighbour) and a Koppel Ansatzrahmen in slot 2 count in both
                    ' cases.
                    If pbFib AndAlso (.iVerb And 2) > 0 AndAlso SSKvorbeleg(1).bSprVerstaerktBld Then
                        ' Glasseite an einer Sprosse (im Rahmen) verbunden
                        bRueckgabeWert = True
                    ElseIf (.iVerb And 1) > 0 AndAlso SSKvorbeleg(1).bPfRiVerstaerktBld Then
                        ' Glasseite an einem Blendrahmen (im Flügel) verbunden
                        bRueckgabeWert = True
                    ElseIf .iWas(2) = 1 AndAlso SSKvorbeleg(1).bBldAnKoppVerstaerken Then
                        ' Glasseite an einem Ansatzrahmen an einem Koppelprofil verbunden
                        bRueckgabeWert = True
                    End If
                ' Uses the Pfosten/Riegel switches of SSKvorbeleg instead of the Blendrahmen ones
                ' used for kinds 2 and 11.
                Case 4   ' Ansatzrahmen
                    If pbFib AndAlso (.iVerb And 2) > 0 AndAlso SSKvorbeleg(1).bSprVerstaerktPfRi Then
                        ' Glasseite an einer Sprosse (im Ansatzrahmen) verbunden
                        bRueckgabeWert = True
                    ElseIf (.iVerb And 1) > 0 AndAlso SSKvorbeleg(1).bPfRiVerstaerktPfRi Then
                        ' Glasseite an einen Ansatzrahmen Pfosten/Riegel verbunden
                        bRueckgabeWert = True
                    End If
                ' Kind 11 uses the same Blendrahmen switches as kind 2 but skips the Cpa and
                ' Koppel checks.
                Case 11 'Ansatzrahmen an Blendrahmen
                    If pbFib AndAlso (.iVerb And 2) > 0 AndAlso SSKvorbeleg(1).bSprVerstaerktBld Then
                        ' Glasseite an einer Sprosse (im Ansatzrahmen) verbunden
                        bRueckgabeWert = True
                    ElseIf (.iVerb And 1) > 0 AndAlso SSKvorbeleg(1).bPfRiVerstaerktBld Then
                        ' Glasseite an einen Ansatzrahmen Pfosten/Riegel verbunden
                        bRueckgabeWert = True
                    End If

            End Select
        End With

        VSTI_GenerelleVerstaerkung = bRueckgabeWert
        csFehlerzeile = iFehlerzeile

    End Function
    ''' <summary>
    ''' Looks for an Aufdopplung on the Zwischenblendrahmen piZwNr. If its length reaches the roller
    ''' shutter eVerstAb, the routine registers it in the generell pool: kind 12 for a split one (by
    ''' its BS1zusaufd index) and kind 8 for an unsplit one (by its BS1aufd index). The first
    ''' matching list entry ends the search.
    ''' </summary>
    Public Sub VSTI_GenerelleVerstaerkung_Aufdopplung(ByVal piZwNr As Short)
        Dim iAufd As Short
        Dim i As Short
        Dim tAufd() As Aufdopplungsdaten

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6037032
        ' Slots 1 and 2 of tAufd receive the two ends of an Aufdopplung. Their first points are
        ' compared for the length check.
        ReDim tAufd(2)
        Initialize(tAufd)
        ' The list is walked from its last entry down. The first entry that matches piZwNr is the
        ' only one handled, because both branches leave the loop.
        For iAufd = BS1z.aufdf To 1 Step -1
            ' List slots of zero or less are empty and are skipped.
            If BS1aufdf(iAufd) > 0 Then
                'befuellte aufdopplungsfliste
                If (Asc_C(BS1aufd(BS1aufdf(iAufd)).kz) And 8) = 0 Then
                    'eine aufdopplung die nicht einschichtig verlegt ist
                    If BS1aufd(BS1aufdf(iAufd)).snr = piZwNr Then
                        'bei zwBlendrahmen huende tierchen begraben 
                        'weil man nicht sagen kann ob der aufgedoppelt wird in position unten oder oben
                        'alle aufdopplungen auf zwBlendrahmen
                        If BS1aufd(BS1aufdf(iAufd)).bGeteilt Then
                            'eine geteilte aufdopplung die einschichtig verlegt ist
                            For i = 1 To BS1z.iAufdZus
                                ' For a split Aufdopplung, only the unsplit BS1zusaufd pieces on
                                ' the same frame and in the same layer are measured.
                                If Not BS1zusaufd(i).bGeteilt Then
                                    'nur wenn die aufdopplung an allen stoessen einschichtig ist
                                    If BS1zusaufd(i).snr = piZwNr Then
                                        If BS1zusaufd(i).iSchicht = BS1aufd(BS1aufdf(iAufd)).iSchicht Then
                                            'eine geteilte Aufdopplung die einschichtig verlegt ist
                                            Call UMRI_Aufdopplung_DatenAusVerbindung(False, i, tAufd, BS1zusaufd, BS1iverb, BS1zkverb)
                                            ' The length is the distance between the first points
                                            ' of the two ends. For example, ends at (0,0) and
                                            ' (0,1500) give 1500, which is registered when
                                            ' eVerstAb is 1500 or less.
                                            If AbstandAnachB(tAufd(1).ePx(1), tAufd(1).ePy(1), _
                                                             tAufd(2).ePx(1), tAufd(2).ePy(1)) >= SRSsys(CSaftmerk.iPtrRolladensystem).eVerstAb Then
                                                Call VSTI_GenerelleVerstaerkungAufnehmen(12, i)
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            ' Leaves the list walk after all matching pieces of the split
                            ' Aufdopplung have been checked.
                            Exit For
                        Else
                            '2. Fall eine nicht geteilte Aufdopplung am zBlendrahmen
                            'aus der AufdFliste kann max. ein Index pro BlendRahmen ausgelesen werden - wird kein Index zurueckgegeben heisst das
                            'das die glasseite an einem festzusetzenden Endbild in diesem Bereich maßlich geändert wird und endverstärkung erfolgt
                            '
                            '          "lege neue Verstärkung an"

                            Call UMRI_Aufdopplung_DatenAusVerbindung(False, BS1aufdf(iAufd), tAufd, BS1aufd, BS1iverb, BS1zkverb)

                            If AbstandAnachB(tAufd(1).ePx(1), tAufd(1).ePy(1),
                                             tAufd(2).ePx(1), tAufd(2).ePy(1)) >= SRSsys(CSaftmerk.iPtrRolladensystem).eVerstAb Then
                                ' The unsplit Aufdopplung is registered by its BS1aufd index from
                                ' the list, not by the list position.
                                Call VSTI_GenerelleVerstaerkungAufnehmen(8, BS1aufdf(iAufd))
                            End If
                        End If
                        ' Only one entry per Zwischenblendrahmen is recorded.
                        Exit For   'allerdings nur einen eintrag pro zBlendrahmen feststellen
                    Else
                        'eine aufdopplung die nicht an einem zwblendrahmen ist
                    End If
                Else
                    'eine 1schichtige aufdopplung
                    ' PlausiErlaeuterung:   1. Aufdopplung am Ansatzfenster verlegt
                    '                       2, Ansatzrahmen eines Fib´s
                    '                       3. Aufdopplung im + geschlossen
                End If
            End If
        Next iAufd
        csFehlerzeile = iFehlerzeile
    End Sub
    ''' <summary>
    ''' Registers the Ix reinforcement for the glass side described by ptInfo. A Fib Sprosse
    ''' registers only itself. Otherwise the Ansatzrahmen (or its Pfosten parts), the Koppelprofil
    ''' parts, the Cpa Blendrahmen or the Glasleiste become the element (iW, ii). Adjoining profiles
    ''' are then added with an increasing counter iAnz as the last argument.
    ''' </summary>
    Public Sub VSTI_PruefeIx(ByVal pbFib As Boolean, ByRef ptInfo As VstInfoAusGlasseite)

        Dim ii As Short
        Dim iW As Short
        Dim i As Short
        Dim iAnzLO As Short
        Dim iAnzRU As Short
        Dim bNurStulpfluegel As Boolean
        Dim iInfoFeld(1) As Short
        Dim iLR(1) As Short
        Dim iAnzGl As Short
        Dim iAnzFibGl As Short
        Dim iAnz As Short
        Dim iBildNr As Short
        Dim iSeite As Short

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6037034
        iAnz = 0
        With ptInfo
            ' A Sprosse outside a Fib gets no Ix entry here, because the other branches are
            ' reached only when slot 0 is not a Sprosse.
            If .iWas(0) = 7 Then
                If pbFib Then
                    '------------------------------------------------------------------------------------------
                    'fib-sprosse verstaerken
                    Call VSTI_IxAufnehmen(7, .iIdx(0))
                    Call VSTI_IxProfilAufnehmen(7, .iIdx(0), 7, .iIdx(0), .iStdPtr(0), 0)

                End If
            Else
                '------------------------------------------------------------------------------------------
                'sprosse an irgendwas
                If .iWas(1) = 4 Then
                    If .iWas(2) = 3 Then
                        'festsetzen der eckpunkte ixa
                        iW = 3
                        ii = .iIdx(2)
                        ' Walks all anzt Pfosten parts starting at tptr. The first and last parts
                        ' are passed 0 and the inner ones 1. For example, tptr 10 and anzt 4 give
                        ' 10 and 13 with 0, and 11 and 12 with 1.
                        For i = BS1pfueb(.iIdx(2)).tptr To BS1pfueb(.iIdx(2)).tptr + BS1pfueb(.iIdx(2)).anzt - 1
                            If i = BS1pfueb(.iIdx(2)).tptr OrElse i = (BS1pfueb(.iIdx(2)).tptr + BS1pfueb(.iIdx(2)).anzt - 1) Then
                                Call VSTI_IxProfilAufnehmen(iW, ii, 11, i, BS1pfteil(i).stdptr, 0)
                            Else
                                Call VSTI_IxProfilAufnehmen(iW, ii, 11, i, BS1pfteil(i).stdptr, 1)
                            End If
                        Next i
                        ' Field profiles added below get counter 2 when the Pfosten has inner
                        ' parts, and 1 otherwise.
                        If BS1pfueb(.iIdx(2)).anzt > 2 Then iAnz = 2 Else iAnz = 1
                    Else   'aa
                        ' Without a Pfosten, the Ansatzrahmen itself is the element and its own
                        ' profile gets counter 0.
                        iW = 4
                        ii = .iIdx(1)
                        'festsetzen der eckpunkte iy
                        Call VSTI_IxProfilAufnehmen(iW, ii, 4, .iIdx(1), .iStdPtr(1), 0)
                        iAnz = 1
                    End If
                    Call VSTI_IxAufnehmen(iW, ii)

                    ' Field sides are added only for non-AluPlus material and only when exactly
                    ' one field lies on each side and fewer than two glasses or Fib glasses were
                    ' found.
                    If Not CSaftmerk.material.IsAluPlus Then
                        Call VSTI_HoleFelder(iW, ii, iAnzLO, iAnzRU, iInfoFeld, False)
                        Call VSTI_HoleGlaeser(iW, ii, iAnzGl, iAnzFibGl, iLR)
                        If iAnzLO = 1 AndAlso iAnzRU = 1 AndAlso iAnzGl < 2 AndAlso iAnzFibGl < 2 Then
                            For i = 1 To iAnzLO + iAnzRU
                                ' Fib fields are skipped, and each non-Fib field side profile gets
                                ' the current counter.
                                If Not VSTanlfeld(iInfoFeld(i)).bFibFeld Then
                                    Call VSTI_IxProfilAufnehmen(iW, ii, 6, _
                                                  VSTanlfeld(iInfoFeld(i)).iFeldSeite, _
                                                  BS1felds(VSTanlfeld(iInfoFeld(i)).iFeldSeite).stdptr,
                                                   iAnz)
                                End If
                            Next i
                        End If
                    End If
                ElseIf .iWas(1) = 2 Then
                    'sprosse an blendrahmen
                    If .iWas(2) = 1 Then       'koppelsprosse
                        'festsetzen der eckpunkte ixb
                        iW = 1
                        ii = .iIdx(2)
                        Call VSTI_IxAufnehmen(iW, ii)
                        ' The Blendrahmen profile is added only when VSTI_NichtGeteilt holds. This
                        ' moves the counter from 0 to 1.
                        If VSTI_NichtGeteilt(.iIdx(1)) Then Call VSTI_IxProfilAufnehmen(iW, ii, 2, .iIdx(1), .iStdPtr(1), 0) : iAnz += 1
                        ' Only the inner Koppel parts are added, skipping the first and last. For
                        ' example, tptr 5 and anzt 4 give parts 6 and 7. With anzt 2 or less the
                        ' loop does nothing.
                        For i = BS1koppueb(.iIdx(2)).tptr + 1 To BS1koppueb(.iIdx(2)).tptr + BS1koppueb(.iIdx(2)).anzt - 2
                            Call VSTI_IxProfilAufnehmen(iW, ii, 10, i, BS1koppteil(i).stdptr, iAnz)
                        Next i
                        ' The counter rises once more only when inner Koppel parts existed.
                        If BS1koppueb(.iIdx(2)).anzt > 2 Then iAnz += 1

                        'glasleisten und feldseiten verstaerken
                        Call VSTI_HoleGlaeser(iW, ii, iAnzGl, iAnzFibGl, iLR)
                        Call VSTI_HoleFelder(iW, ii, iAnzLO, iAnzRU, iInfoFeld, False)
                        If iAnzLO = 1 AndAlso iAnzRU = 1 AndAlso iAnzGl < 2 AndAlso iAnzFibGl < 2 Then
                            For i = 1 To iAnzLO + iAnzRU
                                If Not VSTanlfeld(iInfoFeld(i)).bFibFeld Then
                                    Call VSTI_IxProfilAufnehmen(iW, ii, 6, _
                                                  VSTanlfeld(iInfoFeld(i)).iFeldSeite, _
                                                  BS1felds(VSTanlfeld(iInfoFeld(i)).iFeldSeite).stdptr,
                                                  iAnz)
                                End If
                            Next i
                        End If

                        'raus aus der koppelsprosse
                    ElseIf (.iZusatz And 4) > 0 Then
                        'festsetzen der eckpunkte ixc
                        iW = 2
                        ii = .iIdx(1)
                        Call VSTI_IxAufnehmen(iW, ii)
                        Call VSTI_IxProfilAufnehmen(iW, ii, 2, .iIdx(1), .iStdPtr(1), 0)
                        Call VSTI_SucheAufdopplungen(1, iW, ii, iAnz)

                        'feld suchen falls vorhanden
                        Call VSTI_HoleFelder(.iWas(1), .iIdx(1), iAnzLO, iAnzRU, iInfoFeld, bNurStulpfluegel, True)
                        ' VSTI_HoleFelder has sorted the fields by x here, so entry 1 is the
                        ' leftmost field. Its frame number and side are handed to the Einleger
                        ' search.
                        iBildNr = VSTanlfeld(iInfoFeld(1)).iFeldNr
                        iSeite = VSTanlfeld(iInfoFeld(1)).iFeldSeite
                        ' The flag in iInfoFeld(0) becomes 1 when there is a single non-Fib field
                        ' or when all fields are Stulpfluegel. Otherwise it keeps the 0 left by
                        ' the ReDim in VSTI_HoleFelder.
                        If (iAnzLO + iAnzRU) = 1 Then
                            If VSTanlfeld(iInfoFeld(1)).bFibFeld Then
                                iInfoFeld(0) = 0
                            Else
                                iInfoFeld(0) = 1
                            End If
                        ElseIf bNurStulpfluegel Then
                            iInfoFeld(0) = 1
                        End If
                        Call VSTI_SucheEinleger(1, iW, ii, iBildNr, iSeite, iInfoFeld(0), iAnz)
                    End If

                ' For a Glasleiste, the Stulp add-on (if any) gets counter 1. The field profile is
                ' added last with the next counter, giving 2 or 1.
                ElseIf .iWas(1) = 5 Then
                    If Not CSaftmerk.material.IsAluPlus Then

                        iW = 5
                        ii = .iIdx(1)
                        Call VSTI_IxAufnehmen(iW, ii)
                        Call VSTI_IxProfilAufnehmen(iW, ii, 5, .iIdx(1), .iStdPtr(1), 0)
                        If .iIdx(2) > 0 Then
                            iAnz += 1
                            Call VSTI_IxProfilAufnehmen(iW, ii, 13, .iIdx(2), .iStdPtr(2), iAnz)
                        End If

                        'feldprofil in jedem fall verstärken
                        iAnz += 1
                        Call VSTI_IxProfilAufnehmen(iW, ii, 6, .iIdx(0), .iStdPtr(0), iAnz)
                    End If
                End If
            End If
        End With
        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Registers the Iy reinforcement. A Fib Sprosse registers only itself. Otherwise work is done
    ''' only when the field side course occurs in "670". Inside a Fib, an Ansatzrahmen, Pfosten,
    ''' Koppelprofil or sloped Blendrahmen is the element. Outside a Fib, a Glasleiste or a field
    ''' side marked by iZusatz bit 1 is used. Fib or non-Fib adjoining fields then lead to the
    ''' Einleger search.
    ''' </summary>
    Public Sub VSTI_PruefeIy(ByVal pbFib As Boolean, ByRef ptInfo As VstInfoAusGlasseite)

        Dim ii As Short
        Dim iW As Short
        Dim i As Short
        Dim iAnzLO As Short
        Dim iAnzRU As Short
        Dim iBildNr As Short
        Dim iSeite As Short
        Dim iInfoFeld(1) As Short
        Dim iAnz As Short

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6037036
        iAnz = 0
        With ptInfo
            If .iWas(0) = 7 Then
                If pbFib Then
                    '------------------------------------------------------------------------------------------
                    'fib-sprosse verstaerken
                    Call VSTI_IyAufnehmen(7, .iIdx(0))
                    Call VSTI_IyProfilAufnehmen(7, .iIdx(0), 7, .iIdx(0), .iStdPtr(0), 0)

                End If
            ElseIf InStr("670", BS1felds(.iIdx(0)).kurs) > 0 Then
                '------------------------------------------------------------------------------------------
                'riegel am flügel und an irgendwas
                If pbFib Then
                    '------------------------------------------------------------------------------------------
                    'feld im fib
                    If (.iWas(1) = 4 OrElse .iWas(2) = 1) Then
                        ' This branch also serves slot 2 kind 3, because a Pfosten is stored only
                        ' together with an Ansatzrahmen in slot 1.
                        If .iWas(2) = 1 Then       'koppelsprosse
                            'festsetzen der eckpunkte ixb
                            iW = 1
                            ii = .iIdx(2)
                            If VSTI_NichtGeteilt(.iIdx(1)) Then Call VSTI_IyProfilAufnehmen(iW, ii, 2, .iIdx(1), .iStdPtr(1), 0) : iAnz += 1
                            For i = BS1koppueb(.iIdx(2)).tptr + 1 To BS1koppueb(.iIdx(2)).tptr + BS1koppueb(.iIdx(2)).anzt - 2
                                ' Unlike VSTI_PruefeIx, the inner Koppel parts are passed a fixed
                                ' 1 instead of the running counter.
                                Call VSTI_IyProfilAufnehmen(iW, ii, 10, i, BS1koppteil(i).stdptr, 1)
                            Next i
                            If BS1koppueb(.iIdx(2)).anzt > 2 Then iAnz += 1

                        ElseIf .iWas(2) = 3 Then   'pfosten
                            iW = 3
                            ii = .iIdx(2)
                            For i = BS1pfueb(.iIdx(2)).tptr To BS1pfueb(.iIdx(2)).tptr + BS1pfueb(.iIdx(2)).anzt - 1
                                If i = BS1pfueb(.iIdx(2)).tptr OrElse i = (BS1pfueb(.iIdx(2)).tptr + BS1pfueb(.iIdx(2)).anzt - 1) Then
                                    Call VSTI_IyProfilAufnehmen(iW, ii, 11, i, BS1pfteil(i).stdptr, 0)
                                Else
                                    Call VSTI_IyProfilAufnehmen(iW, ii, 11, i, BS1pfteil(i).stdptr, 1)
                                End If
                            Next i
                            ' The counter is set, not raised: 2 with inner Pfosten parts and 1
                            ' without.
                            If BS1pfueb(.iIdx(2)).anzt > 2 Then iAnz = 2 Else iAnz = 1
                        Else   'aa
                            iW = 4
                            ii = .iIdx(1)
                            'festsetzen der eckpunkte iy

                            Call VSTI_IyProfilAufnehmen(iW, ii, 4, .iIdx(1), .iStdPtr(1), 0)
                            iAnz += 1
                        End If
                        ' The element is registered after its profiles here, whereas VSTI_PruefeIx
                        ' registers the Koppel element first.
                        Call VSTI_IyAufnehmen(iW, ii)

                        'sprossen und feld suchen, falls vorhanden
                        Call VSTI_HoleFelder(iW, ii, iAnzLO, iAnzRU, iInfoFeld, False)
                        ' Inside a Fib only Fib fields are searched for Einleger. A single LO
                        ' field sits at entry 1.
                        If iAnzLO = 1 Then
                            If VSTanlfeld(iInfoFeld(1)).bFibFeld Then
                                iBildNr = VSTanlfeld(iInfoFeld(1)).iFeldNr
                                iSeite = VSTanlfeld(iInfoFeld(1)).iFeldSeite
                                Call VSTI_SucheEinleger(2, iW, ii, iBildNr, iSeite, 0, iAnz)
                            End If
                        End If
                        If iAnzRU = 1 Then
                            ' The RU field is read at position iAnzLO+1, for example 2 when one LO
                            ' field exists and 1 when none does.
                            If VSTanlfeld(iInfoFeld(iAnzLO + 1)).bFibFeld Then
                                iBildNr = VSTanlfeld(iInfoFeld(iAnzLO + 1)).iFeldNr
                                iSeite = VSTanlfeld(iInfoFeld(iAnzLO + 1)).iFeldSeite
                                Call VSTI_SucheEinleger(2, iW, ii, iBildNr, iSeite, 0, iAnz)
                            End If
                        End If
                    ElseIf .iWas(1) = 2 Then   'ein blendrahmen 
                        ii = .iIdx(1)
                        ' Only a Blendrahmen with iChange bit 32 whose outer line has a rise/run
                        ' ratio below 1 is handled. For example, 100/400 = 0.25 qualifies and
                        ' 400/100 = 4 does not.
                        If ((BS1bld(ii).iChange And 32) > 0) AndAlso _
                            ((BS1bld(ii).aussen.ay - BS1bld(ii).aussen.ey) / (BS1bld(ii).aussen.ax - BS1bld(ii).aussen.ex) < 1) Then
                            iW = 2
                            Call VSTI_IyProfilAufnehmen(iW, ii, 2, .iIdx(1), .iStdPtr(1), 0)
                            iAnz += 1
                            Call VSTI_IyAufnehmen(iW, ii)

                            'sprossen suchen
                            Call VSTI_SucheAufdopplungen(2, iW, ii, iAnz)

                            Call VSTI_HoleFelder(iW, ii, iAnzLO, iAnzRU, iInfoFeld, False)
                            If iAnzLO = 1 Then
                                If VSTanlfeld(iInfoFeld(1)).bFibFeld Then
                                    iBildNr = VSTanlfeld(iInfoFeld(1)).iFeldNr
                                    iSeite = VSTanlfeld(iInfoFeld(1)).iFeldSeite
                                    Call VSTI_SucheEinleger(2, iW, ii, iBildNr, iSeite, 0, iAnz)
                                End If
                            End If
                        End If
                    End If
                Else
                    '------------------------------------------------------------------------------------------
                    'ein feld im aa
                    If .iWas(1) = 5 Then
                        iW = 5
                        ii = .iIdx(1)
                        ' The Glasleiste profile gets 0, and a Stulp add-on gets 1.
                        Call VSTI_IyProfilAufnehmen(iW, ii, 5, .iIdx(1), .iStdPtr(1), 0)
                        If .iIdx(2) > 0 Then
                            iAnz += 1
                            Call VSTI_IyProfilAufnehmen(iW, ii, 13, .iIdx(2), .iStdPtr(2), iAnz)
                        End If
                    ElseIf (.iZusatz And 1) > 0 Then
                        'feldprofile die unten unten einen blendrahmen haben
                        iAnz = -1
                        ' Setting -1 makes the increment below give 0, so the field side that is
                        ' itself the element gets counter 0. After a Glasleiste it gets 1 or 2.
                        iW = 6
                        ii = .iIdx(0)
                    End If
                    iAnz += 1
                    Call VSTI_IyProfilAufnehmen(iW, ii, 6, .iIdx(0), .iStdPtr(0), iAnz)
                    Call VSTI_IyAufnehmen(iW, ii)
                    'sprosse: nur am feldrand suchen
                    Call VSTI_HoleFelder(iW, ii, iAnzLO, iAnzRU, iInfoFeld, False)
                    If iAnzLO = 1 Then
                        ' Outside a Fib, only non-Fib fields are searched for Einleger, the
                        ' reverse of the Fib branch.
                        If Not VSTanlfeld(iInfoFeld(1)).bFibFeld Then
                            iBildNr = VSTanlfeld(iInfoFeld(1)).iFeldNr
                            iSeite = VSTanlfeld(iInfoFeld(1)).iFeldSeite
                            Call VSTI_SucheEinleger(2, iW, ii, iBildNr, iSeite, 0, iAnz)
                        End If
                    End If
                    If iAnzRU = 1 Then
                        If Not VSTanlfeld(iInfoFeld(iAnzLO + 1)).bFibFeld Then
                            iBildNr = VSTanlfeld(iInfoFeld(iAnzLO + 1)).iFeldNr
                            iSeite = VSTanlfeld(iInfoFeld(iAnzLO + 1)).iFeldSeite
                            Call VSTI_SucheEinleger(2, iW, ii, iBildNr, iSeite, 0, iAnz)
                        End If
                    End If
                End If
            End If
        End With
        csFehlerzeile = iFehlerzeile

    End Sub


    ''' <summary>
    ''' Collects the VSTanlfeld indexes whose iWas and iIdx match into piIdxFeld(1..n) and counts LO
    ''' entries (iLage 1) and all others as RU. It orders them by iLage, or for a Blendrahmen (piWas
    ''' 2) by the x of the first klick point when asked. For piWas 2 it also reports whether every
    ''' field is a Stulpfluegel.
    ''' </summary>
    Public Sub VSTI_HoleFelder(ByVal piWas As Short, ByVal piIdx As Short,
                               ByRef piAnzLO As Short, ByRef piAnzRU As Short,
                               ByRef piIdxFeld() As Short,
                               Optional ByRef pbNurStulpFluegel As Boolean = False,
                               Optional pbSortiereNachX As Boolean = False)

        Dim i As Short
        Dim ii As Short
        Dim iAnz As Short

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6037038
        piAnzLO = 0
        piAnzRU = 0
        ' ReDim discards the caller's array, so slots 0 and 1 start at 0. Slot 0 is never written
        ' here and stays 0 for callers that use it as a flag.
        ReDim piIdxFeld(1)

        iAnz = 0
        For i = 1 To VSTz.iFeld
            If VSTanlfeld(i).iWas = piWas AndAlso VSTanlfeld(i).iIdx = piIdx Then
                iAnz += 1
                ReDim Preserve piIdxFeld(iAnz)
                piIdxFeld(iAnz) = i
                ' Only iLage 1 counts as LO. Any other value is counted as RU.
                If VSTanlfeld(i).iLage = 1 Then piAnzLO += 1 Else piAnzRU += 1
            End If
        Next
        'sortieren nach der Feldlage oben - unten
        For i = 1 To iAnz - 1
            For ii = i + 1 To iAnz
                ' An exchange sort by ascending iLage. For example, iLage values 2, 1, 2 end as 1,
                ' 2, 2.
                If VSTanlfeld(piIdxFeld(i)).iLage > VSTanlfeld(piIdxFeld(ii)).iLage Then Swap(piIdxFeld(i), piIdxFeld(ii))
            Next ii
        Next i
        'wenn ein blendrahmen verstaerkt wird, pruefen ob bei den feldern auch stulpfluegel dabei sind
        If piWas = 2 Then
            ' Starts True and drops to False at the first non-Stulp field, so it stays True when
            ' no field matched. For other piWas values the caller's value is left as passed.
            pbNurStulpFluegel = True
            For i = 1 To iAnz
                If VSTanlfeld(piIdxFeld(i)).bStulpfluegel = False Then
                    pbNurStulpFluegel = False
                    Exit For
                End If
            Next i
            'sortieren nach der feldkoordinate x RU
            'bei verstaerkungvonblrahmen ist bei der info nach den feldern auch die lage mitgespeichert
            If pbSortiereNachX = True Then
                ' Sorting by x replaces the iLage order just built, so callers that ask for it
                ' must not rely on LO entries coming first.
                For i = 1 To iAnz - 1
                    For ii = i + 1 To iAnz
                        'vergleichskoordinaten ex weil der blrahmen hier ist flgrahmen
                        If (BSfeldueb(VSTanlfeld(piIdxFeld(i)).iFeldNr).klick(1).ax > BSfeldueb(VSTanlfeld(piIdxFeld(ii)).iFeldNr).klick(1).ax) Then
                            Swap(piIdxFeld(i), piIdxFeld(ii))
                        End If
                    Next ii
                Next i
            End If
        End If
        csFehlerzeile = iFehlerzeile

    End Sub

End Module
