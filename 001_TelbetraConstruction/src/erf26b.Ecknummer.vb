' Finds corner numbers where frames and profiles meet, and pairs insert ends that are joined by a
' mitre. erf26b's MBUF_ecknr looks a corner up either by counting matching frame and profile
' entries in eckentab or by a direct nr1/nr2 lookup in prstab. The three MBUF_IdentifizierungSeite
' overload pairs turn their Char or FixedString arguments into strings and call their String
' version, which picks the corner between two BSurfelds sides. In erf26c, MBEL_ZuordnungGehrung
' reads each insert's connections through _DatenAusVerb and finds its field side through _FeldNr
' and _FeldSeite. It then calls _Konter to add mitre pairs to BS0einlgehr. Every routine writes
' its own code into the shared csFehlerzeile and restores the caller's value before it returns.
Option Explicit On

Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility

Public Module erf26b

#Region " Constants "

    Private Const klModul As Short = 6230
    ''' <summary>
    ''' While a routine of this module runs, csFehlerzeile holds klModulID plus that routine's even
    ''' offset (2, 4 or 6), so 6230004 marks MBUF_IdentifizierungSeiteAlt.
    ''' </summary>
    Private Const klModulID As Integer = 6230000

#End Region

    ''' <summary>
    ''' Returns an index into eckentab, or a prstab nr1/nr2 value. If the search over eckentab finds
    ''' no corner, the result stays at the Short default of 0.
    ''' </summary>
    Function MBUF_ecknr(ByRef piBnr As Short, ByRef psKz As String, ByRef piPnr As Short, ByRef psKurs As String) As Short
        ' ********************************************************************************************************
        ' !!!! Innerhalb eines Blendrahmen kann immer nur eine von drei Kombinationen zutreffen                !!!
        ' !!!! Kombi. 1: 1 Eck-Blendrahmen & 1 Eck-Pfosten                                                     !!!
        ' !!!! Kombi. 2: 1 Eck-Blendrahmen & 2 eckpf.-Profile                                                  !!!
        ' !!!! Kombi. 3: 2 eckpf.-Blendrahmen -Profile und 1 Eck-Pfosten do. Bereich                           !!!
        ' ********************************************************************************************************

        Dim ndx, ndx2, ndx3, anz, merk As Short

        ' The previous csFehlerzeile is kept here and written back on every exit path, so any new
        ' early exit must restore it too.
        Dim merkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 2

        ' VB's And does not short-circuit, so BS1prs(piPnr) is read even when piBnr is 0. Callers
        ' that pass 0 for piBnr always land in the nr1/nr2 branch.
        If (piBnr) > 0 And (Asc_C(BS1prs(piPnr).kz) And 2) = 2 Then
            '*** Kombi. 2 | 3

            anz = 1
            ' ProTab starts with piPnr and gains the pnr1 of every BSidpp entry whose pnr2 is
            ' piPnr. With piPnr 5 and one link 8→5 it ends as {5, 8}, indexed from 1.
            Dim ProTab(1) As Short
            ProTab(1) = piPnr
            For ndx = 1 To BSiz.idpp
                If BSidpp(ndx).pnr2 = piPnr Then
                    anz = anz + 1
                    ReDim Preserve ProTab(anz)
                    ProTab(anz) = BSidpp(ndx).pnr1
                End If
            Next ndx

            ' The first corner with two hits wins, whether those are frame entries ("B" equal to
            ' piBnr) or profile entries ("P" found in ProTab). For example, with piBnr 7 and
            ' ProTab {5, 8}, a corner holding B7 and P8 returns that corner's index.
            For ndx = 1 To anzeck
                merk = 0
                For ndx2 = 1 To eckentab(ndx).anz
                    If eckentab(ndx).zutr(ndx2).kenn = "B" And eckentab(ndx).zutr(ndx2).nr = piBnr Then
                        merk = merk + 1
                        If merk = 2 Then
                            MBUF_ecknr = ndx
                            csFehlerzeile = merkFehlerzeile
                            Exit Function
                        End If
                    End If

                    ' An entry is compared with every ProTab element, so a duplicate profile
                    ' number in ProTab adds one hit per copy.
                    For ndx3 = 1 To anz
                        If eckentab(ndx).zutr(ndx2).kenn = "P" And eckentab(ndx).zutr(ndx2).nr = ProTab(ndx3) Then
                            merk = merk + 1
                            If merk = 2 Then
                                MBUF_ecknr = ndx
                                csFehlerzeile = merkFehlerzeile
                                Exit Function
                            End If
                        End If
                    Next ndx3
                Next ndx2
            Next ndx
        Else
            '*** Kombi. 1
            If (InStr("1234", psKurs) > 0 And psKz = "w") _
                Or (InStr("0567", psKurs) > 0 And psKz = "k") Then
                ' psKurs "3" with "w", or "6" with "k", selects nr1. Any other combination, such
                ' as "3" with "k", selects nr2. InStr also matches a multi-character psKurs that
                ' is a substring of the list.
                MBUF_ecknr = prstab(piPnr).nr1
            Else
                MBUF_ecknr = prstab(piPnr).nr2
            End If
        End If

        csFehlerzeile = merkFehlerzeile

    End Function

    ''' <summary>
    ''' Wraps each Char in a one-character string, runs the String version and writes back the first
    ''' character of each result.
    ''' </summary>
    Public Sub MBUF_IdentifizierungSeiteAlt(ByRef piK As Short, ByRef psEndEckeK As Char, ByRef piW As Short, ByRef psAnfEckeW As Char)
        ' -------------------------------------------------------------------------------------
        ' Berechnung der Ecknummer für Tür bzw. Ober / Unterlicht
        ' -------------------------------------------------------------------------------------

        Dim bEndEcke As String = psEndEckeK.ToString
        Dim bAnfEcke As String = psAnfEckeW.ToString

        MBUF_IdentifizierungSeiteAlt(piK, bEndEcke, piW, bAnfEcke)

        psEndEckeK = bEndEcke.Chars(0)
        psAnfEckeW = bAnfEcke.Chars(0)
    End Sub
    ''' <summary>
    ''' Runs the String version and rebuilds each FixedString at its original length from the
    ''' returned text.
    ''' </summary>
    Public Sub MBUF_IdentifizierungSeiteAlt(ByRef piK As Short, ByRef psEndEckeK As FixedString, ByRef piW As Short, ByRef psAnfEckeW As FixedString)
        Dim bEndEcke, bAnfEcke As String
        bEndEcke = psEndEckeK.ToString
        bAnfEcke = psAnfEckeW.ToString

        MBUF_IdentifizierungSeiteAlt(piK, bEndEcke, piW, bAnfEcke)

        psEndEckeK = New FixedString(psEndEckeK.Length, bEndEcke)
        psAnfEckeW = New FixedString(psAnfEckeW.Length, bAnfEcke)
    End Sub
    ''' <summary>
    ''' Sets both arguments to the same corner code. K and W name two BSurfelds entries. An snr
    ''' below 1000 indexes BS1bld, and snr minus 1000 is a profile index into BS1prs and prstab.
    ''' </summary>
    Public Sub MBUF_IdentifizierungSeiteAlt(ByRef piK As Short, ByRef psEndEckeK As String, ByRef piW As Short, ByRef psAnfEckeW As String)
        ' -------------------------------------------------------------------------------------
        ' Berechnung der Ecknummer für Tür bzw. Ober / Unterlicht
        ' -------------------------------------------------------------------------------------

        Dim merkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 4

        Dim AnfEckeK As String

        Dim EndEcke, ndx, ndx2 As Short
        Dim Fund As Boolean

        AnfEckeK = String.Empty

        ' If bit 1 of either side's kz is set, no corner is searched and the result is Chr(0).
        If (Asc_C(BSurfelds(piK).kz) And 1) = 1 Or (Asc_C(BSurfelds(piW).kz) And 1) = 1 Then
            AnfEckeK = Chr(0)
        Else
            ' The frame/frame case takes the start corner of W's frame. In the mixed cases,
            ' MBUF_ecknr receives the frame's snr, the profile side's direction ("w" for W, "k"
            ' for K), the profile number and that side's kurs.
            If BSurfelds(piK).snr < 1000 Then
                If BSurfelds(piW).snr < 1000 Then
                    AnfEckeK = BS1bld(BSurfelds(piW).snr).anfecke.ToString
                Else
                    AnfEckeK = Chr(MBUF_ecknr(BS1bld(BSurfelds(piK).snr).snr, "w", BSurfelds(piW).snr - 1000, BSurfelds(piW).kurs.ToString))
                End If
            Else
                If BSurfelds(piW).snr < 1000 Then
                    AnfEckeK = Chr(MBUF_ecknr(BS1bld(BSurfelds(piW).snr).snr, "k", BSurfelds(piK).snr - 1000, BSurfelds(piK).kurs.ToString))
                Else
                    ' Both sides are profiles. Passing 0 as the frame number forces the nr1/nr2
                    ' lookup for W's profile, which gives the candidate corner EndEcke.
                    EndEcke = MBUF_ecknr(0, "w", BSurfelds(piW).snr - 1000, BSurfelds(piW).kurs.ToString)
                    Fund = False
                    ' Only entries with vb "D" count. A "P" entry matching K's profile accepts the
                    ' corner at once. If K's profile has kz bit 2, a "B" entry is accepted when
                    ' BSidbp links that frame to K's profile.
                    For ndx2 = 1 To eckentab(EndEcke).anz
                        If eckentab(EndEcke).zutr(ndx2).vb = "D" Then
                            If eckentab(EndEcke).zutr(ndx2).kenn = "P" And eckentab(EndEcke).zutr(ndx2).nr = BSurfelds(piK).snr - 1000 Then
                                AnfEckeK = Chr(EndEcke)
                                Fund = True
                                Exit For
                            ElseIf (Asc_C(BS1prs(BSurfelds(piK).snr - 1000).kz) And 2) = 2 Then
                                If eckentab(EndEcke).zutr(ndx2).kenn = "B" Then
                                    For ndx = 1 To BSiz.idbp
                                        If BSidbp(ndx).bldnr = eckentab(EndEcke).zutr(ndx2).nr _
                                            And BSidbp(ndx).pnr = BSurfelds(piK).snr - 1000 Then
                                            AnfEckeK = Chr(EndEcke)
                                            Fund = True
                                            Exit For
                                        End If
                                    Next ndx
                                    ' The Exit For above leaves only the ndx loop, so this line is
                                    ' needed to stop scanning EndEcke's entries.
                                    If Fund = True Then Exit For
                                End If
                            End If
                        End If
                    Next ndx2

                    ' When EndEcke is not confirmed, the corner comes from K's own profile by the
                    ' nr1/nr2 lookup with direction "k".
                    If Fund = False Then
                        AnfEckeK = Chr(MBUF_ecknr(0, "k", BSurfelds(piK).snr - 1000, BSurfelds(piK).kurs.ToString))
                    End If
                End If

            End If
        End If
        ' A Chr(0) result gives W's start corner Chr(0) but K's end corner Chr(255), so the two
        ' outputs differ only in that case.
        psEndEckeK = AnfEckeK
        psAnfEckeW = AnfEckeK
        If AnfEckeK = Chr(0) Then psEndEckeK = Chr(255)

        csFehlerzeile = merkFehlerzeile

    End Sub

    ''' <summary>
    ''' Converts the Char arguments as the Alt version does, but takes the result characters through
    ''' StringTools.GetChar.
    ''' </summary>
    Public Sub MBUF_IdentifizierungSeiteNeu(ByRef piK As Short, ByRef psEndEckeK As Char, ByRef piW As Short, ByRef psAnfEckeW As Char)
        ' -------------------------------------------------------------------------------------
        ' Berechnung der Ecknummer für Tür bzw. Ober / Unterlicht
        ' -------------------------------------------------------------------------------------

        Dim bEndEcke As String = psEndEckeK.ToString
        Dim bAnfEcke As String = psAnfEckeW.ToString

        MBUF_IdentifizierungSeiteNeu(piK, bEndEcke, piW, bAnfEcke)

        psEndEckeK = StringTools.GetChar(bEndEcke)
        psAnfEckeW = StringTools.GetChar(bAnfEcke)
    End Sub
    ''' <summary>
    ''' Rebuilds the FixedString arguments at their original lengths from the String version's
    ''' results.
    ''' </summary>
    Public Sub MBUF_IdentifizierungSeiteNeu(ByRef piK As Short, ByRef psEndEckeK As FixedString, ByRef piW As Short, ByRef psAnfEckeW As FixedString)
        Dim bEndEcke, bAnfEcke As String
        bEndEcke = psEndEckeK.ToString
        bAnfEcke = psAnfEckeW.ToString

        MBUF_IdentifizierungSeiteNeu(piK, bEndEcke, piW, bAnfEcke)

        psEndEckeK = New FixedString(psEndEckeK.Length, bEndEcke)
        psAnfEckeW = New FixedString(psAnfEckeW.Length, bAnfEcke)
    End Sub
    ''' <summary>
    ''' Unlike the Alt version, a frame side is first resolved to its frame's snr. A frame whose snr
    ''' is above 1000 is therefore treated as a profile.
    ''' </summary>
    Public Sub MBUF_IdentifizierungSeiteNeu(ByRef piK As Short, ByRef psEndEckeK As String, ByRef piW As Short, ByRef psAnfEckeW As String)
        ' -------------------------------------------------------------------------------------
        ' Berechnung der Ecknummer für Tür bzw. Ober / Unterlicht
        ' -------------------------------------------------------------------------------------

        Dim merkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 6

        Dim AnfEckeK As String = String.Empty

        Dim EndEcke, ndx, ndx2, PnrK, PnrW, merk, snrk, snrw As Short
        Dim Fund As Boolean

        If (Asc_C(BSurfelds(piK).kz) And 1) = 1 Or (Asc_C(BSurfelds(piW).kz) And 1) = 1 Then
            AnfEckeK = Chr(0)
        Else
            ' Here an snr of exactly 1000 is sent through BS1bld, while only values above 1000 are
            ' kept as profile codes.
            If BSurfelds(piK).snr > 1000 Then
                snrk = BSurfelds(piK).snr
            Else
                snrk = BS1bld(BSurfelds(piK).snr).snr
            End If
            If BSurfelds(piW).snr > 1000 Then
                snrw = BSurfelds(piW).snr
            Else
                snrw = BS1bld(BSurfelds(piW).snr).snr
            End If

            If snrk < 1000 Then
                If snrw < 1000 Then
                    ' The start corner is still read through W's surface snr, not through the
                    ' resolved snrw.
                    AnfEckeK = BS1bld(BSurfelds(piW).snr).anfecke.ToString
                Else
                    AnfEckeK = Chr(MBUF_ecknr(snrk, "w", snrw - 1000, BSurfelds(piW).kurs.ToString))
                End If
            Else
                If snrw < 1000 Then
                    AnfEckeK = Chr(MBUF_ecknr(snrw, "k", snrk - 1000, BSurfelds(piK).kurs.ToString))
                Else
                    ' This works as in the Alt version: the nr1/nr2 lookup for W's profile gives
                    ' the candidate corner, which is then checked against K's profile directly or
                    ' through a BSidbp frame link.
                    EndEcke = MBUF_ecknr(0, "w", snrw - 1000, BSurfelds(piW).kurs.ToString)
                    PnrK = snrk - 1000
                    Fund = False
                    For ndx2 = 1 To eckentab(EndEcke).anz
                        If eckentab(EndEcke).zutr(ndx2).vb = "D" Then
                            If eckentab(EndEcke).zutr(ndx2).kenn = "P" And eckentab(EndEcke).zutr(ndx2).nr = PnrK Then
                                AnfEckeK = Chr(EndEcke)
                                Fund = True
                                Exit For
                            ElseIf (Asc_C(BS1prs(PnrK).kz) And 2) = 2 Then          ' eckpfostenprofil
                                If eckentab(EndEcke).zutr(ndx2).kenn = "B" Then
                                    For ndx = 1 To BSiz.idbp
                                        If BSidbp(ndx).bldnr = eckentab(EndEcke).zutr(ndx2).nr And BSidbp(ndx).pnr = PnrK Then
                                            AnfEckeK = Chr(EndEcke)
                                            Fund = True
                                            Exit For
                                        End If
                                    Next ndx
                                    If Fund = True Then Exit For
                                End If
                            End If
                        End If
                    Next ndx2

                    ' A second check accepts EndEcke when two of its "P" entries match K's or W's
                    ' profile number. A single entry counts once even if both numbers are equal.
                    If Fund = False Then
                        PnrW = snrw - 1000
                        merk = 0
                        For ndx2 = 1 To eckentab(EndEcke).anz
                            If eckentab(EndEcke).zutr(ndx2).kenn = "P" And (eckentab(EndEcke).zutr(ndx2).nr = PnrK Or eckentab(EndEcke).zutr(ndx2).nr = PnrW) Then
                                merk = merk + 1
                                If merk = 2 Then
                                    AnfEckeK = Chr(EndEcke)
                                    Fund = True
                                    Exit For
                                End If
                            End If
                        Next ndx2
                    End If
                    ' If neither check succeeds, K's own profile decides through the nr1/nr2
                    ' lookup with direction "k".
                    If Fund = False Then
                        AnfEckeK = Chr(MBUF_ecknr(0, "k", PnrK, BSurfelds(piK).kurs.ToString))
                    End If
                End If
            End If
        End If

        psEndEckeK = AnfEckeK
        psAnfEckeW = AnfEckeK
        If AnfEckeK = Chr(0) Then psEndEckeK = Chr(255)


        csFehlerzeile = merkFehlerzeile

    End Sub

End Module

''' <summary>
''' Pairs insert ends that meet in a mitre. Its routines use offsets 2 to 10 over klModulID in
''' csFehlerzeile.
''' </summary>
Public Module erf26c

#Region " Constants "

    private const klModul as short = 6299
    private const klModulID as integer = 6299000

#End Region

    ''' <summary>
    ''' Rebuilds BS0einlgehr and BS0fz.einlgehr from scratch on each call. Each record links one end
    ''' of an insert to the opposite end of a later insert in the same field.
    ''' </summary>
    Public Sub MBEL_ZuordnungGehrung(ByRef piDurchlauf As Short, ByRef BS0bld() As Tblendrahmen, ByRef BS0fz As Tfzaehler, ByRef BS0felds() As Tfeldseite, ByRef BS0einlf() As Short, ByRef BS0einl() As Teinleger, ByRef BS0iverb() As Tiverbindung, ByRef BS0einlgehr() As TzuordnungGehrung)

        Dim merkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 2

        Dim ndx1, ndx3, fz1, fz2 As Short
        Dim vglFts1 As String
        Dim vglFts As String = String.Empty
        Dim merkFts As String = String.Empty
        Dim merkKenn1, gefunden As Boolean
        Dim merkVb1, merkVb2 As Short

        ' On the first pass, wood and wood-aluminium materials produce no pairs, and the previous
        ' contents of BS0einlgehr are left untouched.
        If CSaftmerk.material.IsWoodOrWoodAluminum And piDurchlauf = 1 Then 'Holzfenster
            csFehlerzeile = merkFehlerzeile
            Exit Sub
        End If
        If BS0fz.einl = 0 Then
            csFehlerzeile = merkFehlerzeile
            Exit Sub
        End If
        ' merkgehr(insert, end) marks ends that are already paired, so each end appears in at most
        ' one record. Ends are numbered 1 and 2.
        Dim merkgehr(BS0fz.einl, 2) As Boolean

        BS0fz.einlgehr = 0

        ' The list restarts with one slot, and the counter at 0, before any pair is added.
        ReDim BS0einlgehr(1)
        Initialize(BS0einlgehr)

        For ndx1 = 1 To BS0fz.einlf
            If BS0einlf(ndx1) > 0 Then
                ' Zero entries in BS0einlf are skipped, and so is any insert whose kz has bit 1 or
                ' bit 8 set.
                If (Asc_C(BS0einl(BS0einlf(ndx1)).kz) And 9) = 0 Then

                    vglFts1 = BS0einl(BS0einlf(ndx1)).ebene.ToString & BS0einl(BS0einlf(ndx1)).rang.ToString
                    ' The insert's ebene and rang form the key for BSfeldueb. If no field has that
                    ' key, fz1 is 0 and vglFts comes from BSfeldueb(0).
                    fz1 = MBEL_ZuordnungGehrung_FeldNr(vglFts1)
                    vglFts = BSfeldueb(fz1).ebene.ToString & BSfeldueb(fz1).rang.ToString
                    ' mit 2 Feldern rechts und
                    ' einteiler und zweiteiler unterschiedlich eingelesen
                    ' vglFts =2.Sprosse Einteiler, aber =1. Sprosse Zweitteiler
                    ' das ist immer die kl. Sprosse aus QZA

                    ' Vergleich Feldseitenanschlüsse

                    'für w-Feldseite von links kleinste Sprosse --- für k- Feldseite von rechts
                    merkVb2 = CShort(Asc_C(BS0einl(BS0einlf(ndx1)).kz) And 128)
                    ' Bit 128 of kz gives merkVb2 a value of 0 or 128. The same value later
                    ' filters candidates in _Konter.
                    merkKenn1 = merkVb2 > 0
                    ' fz2 is the side of the field whose type number and start and end corners
                    ' match the insert, or 0 if none does.
                    fz2 = MBEL_ZuordnungGehrung_FeldSeite(CInt(fz1), BS0einl(BS0einlf(ndx1)).zwnr, BS0einl(BS0einlf(ndx1)).anfecke.ToString, BS0einl(BS0einlf(ndx1)).endecke.ToString, piDurchlauf, merkKenn1, BS0bld, BS0felds)

                    ' A partner is searched only for ends that are not yet locked and whose
                    ' connection _DatenAusVerb reports as a mitre.
                    For ndx3 = 1 To 2
                        If merkgehr(BS0einlf(ndx1), ndx3) = False Then
                            MBEL_ZuordnungGehrung_DatenAusVerb(BS0einlf(ndx1), ndx3, gefunden, merkVb1, merkFts, BS0einl, BS0iverb)
                            If gefunden = True Then
                                MBEL_ZuordnungGehrung_Konter(vglFts, merkVb2, ndx1, ndx3, fz2, merkFts, merkgehr, BS0fz, BS0einlf, BS0einl, BS0iverb, BS0einlgehr)
                            End If
                        End If
                    Next ndx3
                End If
            End If
        Next ndx1

        csFehlerzeile = merkFehlerzeile

    End Sub

    ''' <summary>
    ''' Reads one end (piLage 1 or 2) of an insert through its vbptr. When that end has no
    ''' connection, pbGehrung is False, psAnschluss is empty and piVerbSnr keeps the value the
    ''' caller passed.
    ''' </summary>
    Public Sub MBEL_ZuordnungGehrung_DatenAusVerb(ByRef piIdxEinl As Short, ByRef piLage As Short, ByRef pbGehrung As Boolean, ByRef piVerbSnr As Short, ByRef psAnschluss As String, ByRef BS0einl() As Teinleger, ByRef BS0iverb() As Tiverbindung)

        Dim merkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 4

        pbGehrung = False
        psAnschluss = String.Empty

        If BS0einl(piIdxEinl).vbptr(piLage) > 0 Then
            psAnschluss = erf110n.STDK_Eckverb_Get(BS0iverb(BS0einl(piIdxEinl).vbptr(piLage)).ptr, 1)
            piVerbSnr = BS0iverb(BS0einl(piIdxEinl).vbptr(piLage)).tnr(1)

            ' Only the codes "GS" and "GK" can count as a mitre, and only when both part numbers
            ' of the connection, tnr(1) and tnr(2), are equal.
            If psAnschluss = "GS" Or psAnschluss = "GK" Then
                pbGehrung = True
                If piVerbSnr <> BS0iverb(BS0einl(piIdxEinl).vbptr(piLage)).tnr(2) Then pbGehrung = False
            End If
        End If
        csFehlerzeile = merkFehlerzeile

    End Sub

    ''' <summary>
    ''' Returns the first BSfeldueb index whose ebene and rang text equals psVgl, or 0 when none
    ''' matches.
    ''' </summary>
    Public Function MBEL_ZuordnungGehrung_FeldNr(ByRef psVgl As String) As Short

        Dim merkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 6

        Dim ndx1 As Short

        For ndx1 = 1 To BSz.feldueb
            If (BSfeldueb(ndx1).ebene.ToString & BSfeldueb(ndx1).rang.ToString) = psVgl Then
                MBEL_ZuordnungGehrung_FeldNr = ndx1
                Exit For
            End If
        Next ndx1
        csFehlerzeile = merkFehlerzeile

    End Function

    ''' <summary>
    ''' Walks the ring of field sides for a field and returns the first side matching piZwNr and
    ''' both corner strings, or 0.
    ''' </summary>
    Public Function MBEL_ZuordnungGehrung_FeldSeite(ByVal piFeldNr As Integer, ByVal piZwNr As Integer, ByVal psAnfEcke As String, ByVal psEndEcke As String, ByVal piDurchlauf As Integer, ByVal pbVerbund As Boolean, ByRef BS0bld() As Tblendrahmen, ByRef BS0felds() As Tfeldseite) As Short
        ' *********************************************************************
        ' Vergleich Feldseite: Anschlüsse rechts oder links je Feldseite
        ' *********************************************************************

        Dim merkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 8

        MBEL_ZuordnungGehrung_FeldSeite = 0

        Dim fs As Short
        Dim ndx As Short

        ' The second pass and composite inserts start from fptr(2); all others start from fptr(1).
        ' A zero pointer means there is no side to search.
        If piDurchlauf = 2 Or pbVerbund Then
            fs = BSfeldueb(piFeldNr).fptr(2)
        Else
            fs = BSfeldueb(piFeldNr).fptr(1)
        End If

        If fs = 0 Then
            csFehlerzeile = merkFehlerzeile
            Exit Function
        End If

        ' A start side with kz bit 2 is replaced by its successor, and that successor becomes the
        ' ring's end marker.
        ndx = fs
        If (Asc_C(BS0felds(ndx).kz) And 2) = 2 Then             'nicht bei EPs
            ndx = Nachfolgerflg(ndx, 2, BS0felds, False)
            fs = ndx
        End If

        ' The loop ends only when Nachfolgerflg leads back to fs. A side with snr 0 gets a type
        ' number of 0, and the type of other sides is resolved as in MBUF_IdentifizierungSeiteNeu.
        Do
            Dim bauart As Short
            If BSurfelds(BS0felds(ndx).snr).snr > 0 Then
                If BSurfelds(BS0felds(ndx).snr).snr > 1000 Then
                    bauart = BSurfelds(BS0felds(ndx).snr).snr
                Else
                    bauart = BS1bld(BSurfelds(BS0felds(ndx).snr).snr).snr
                End If
            Else
                bauart = 0
            End If

            If bauart = piZwNr And BS0felds(ndx).anfecke = psAnfEcke And BS0felds(ndx).endecke = psEndEcke Then
                MBEL_ZuordnungGehrung_FeldSeite = ndx
                csFehlerzeile = merkFehlerzeile
                Exit Function
            End If

            ndx = Nachfolgerflg(ndx, 2, BS0felds, False)

        Loop While ndx <> fs

        csFehlerzeile = merkFehlerzeile

    End Function

    ''' <summary>
    ''' Looks only at later positions in BS0einlf, so each pair is found once, from its earlier
    ''' insert. Returns True only when a record is added.
    ''' </summary>
    Public Function MBEL_ZuordnungGehrung_Konter(ByRef psVgl As String, ByRef piBedVerbund As Short, ByRef piIdx As Short, ByRef piLage As Short, ByRef piVglFeldSeite As Short, ByRef psAnschluss As String, ByRef pbSperre(,) As Boolean, ByRef BS0fz As Tfzaehler, ByRef BS0einlf() As Short, ByRef BS0einl() As Teinleger, ByRef BS0iverb() As Tiverbindung, ByRef BS0einlgehr() As TzuordnungGehrung) As Boolean
        ' ********************************************************************************
        ' Konter bilden und füllen
        ' ********************************************************************************

        Dim merkFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 10

        Dim ndx2 As Short
        Dim OppndxLage As Short
        Dim vglFts As String = String.Empty
        Dim gefunden2 As Boolean
        Dim oppVglfeldseite As Short

        MBEL_ZuordnungGehrung_Konter = False

        ' The partner must use its opposite end: end 1 pairs with end 2, and end 2 with end 1.
        OppndxLage = 3 - piLage


        For ndx2 = piIdx + 1 To BS0fz.einlf
            If BS0einlf(ndx2) > 0 Then
                If (Asc_C(BS0einl(BS0einlf(ndx2)).kz) And 9) = 0 Then
                    If psVgl = BS0einl(BS0einlf(ndx2)).ebene.ToString & BS0einl(BS0einlf(ndx2)).rang.ToString Then
                        ' A candidate must have the same ebene and rang key, the same bit 128 of
                        ' kz and clear bits 1 and 8.
                        If (Asc_C(BS0einl(BS0einlf(ndx2)).kz) And 128) = piBedVerbund Then

                            MBEL_ZuordnungGehrung_DatenAusVerb(BS0einlf(ndx2), OppndxLage, gefunden2, oppVglfeldseite, vglFts, BS0einl, BS0iverb)
                            ' The candidate's connection part number must equal piVglFeldSeite,
                            ' and its opposite end must still be free.
                            If oppVglfeldseite = piVglFeldSeite And pbSperre(BS0einlf(ndx2), OppndxLage) = False Then
                                ' For example, with insert 4 end 1 and insert 9 end 2 both "GS",
                                ' the new record holds (4, 1, 9, 2) and both ends are locked.
                                If vglFts = psAnschluss Then
                                    MBEL_ZuordnungGehrung_Konter = True
                                    BS0fz.einlgehr = BS0fz.einlgehr + 1
                                    ReDim Preserve BS0einlgehr(BS0fz.einlgehr)
                                    Initialize(BS0einlgehr)
                                    BS0einlgehr(BS0fz.einlgehr).iIdx1 = BS0einlf(piIdx)
                                    BS0einlgehr(BS0fz.einlgehr).iLage1 = piLage
                                    BS0einlgehr(BS0fz.einlgehr).iIdx2 = BS0einlf(ndx2)
                                    BS0einlgehr(BS0fz.einlgehr).iLage2 = OppndxLage
                                    pbSperre(BS0einlf(piIdx), piLage) = True
                                    pbSperre(BS0einlf(ndx2), OppndxLage) = True
                                End If
                                ' The search stops at the first candidate that passes the side and
                                ' lock test, whether or not its connection code matched.
                                csFehlerzeile = merkFehlerzeile
                                Exit Function
                            End If
                        End If
                    End If
                End If
            End If
        Next ndx2

        csFehlerzeile = merkFehlerzeile

    End Function
End Module
