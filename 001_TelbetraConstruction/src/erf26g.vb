Imports Telbetra.Construction.Types

''' <summary>
''' Anliegende Felder: welche Feldseiten an welchem Blendrahmenteil und an welcher
''' Pfostenseite liegen.
''' </summary>
Public Module erf26g
    Const klModul As Short = 6098
    ''' <summary>
    ''' Base for the markers written to csFehlerzeile; each routine adds its own offset (+2 in
    ''' ANLF_Erfassung, +4 in ANLF_Vents).
    ''' </summary>
    Const klModulID As Integer = 6098000

    ''' <summary>
    ''' Erfasst für jedes Blendrahmenteil (BS0AnlfIdxBld(b)) und jede Pfostenseite
    ''' (BS0AnlfIdxPf((p - 1) * 2 + Seite), Seite 1 links, 2 rechts der Pfostenachse) die
    ''' anliegenden Feldseiten (Feld, Feldseite, Lage, Falz). iFalzwechsel Bit 2: die anliegenden
    ''' Felder haben verschiedene Falze.
    ''' </summary>
    Public Sub ANLF_Erfassung(ByVal piDurchlauf As Short, ByRef BS0z As Tzaehler, _
                              ByRef BS0AnlfIdxBld() As IndexAnliegendeFelderErf, ByRef BS0AnlfBld() As AnliegendeFelderErf, _
                              ByRef BS0AnlfIdxPf() As IndexAnliegendeFelderErf, ByRef BS0AnlfPf() As AnliegendeFelderErf, _
                              ByRef BS0bldueb() As Tbldueberblick, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0bld() As Tblendrahmen, _
                              ByRef BS0prs() As Tprs, ByRef BS0felds() As Tfeldseite)
        ' The caller's csFehlerzeile is kept and put back at the end, so the marker only covers
        ' the run of this routine.
        Dim lError As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 2

        ' Je Feldseite: Blendrahmenteil bzw. Pfostenseite, an dem sie liegt.
        Dim iAnzSeiten As Short = CShort(UBound(BS0felds))
        ' All three arrays are indexed by field-side number. A 0 entry means the side was not
        ' reached from any field, or lies at neither a frame part nor a post.
        Dim iFeldDerSeite(iAnzSeiten) As Short
        Dim iBldDerSeite(iAnzSeiten) As Short
        ' Combined post index (p - 1) * 2 + side, so post 3 on side 2 gives 6; the range 1 to PRS
        ' * 2 matches BS0AnlfIdxPf.
        Dim iPfIdxDerSeite(iAnzSeiten) As Short
        Dim f As Short
        Dim s As Short
        For f = 1 To BSz.feldueb
            Dim iStart As Short = BSfeldueb(f).fptr(piDurchlauf)
            ' Fields with no start side in this pass, or with a start beyond BS0felds, are
            ' skipped.
            If iStart <= 0 OrElse iStart > iAnzSeiten Then Continue For
            s = iStart
            Dim iZaehl As Short = 0
            Do
                iFeldDerSeite(s) = f
                Dim iU As Short = BS0felds(s).snr
                If iU > 0 AndAlso iU <= BSz.urfseite Then
                    Dim b As Short = BSurfelds(iU).snr
                    If b > 0 AndAlso b <= BS0z.bld Then
                        ' A frame part whose snr is above 1000 stands for post snr - 1000, but
                        ' only while that number is within PRS; otherwise it is kept as frame part
                        ' b.
                        If BS0bld(b).snr > 1000 AndAlso BS0bld(b).snr - 1000 <= BS0z.PRS Then
                            Dim p As Short = BS0bld(b).snr - 1000S
                            iPfIdxDerSeite(s) = CShort((p - 1) * 2 + ANLF_PfostenSeite(p, BS0felds(s).aussen, BS0prs))
                        Else
                            iBldDerSeite(s) = b
                        End If
                    End If
                End If
                ' The walk ends back at the start side, on a 0 successor, or after more steps than
                ' there are sides, so a broken chain cannot loop forever.
                s = Nachfolgerflg(s, 0, BS0felds)
                iZaehl = iZaehl + 1S
            Loop Until s = iStart OrElse s <= 0 OrElse iZaehl > iAnzSeiten
        Next f

        BS0z.iAnzAnlfBld = 0
        ReDim BS0AnlfIdxBld(BS0z.bld)
        Utility.Initialize(BS0AnlfIdxBld)
        ' The data array restarts at element 0, so the first entry written is 1 and iPtrDaten 0
        ' never points at data.
        ReDim BS0AnlfBld(0)
        Utility.Initialize(BS0AnlfBld)
        Dim b2 As Short
        For b2 = 1 To BS0z.bld
            ' Each call appends only the sides of part b2, so every part's entries are contiguous
            ' from its iPtrDaten.
            ANLF_Aufnehmen(b2, iBldDerSeite, iFeldDerSeite, BS0felds, BS0z.iAnzAnlfBld, BS0AnlfIdxBld(b2), BS0AnlfBld)
        Next b2

        BS0z.iAnzAnlfPf = 0
        ReDim BS0AnlfIdxPf(BS0z.PRS * 2)
        Utility.Initialize(BS0AnlfIdxPf)
        ReDim BS0AnlfPf(0)
        Utility.Initialize(BS0AnlfPf)
        Dim k As Short
        For k = 1 To CShort(BS0z.PRS * 2)
            ANLF_Aufnehmen(k, iPfIdxDerSeite, iFeldDerSeite, BS0felds, BS0z.iAnzAnlfPf, BS0AnlfIdxPf(k), BS0AnlfPf)
        Next k

        csFehlerzeile = lError
    End Sub

    ''' <summary>
    ''' Hängt die Feldseiten an, deren Zuordnung piWo ist, und trägt Zeiger, Anzahl und
    ''' Falzwechsel in den Indexsatz ein.
    ''' </summary>
    Private Sub ANLF_Aufnehmen(ByVal piWo As Short, ByRef piWoDerSeite() As Short, ByRef piFeldDerSeite() As Short, ByRef BS0felds() As Tfeldseite, _
                               ByRef piAnz As Short, ByRef ptIdx As IndexAnliegendeFelderErf, ByRef ptDaten() As AnliegendeFelderErf)
        Dim s As Short
        Dim eFalz1 As Single = 0
        For s = 1 To CShort(UBound(piWoDerSeite))
            ' The place numbers passed in start at 1, so sides left at 0 never match.
            If piWoDerSeite(s) <> piWo OrElse piFeldDerSeite(s) = 0 Then Continue For
            piAnz = piAnz + 1S
            ReDim Preserve ptDaten(piAnz)
            Utility.Initialize(ptDaten)
            ptDaten(piAnz).iFeldNr = piFeldDerSeite(s)
            ptDaten(piAnz).iFeldSeite = s
            ptDaten(piAnz).tKoord = BS0felds(s).aussen.Clone()
            Dim iU As Short = BS0felds(s).snr
            If iU > 0 AndAlso iU <= BSz.urfseite Then ptDaten(piAnz).eFalz = BSurfelds(iU).eFalz
            ' The first side sets the pointer and the reference falz; with falz 12, 12, 15 the
            ' third side sets value 2 in iFalzwechsel.
            If ptIdx.iAnzFeld = 0 Then
                ptIdx.iPtrDaten = piAnz
                eFalz1 = ptDaten(piAnz).eFalz
            ElseIf ptDaten(piAnz).eFalz <> eFalz1 Then
                ptIdx.iFalzwechsel = ptIdx.iFalzwechsel Or 2S
            End If
            ptIdx.iAnzFeld = ptIdx.iAnzFeld + 1S
        Next s
    End Sub

    ''' <summary>
    ''' Seite des Pfostens p, an der eine Feldseite liegt: 1 links, 2 rechts der Pfostenachse
    ''' (Mitte der Feldseite gegen die Achse vom Anfang zum Ende).
    ''' </summary>
    Private Function ANLF_PfostenSeite(ByVal p As Short, ByVal ptSeite As echtkoord, ByRef BS0prs() As Tprs) As Short
        Dim k As echtkoord = BS0prs(p).koord
        Dim mx As Double = (ptSeite.ax + ptSeite.ex) / 2
        Dim my As Double = (ptSeite.ay + ptSeite.ey) / 2
        ' Cross product of the post axis with the vector to the side's midpoint. Axis
        ' (0,0)-(0,100) and midpoint (-50,50) give 0*50 - 100*(-50) = 5000, so side 1.
        Dim dKreuz As Double = (k.ex - k.ax) * (my - k.ay) - (k.ey - k.ay) * (mx - k.ax)
        ' A midpoint lying exactly on the axis gives 0 and counts as side 1.
        Return If(dKreuz >= 0, 1S, 2S)
    End Function

    ''' <summary>
    ''' Anlagen für die Lüfter (Vent_Ablauf): anliegende Festfelder je Blendrahmenteil
    ''' (BSanlBldfeld, Element = Blendrahmenteil), Pfosten an jedem Blendrahmenteil
    ''' (BSanlPfosten, Element = Blendrahmenteil, 3000 + Pfosten am Pfosten selbst) und die
    ''' anliegenden Flügel je Pfostenseite (BSanlfIdxPf/BSAnlfPf wie im ersten Durchlauf).
    ''' </summary>
    Public Sub ANLF_Vents()
        Dim lError As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 4

        ' Both lists are rebuilt from scratch on every call, with element 0 unused.
        BSstpz(1).iAnlBldFelder = 0
        ReDim BSanlBldfeld(0)
        Utility.Initialize(BSanlBldfeld)
        BSstpz(1).iAnlPfosten = 0
        ReDim BSanlPfosten(0)
        Utility.Initialize(BSanlPfosten)

        Dim b As Short
        Dim j As Short
        ' Relies on ANLF_Erfassung having already filled the BS1 arrays; with no frame entries the
        ' frame pass is skipped.
        If BS1z.iAnzAnlfBld > 0 Then
            For b = 1 To BS1z.bld
                For j = 1 To BS1AnlfIdxBld(b).iAnzFeld
                    ' Entries of part b lie contiguously from iPtrDaten, so j - 1 steps through
                    ' them; a part with iAnzFeld 0 adds nothing.
                    With BS1AnlfBld(BS1AnlfIdxBld(b).iPtrDaten + j - 1)
                        ' Festfelder (Bildfelder) haben keinen Flügel (kein hz-Bit 64).
                        If (Asc_C(BSfeldueb(.iFeldNr).hz) And 64) = 0 Then
                            ANLF_InfoAufnehmen(BSstpz(1).iAnlBldFelder, BSanlBldfeld, b, .iFeldNr, .iFeldSeite)
                        End If
                    End With
                Next j
            Next b
        End If

        Dim p As Short
        For p = 1 To BS1z.PRS
            ' Posts marked "F" get no entries at all.
            If BS1prs(p).kz = "F"c Then Continue For
            ' Entries keyed by the frame part at the post's start (iIdSL 1) and end (iIdSL 2).
            If BS1prs(p).aptr > 0 Then ANLF_InfoAufnehmen(BSstpz(1).iAnlPfosten, BSanlPfosten, BS1prs(p).aptr, p, 1)
            If BS1prs(p).eptr > 0 Then ANLF_InfoAufnehmen(BSstpz(1).iAnlPfosten, BSanlPfosten, BS1prs(p).eptr, p, 2)
            ' One more entry keyed by the post itself, 3000 + p, for example 3004 for post 4, with
            ' iIdSL 0.
            ANLF_InfoAufnehmen(BSstpz(1).iAnlPfosten, BSanlPfosten, CShort(3000 + p), p, 0)
        Next p

        ' The post-side lists are copied element by element with Clone, so BSanlfIdxPf and
        ' BSAnlfPf mirror the first pass.
        ReDim BSanlfIdxPf(UBound(BS1AnlfIdxPf))
        For j = 0 To CShort(UBound(BS1AnlfIdxPf))
            BSanlfIdxPf(j) = BS1AnlfIdxPf(j).Clone()
        Next j
        ReDim BSAnlfPf(UBound(BS1AnlfPf))
        For j = 0 To CShort(UBound(BS1AnlfPf))
            BSAnlfPf(j) = BS1AnlfPf(j).Clone()
        Next j

        csFehlerzeile = lError
    End Sub

    Private Sub ANLF_InfoAufnehmen(ByRef piAnz As Short, ByRef ptInfo() As InfoAnliegend, ByVal piIdx As Short, ByVal piIdFP As Short, ByVal piIdSL As Short)
        ' Grows the array by one per call; the caller's counter is both the count and the new
        ' element's index.
        piAnz = piAnz + 1S
        ReDim Preserve ptInfo(piAnz)
        Utility.Initialize(ptInfo)
        ptInfo(piAnz).iIdx = piIdx
        ptInfo(piAnz).iIdFP = piIdFP
        ptInfo(piAnz).iIdSL = piIdSL
    End Sub

End Module
