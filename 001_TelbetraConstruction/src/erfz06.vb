' Walks circular linked lists kept in arrays, and keeps a table of change records that other
' routines write and read back. Most walkers start at an index and follow wptr or zptr links,
' passing over entries whose kz flag character shares bits with a mask. They stop at the first
' free entry or on returning to the start, while VorgaengerGlasseite and VorgaengerSprfeldseite go
' round the whole wptr ring instead. Rahmenaenderungupdate finds or appends a Trahmenupdate row
' keyed by typ and by mask-selected keys, and marks the changed fields in its chbyte;
' Rahmenaenderungensuchen copies the marked fields into a Datenausbldupdate. ALLG_EckPtrStulp and
' RahmenTeilungen build on that search, and Idx_SprosseTeiltEinleger matches a key built by
' ALLG_SprossenId against BSsprteinl.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

Public Module erfz06

  '***PDR*******************************
  '*                                  *
  '*  Funktion für allgemeine Zwecke  *
  '*    Name: erfz06.BAS              *
  '*    Version: 2.10 vom 09.06.2021  *
  '*                                  *
  '************************************

  Private Const klModul As Short = 6196        'Konstante für das aktuelle Modul
  ''' <summary>
  ''' Each routine in the module stores klModulID plus its own fixed offset in the shared
  ''' csFehlerzeile while it runs, so the value shows which routine is active.
  ''' </summary>
  Private Const klModulID As Integer = 6196000 'Konstante für das aktuelle Modul

  '***PDR*************************************************
  '*                                                   *'
  '*  Eckdaten des aktuellen Stulpprofils ermitteln    *'
  '*    Name: ALLG_EckPtrStulp.FKT                     *'
  '*    Kurzname: nicht benötigt bei Frameworkfunktion *'
  '*    Version: 1.04 vom 18.09.2009                   *'
  '*                                                   *'
  '*****************************************************'
  Public Function ALLG_EckPtrStulp(ByRef piDurchlauf As Short,
                      ByRef piPnr As Short,
                      ByRef piFeldNr As Short,
                      ByRef piSeite As Short,
                      ByRef piLage As Short,
                      ByRef BS0felds() As Tfeldseite,
                      Optional ByRef pbStulpZusatzprofil As Boolean = False) As Short

    ' Returns a corner pointer for one end of side piSeite. It picks a variant row and a column
    ' from the geometry and reads the default pointer from SSKstvar. Unless pbStulpZusatzprofil is
    ' set, a stored Q-type change record for piPnr may then override that pointer.
    Dim liCsl As Integer
    ' Saves the caller's csFehlerzeile so it can be restored at the end; the same save, set and
    ' restore frame wraps every routine in the module.
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 2

    Dim liZaehler As Short
    Dim liFeldNr As Short, liVgl As Short, liStVar As Short, liStBldVar As Short, liKurs As Short
    Dim leGlx As Single, leGly As Single, leX As Single, leY As Single, leStX As Single, leStY As Single

    Dim tSdaten As New Datenausbldupdate

    ' Maps the kurs digit to a pair index by rounding up halves: kurs 1 or 2 gives 1, 3 or 4 gives
    ' 2, 5 gives (5+1)\2 = 3, and 7 or 8 gives 4.
    liKurs = CShort((Val(BS0felds(piSeite).kurs) + 1) \ 2)                ' Kurs angeben (1,2/3,4/5,6/7,8)
    ' This starting variant is only an input to STDK_StulpVariante below, together with the fsys
    ' value of the current pass.
    liStVar = BSfeldupd(piFeldNr).iStVar(liKurs)

    ' piLage 1 takes the neighbour found by Vorgaengerflg (mask 4) and the e-coordinates of both
    ' outer edges. Any other value takes the Nachfolgerflg neighbour and the a-coordinates, so the
    ' two points compared are always matching ends.
    If piLage = 1 Then                                        ' Item1 = Beginn
      liFeldNr = Vorgaengerflg(piSeite, 4, BS0felds)          ' liFeldNr Vorgänger von Seite
      leGlx = BS0felds(piSeite).aussen.ex                     ' X-Wert von HpktX (KurlindexNr)
      leGly = BS0felds(piSeite).aussen.ey
      leStX = BS0felds(liFeldNr).aussen.ex                     ' X-Wert von HpktX (KurlindexNr)
      leStY = BS0felds(liFeldNr).aussen.ey
    Else
      liFeldNr = Nachfolgerflg(piSeite, 4, BS0felds)
      leGlx = BS0felds(piSeite).aussen.ax
      leGly = BS0felds(piSeite).aussen.ay
      leStX = BS0felds(liFeldNr).aussen.ax                     ' X-Wert von HpktX (KurlindexNr)
      leStY = BS0felds(liFeldNr).aussen.ay
    End If
    ' Column 1 is kept only when the neighbour has typ "l" and the point returned by Lot lies
    ' within 0.01 of the neighbour's own end point in both X and Y. Any other neighbour type, or a
    ' larger gap, selects column 2.
    liStBldVar = 1
    If BS0felds(liFeldNr).typ <> "l" Then liStBldVar = 2
    ' Lot gets both end points of the neighbour's outer edge plus the side's end point, and writes
    ' into leX/leY. When Lot is skipped, leX/leY stay 0, but the column is already 2 then, so the
    ' comparison below changes nothing.
    If liStBldVar = 1 Then Lot(BS0felds(liFeldNr).aussen.ax, BS0felds(liFeldNr).aussen.ay, BS0felds(liFeldNr).aussen.ex, BS0felds(liFeldNr).aussen.ey, leGlx, leGly, leX, leY)
    If Math.Abs(leStX - leX) > 0.01 Or Math.Abs(leStY - leY) > 0.01 Then liStBldVar = 2

    ' The row index follows the side's kurs: for 1 or 3 it equals piLage, and for 5 or 7 the ends
    ' swap (piLage 1 gives 3 - 1 = 2). For any other kurs, liZaehler stays 0.
    Select Case BS0felds(piSeite).kurs
      Case "1", "3"
        liZaehler = piLage
      Case "5", "7"
        liZaehler = CShort(3 - piLage)
    End Select

    ' The variant actually used comes from STDK_StulpVariante, fed with this pass's fsys entry for
    ' the field and the starting variant.
    liVgl = BSfeldueb(piFeldNr).fsys(piDurchlauf)
    liStVar = STDK_StulpVariante(liVgl, liStVar)
    ' With pbStulpZusatzprofil, the result is read straight from yStZusEckPtr and no change
    ' records are consulted.
    If pbStulpZusatzprofil Then
      ALLG_EckPtrStulp = SSKstvar(liStVar).yStZusEckPtr(liStBldVar, liZaehler)      '  Aufrufallgameckptr
    Else
      ' The default pointer goes into ptr(3) for piLage 1 or ptr(4) for piLage 2, which is the
      ' slot the search below may overwrite.
      tSdaten.ptr(2 + piLage) = SSKstvar(liStVar).yStEckPtr(liStBldVar, liZaehler)

      ' Pass 1 reads the change table BS1bldupd, with its count in BS1z.rahmupd; any other pass
      ' number uses the BS2 table.
      If piDurchlauf = 1 Then
        ' Condition 1 matches only idnr1 = piPnr on Q records. was = 8 * piLage selects chbyte bit
        ' 8 (ptr(3)) or bit 16 (ptr(4)), and abbruch -1 stops at the newest match. So a record
        ' that flagged that pointer replaces the default; otherwise the default stays.
        Rahmenaenderungensuchen(tSdaten, 1, 8 * piLage, -1, "Q", piPnr, " ", " ", 0, BS1z.rahmupd, BS1bldupd, False)
      Else
        Rahmenaenderungensuchen(tSdaten, 1, 8 * piLage, -1, "Q", piPnr, " ", " ", 0, BS2z.rahmupd, BS2bldupd, False)
      End If

      ' The slot now holds either the table default or the pointer taken from the newest matching
      ' record.
      ALLG_EckPtrStulp = tSdaten.ptr(2 + piLage)
    End If


Endfunktion:
    csFehlerzeile = liCsl
  End Function


  '***PDR*******************************************************
  '*                                                         *
  '*  Funktion allg. Zwecke: Ermitteln eines Nachfolgers     *
  '*            mit bestimmten  Merkmalen                    *
  '*    Name: ALLG_NachfolgerSprRahmen.FKT                   *
  '*    Kurzname: erfz06.BFK                                 *
  '*    Version: 1.05 vom 26.05.2003                         *
  '*                                                         *
  '***********************************************************
  Public Function ALLG_NachfolgerSprRahmen(ByRef piSnr As Short,
                           ByRef piVgl As Short,
                           ByRef BSvssprfeldseite() As Tvorsatzrahmenseite) As Short
    ' Finds the next entry after piSnr in the wptr ring whose kz code has none of the piVgl bits
    ' set.
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 4

    Dim liWptr As Short
    liWptr = piSnr
    ' The loop steps at least once, so piSnr itself is returned only after a full circle, whatever
    ' its own flags. The wptr chain must lead back to piSnr, otherwise the loop does not end.
    Do
      liWptr = BSvssprfeldseite(liWptr).wptr
    Loop Until (Asc_C(BSvssprfeldseite(liWptr).kz) And piVgl) = 0 Or liWptr = piSnr

    ALLG_NachfolgerSprRahmen = liWptr

    csFehlerzeile = liCsl
  End Function


  '***PDR*******************************************************
  '*                                                         *
  '*  Funktion allg. Zwecke: Ermitteln eines Vorgänger       *
  '*          mit bestimmten  Merkmalen                      *
  '*    Name: ALLG_VorgaengerSprRahmen.FKT                   *
  '*    Kurzname: erfz06.BFK                                 *
  '*    Version: 1.05 vom 26.05.2003                         *
  '*                                                         *
  '***********************************************************
  Public Function ALLG_VorgaengerSprRahmen(ByRef piSnr As Short,
                           ByRef piVgl As Short,
                           ByRef BSvssprfeldseite() As Tvorsatzrahmenseite) As Short
    ' Walks forward along wptr, not along a back link, and stops at a free entry whose own wptr is
    ' piSnr, that is, the entry directly before piSnr in the ring.
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 6

    Dim liZptr As Short
    liZptr = piSnr
    ' VB evaluates And before Or, so the test reads (free And next-is-start) Or back-at-start. If
    ' the entry just before piSnr carries a piVgl bit, the walk goes on to piSnr, and piSnr is
    ' returned.
    Do
      liZptr = BSvssprfeldseite(liZptr).wptr
    Loop Until (Asc_C(BSvssprfeldseite(liZptr).kz) And piVgl) = 0 And BSvssprfeldseite(liZptr).wptr = piSnr Or liZptr = piSnr

    ALLG_VorgaengerSprRahmen = liZptr

    csFehlerzeile = liCsl
  End Function


  '***PDR**********************************************
  '*                                               *'
  '*  Ermitteln der UfgNummer zur zugehörigen Bld  *'
  '*    Name: erfz06.BFK                           *'
  '*    Version: 1.01 vom 12.10.1999               *'
  '*                                               *'
  '*************************************************'
  Public Function Bldueberblicknr(ByRef bnr As Short, ByRef BS0zzwnb As Short, ByRef BS0zwnb() As Tzwbldnachbld) As Short
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 8

    Dim liZwnb As Short

    ' The result is 1 when no row in 1..BS0zzwnb has the given bnr, including when the count is 0
    ' or less; otherwise it is the unr of the lowest matching row.
    Bldueberblicknr = 1
    For liZwnb = 1 To BS0zzwnb
      If BS0zwnb(liZwnb).bnr = bnr Then
        Bldueberblicknr = BS0zwnb(liZwnb).unr
        GoTo Endefunktion
      End If
    Next liZwnb


Endefunktion:
    csFehlerzeile = liCsl
  End Function


  '***PDR********************************************
  '*                                             *'
  '*  Funktion holen zur linken Seite            *'
  '*    Name: erfz06.BFK                         *'
  '*    Version: 1.01 vom 20.09.1999             *'
  '*                                             *'
  '***********************************************'
  Public Function Nachfolgerbld(ByRef k As Short, ByRef vgl As Short, ByRef BS0bld() As Tblendrahmen) As Short
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 10

    ' Same forward walk as the other successor helpers, over BS0bld: it returns the first entry
    ' after k whose kz code shares no bit with vgl, or k after a full circle.
    Dim liW As Short
    liW = k
    Do
      liW = BS0bld(liW).wptr
    Loop Until (Asc_C(BS0bld(liW).kz) And vgl) = 0 Or liW = k
    Nachfolgerbld = liW

    csFehlerzeile = liCsl
  End Function


  '***PDR********************************************
  '*                                             *
  '*  Funktion holen Nachfolger in dyn. Feld     *
  '*    Name: erfz06.BFK                         *
  '*    Version: 1.01 vom 29.01.1999             *
  '*                                             *
  '***********************************************
  Public Function Nachfolgerbldfeld(ByRef k As Short, ByRef piVgl As Short, ByRef BS0bldfelds() As Tbldfeldseite) As Short
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 12

    ' Successor walk over BS0bldfelds, using its iWptr link and sKz flag character instead of wptr
    ' and kz.
    Dim liW As Short
    liW = k
    Do
      liW = BS0bldfelds(liW).iWptr
    Loop Until (Asc_C(BS0bldfelds(liW).sKz) And piVgl) = 0 Or liW = k
    Nachfolgerbldfeld = liW

    csFehlerzeile = liCsl
  End Function


  '***PDR*********************************************
  '*                                             *'
  '*  Funktion zur Ermittlung Rastereinsatz      *'
  '*    Name: erfz06.BFK                         *'
  '*    Version: 1.02 vom 21.08.2002             *'
  '*                                             *'
  '***********************************************'
  Public Function Nachfolgerbldraster(ByRef piK As Short) As Short
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 14

    ' Cyclic step through indices 1..btz, where the last index wraps to 1. Example with btz 4: 2
    ' gives 3 and 4 gives 1.
    If piK = btz Then
      Nachfolgerbldraster = 1
    Else
      Nachfolgerbldraster = CShort(piK + 1)
    End If

    csFehlerzeile = liCsl
  End Function


  '***PDR*************************************************
  '*                                             *'
  '*  Funktion holen Nachfolger                  *'
  '*    Name: erfz06.BFK                         *'
  '*    Version: 1.02 vom 04.01.2010             *'
  '*                                             *'
  '***********************************************'
  Public Function Nachfolgerflg(ByVal k As Integer, ByVal piVgl As Integer, ByRef BS0felds() As Tfeldseite, Optional ByVal pbMit2PktBockSeiten As Boolean = False) As Short
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 16

    ' Works in Integer and narrows with CShort only at the end; the two modes differ only in how
    ' hz bit 8 is treated.
    Dim liW As Integer
    liW = k
    ' With pbMit2PktBockSeiten, an entry stops the walk if it is free of piVgl bits or if its hz
    ' code has bit 8, so such entries are accepted even when flagged.
    If pbMit2PktBockSeiten Then
      Do
        liW = BS0felds(liW).wptr
        If (Asc_C(BS0felds(liW).kz) And piVgl) = 0 OrElse (Asc_C(BS0felds(liW).hz) And 8) > 0 Then Exit Do
      Loop Until liW = k
    Else
      ' Without pbMit2PktBockSeiten, an entry must be free of piVgl bits and have hz bit 8 clear,
      ' so entries with hz bit 8 are always skipped. In both modes the Exit Do test runs before
      ' Loop Until, so k is returned on reaching it, whether it qualifies or not.
      Do
        liW = BS0felds(liW).wptr
        If (Asc_C(BS0felds(liW).kz) And piVgl) = 0 AndAlso (Asc_C(BS0felds(liW).hz) And 8) = 0 Then Exit Do
      Loop Until liW = k
    End If

    Nachfolgerflg = CShort(liW)

    csFehlerzeile = liCsl
  End Function


  '***PDR********************************************
  '*                                             *
  '*  Funktion holen Nachfolger                  *
  '*    Name: erfz06.BFK                         *
  '*    Version: 1.02 vom 03.02.2010             *
  '*                                             *
  '***********************************************
  Public Function Nachfolgerurflg(ByVal k As Integer, ByVal piVgl As Integer) As Short
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 18

    ' Successor walk over the shared BSurfelds array, which is not passed in as a parameter.
    Dim liW As Integer
    liW = k
    Do
      liW = BSurfelds(liW).wptr
    Loop Until (Asc_C(BSurfelds(liW).kz) And piVgl) = 0 Or liW = k

    Nachfolgerurflg = CShort(liW)

    csFehlerzeile = liCsl
  End Function


  '***PDR**********************************************
  '*                                               *'
  '*  Funktion holen Nachfolger für Glasseite      *'
  '*    Name: erfz06.BFK                           *'
  '*    Version: 1.01 vom 25.09.1999               *'
  '*                                               *'
  '*************************************************'
  Public Function NachfolgerGlasseite(ByVal piIdx As Short, ByVal piVgl As Short) As Short
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 19

    Dim liW As Short

    ' Successor walk over the shared BSglasseite array, with the same stop rule as the other
    ' successor helpers.
    liW = piIdx
    Do
      liW = BSglasseite(liW).wptr
    Loop Until (Asc_C(BSglasseite(liW).kz) And piVgl) = 0 Or liW = piIdx

    NachfolgerGlasseite = liW

    csFehlerzeile = liCsl
  End Function


  '***PDR*************************************************
  '*                                             *'
  '*  Funktion holen Nachfolger in dyn. Feld     *'
  '*    Name: erfz06.BFK                         *'
  '*    Version: 1.01 vom 29.01.1999             *'
  '*                                             *'
  '***********************************************'
  Public Function NachfolgerGlasleiste(ByRef piIdx As Short, ByRef piVgl As Short) As Short
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 20

    Dim liW As Short
    ' Successor walk over the shared BSglasleiste array, via iWptr and sKz.
    liW = piIdx
    Do
      liW = BSglasleiste(liW).iWptr
    Loop Until (Asc_C(BSglasleiste(liW).sKz) And piVgl) = 0 Or liW = piIdx
    NachfolgerGlasleiste = liW

    csFehlerzeile = liCsl
  End Function


  '***PDR*************************************************
  '*                                             *'
  '*  Funktion holen Nachfolger                  *'
  '*    Name: erfz06.BFK                         *'
  '*    Version: 1.02 vom 19.02.1999             *'
  '*                                             *'
  '***********************************************'
  Public Function Nachfolgerzwbld(ByRef k As Short, ByRef vgl As Short, ByRef BS0zwbld() As Tzwblendrahmen) As Short
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 22

    Dim liW As Short
    ' Successor walk over BS0zwbld, with the same stop rule as Nachfolgerbld.
    liW = k
    Do
      liW = BS0zwbld(liW).wptr
    Loop Until (Asc_C(BS0zwbld(liW).kz) And vgl) = 0 Or liW = k
    Nachfolgerzwbld = liW

    csFehlerzeile = liCsl
  End Function


  '***PDR*******************************************
  '*                                            *
  '*  Funktion Prüfung auf nur eine Bldseite    *
  '*    Name: erfz06.bas                        *
  '*    Version: 1.01 vom 10.12.1998            *
  '*                                            *
  '**********************************************
  Public Function NurEineBldseite(ByRef BS0zbld As Short, ByRef BS0bld() As Tblendrahmen) As Boolean
    Dim liCsl As Integer, liCount As Short, liZaehler As Short
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 24

    ' Starts at True and counts rows 1..BS0zbld whose fz is not "F". The second such row sets
    ' False and ends the loop, so zero or one such row leaves True.
    NurEineBldseite = True
    liCount = 0
    For liZaehler = 1 To BS0zbld
      If BS0bld(liZaehler).fz <> "F" Then
        liCount = CShort(liCount + 1)
        If liCount > 1 Then
          NurEineBldseite = False
          Exit For
        End If
      End If
    Next liZaehler

    csFehlerzeile = liCsl
  End Function


  '***ALT+247********************************************************************** 
  '*                                                                            *  '
  '*  Funktion Prüfen, ob Rahmenänderung für eine Seite vorhanden ist           *  '
  '*                                                                            *  '
  '*  Parameter:  piBeding       Bedingung, wann eine Rahmenänderung vorhanden  *  '
  '*                             ist (Kennung-Item1-Item2-Item3)                *  '
  '*              ptSdaten       Sollausblendatenzeile                          *  '
  '*              ptRdaten       Ist-Ausblendatenzeile                          *  '
  '*              piWas          Kennzeichen, was sich in ptRdaten geändert     *  '
  '*                             hat (Breite-Pt1-Pt2-Pt3-Pt4)                   *  '
  '*              psTyp          Bauteil                                        *  '
  '*              piIdNr1        Bauteilnummer                                  *  '
  '*              psIdNr2        Administrationskennung                         *  '
  '*              psIdNr3        Seite                                          *  '
  '*              piSchicht      Schicht, 0=keine Schicht (nur noch bei alter   *  '
  '*                             Zuschnittoptimierung; In Standardversion Para- *  '
  '*                             meter für Einlegeschichten integriert)         *  ' 
  '*              BS0zrahmupd    Maximalanzahl Rahmenänderungen                 *  '
  '*              BS0bldupd      Rahmenänderungsbereich                         *  '
  '*                                                                            *  '
  '******************************************************************************
  Public Sub Rahmenaenderungupdate(ByVal ptSdaten As Datenausbldupdate,
                                   ByVal ptRdaten As Datenausbldupdate,
                                   ByVal piBeding As Integer,
                                   ByVal piWas As Integer,
                                   ByVal psTyp As String,
                                   ByVal piIdNr1 As Integer,
                                   ByVal psIdNr2 As String,
                                   ByVal psIdNr3 As String,
                                   ByRef BS0zrahmupd As Short,
                                   ByRef BS0bldupd() As Trahmenupdate,
                                   Optional ByVal piSchicht As Integer = 0)
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 28

    Dim liIndex As Short, liZaehler As Short, liZeile As Short, liWas As Short
    Dim lbBereichErweitert As Boolean

    ' Looks for the first row with the same typ whose keys match. Each bit of piBeding switches
    ' one key on: 1 idnr1, 2 idnr2, 4 idnr3, and 8 piSchicht within the character codes of
    ' ebvon..ebbis. A clear bit lets that key pass; for example, piBeding 5 compares only idnr1
    ' and idnr3.
    For liIndex = 1 To BS0zrahmupd
      If BS0bldupd(liIndex).typ = psTyp AndAlso
         ((piBeding And 1) = 1 And BS0bldupd(liIndex).idnr1 = piIdNr1 Or (piBeding And 1) = 0) AndAlso
         ((piBeding And 2) = 2 And BS0bldupd(liIndex).idnr2 = psIdNr2 Or (piBeding And 2) = 0) AndAlso
         ((piBeding And 4) = 4 And BS0bldupd(liIndex).idnr3 = psIdNr3 Or (piBeding And 4) = 0) AndAlso
         ((piBeding And 8) = 8 And Asc_C(BS0bldupd(liIndex).ebvon) <= piSchicht And piSchicht <= Asc_C(BS0bldupd(liIndex).ebbis) Or (piBeding And 8) = 0) Then
        Exit For
      End If
    Next

    ' When the For loop runs out, liIndex is BS0zrahmupd + 1. That means no row matched, so a new
    ' row is appended.
    If liIndex > BS0zrahmupd Then
      ' Recorded before the count grows: True when the array already had room beyond the used
      ' rows, and in that case TypeInit is called for the new row.
      lbBereichErweitert = UBound(BS0bldupd) > BS0zrahmupd
      BS0zrahmupd = CShort(BS0zrahmupd + 1)

      ' ReDim Preserve sets the upper bound to exactly the new count, keeping rows 1..count;
      ' Initialize then runs over the whole array.
      ReDim Preserve BS0bldupd(BS0zrahmupd)
      Initialize(BS0bldupd)

      liZeile = BS0zrahmupd
      If (lbBereichErweitert) Then TypeInit(liZeile, BS0bldupd)

      ' A new row takes the search keys, the layer range, and the Soll width and pointers 1 to 4
      ' (vbreite, vptr) from ptSdaten; an existing row keeps its own.
      BS0bldupd(liZeile).typ = GetChar(psTyp)
      BS0bldupd(liZeile).idnr1 = piIdNr1
      BS0bldupd(liZeile).idnr2 = GetChar(psIdNr2)
      BS0bldupd(liZeile).idnr3 = GetChar(psIdNr3)
      BS0bldupd(liZeile).ebvon = ptSdaten.ebvon
      BS0bldupd(liZeile).ebbis = ptSdaten.ebbis
      BS0bldupd(liZeile).vbreite = ptSdaten.breite

      For liZaehler = 1 To 4
        BS0bldupd(liZeile).vptr(liZaehler) = ptSdaten.ptr(liZaehler)
      Next liZaehler
    Else
      liZeile = liIndex
    End If

    ' From here the row takes values from ptRdaten, one field per piWas bit, and sets the same bit
    ' in chbyte. That tells Rahmenaenderungensuchen which fields were changed. Bits already set in
    ' chbyte stay set.
    If (piWas And 1) = 1 Then
      BS0bldupd(liZeile).breite = ptRdaten.breite
      ALLG_SetzeBit(BS0bldupd(liZeile).chbyte, 1, 1)
    End If

    ' liWas doubles before each test, so bits 2, 4, 8, 16 and 32 map to ptr(1) to ptr(5). Example:
    ' piWas 21 (1+4+16) copies breite, ptr(2) and ptr(4), and sets chbyte bits 1, 4 and 16.
    liWas = 1
    For liZaehler = 1 To 5
      liWas = liWas * 2
      If (piWas And liWas) = liWas Then
        BS0bldupd(liZeile).ptr(liZaehler) = ptRdaten.ptr(liZaehler)
        ALLG_SetzeBit(BS0bldupd(liZeile).chbyte, liWas, 1)
      End If
    Next liZaehler

    ' Bit 64 carries bldrunten and marks it with chbyte bit 64.
    If (piWas And 64) = 64 Then
      BS0bldupd(liZeile).bldrunten = ptRdaten.bldrunten
      ALLG_SetzeBit(BS0bldupd(liZeile).chbyte, 64, 1)
    End If

    ' piWas bit 1024 sets or clears chbyte bit 128 from verbpf, so chbyte 128 stands for verbpf =
    ' "1", not for piWas bit 128.
    If (piWas And 1024) = 1024 Then
      If ptRdaten.verbpf = "1" Then
        ALLG_SetzeBit(BS0bldupd(liZeile).chbyte, 128, 1)
      Else
        ALLG_SetzeBit(BS0bldupd(liZeile).chbyte, 128, 0)
      End If
    End If

    ' segm is copied when it is positive. A zero from ptRdaten is copied only if piWas bit 256 is
    ' set; otherwise the stored value stays.
    If ptRdaten.segm > 0 Or (ptRdaten.segm = 0 And (piWas And 256) = 256) Then
      BS0bldupd(liZeile).segm = ptRdaten.segm
      ' piWas bit 128 adds 1000 to the stored segm, so segm 3 is stored as 1003.
      If (piWas And &H80) = &H80 Then BS0bldupd(liZeile).segm = CShort(BS0bldupd(liZeile).segm + 1000)
    End If

    ' fbptr follows the same rule as segm, with bit 512 allowing a zero to be stored.
    If (ptRdaten.fbptr > 0 Or (ptRdaten.fbptr = 0 And (piWas And 512) = 512)) Then
      BS0bldupd(liZeile).fbptr = ptRdaten.fbptr
    End If

    ' Bit 2048 stores eDicke and sets iChange bit 1. Bit 4096 is checked afterwards and clears
    ' both, so when both bits are given, the clear wins.
    If (piWas And 2048) = 2048 Then
      BS0bldupd(liZeile).eDicke = ptRdaten.eDicke
      BS0bldupd(liZeile).iChange = CShort(BS0bldupd(liZeile).iChange Or 1)
    End If
    If (piWas And 4096) = 4096 Then
      BS0bldupd(liZeile).eDicke = 0
      BS0bldupd(liZeile).iChange = CShort(BS0bldupd(liZeile).iChange And Not 1)
    End If

    ' With bit 8192, piSchicht is read as a command code, not a layer. Codes 1 and 2 set iChange
    ' bits 2 and 4, and 3 and 4 clear them. 8 and 16 set and clear bit 8, and 32 and 64 set and
    ' clear bit 16. 128 sets bit 32 and clears 64, 256 does the reverse, and other values change
    ' nothing.
    If (piWas And 8192) = 8192 Then
      Select Case piSchicht
        Case 1 : BS0bldupd(liZeile).iChange = CShort(BS0bldupd(liZeile).iChange Or 2) '1. Einlegeschicht
        Case 2 : BS0bldupd(liZeile).iChange = CShort(BS0bldupd(liZeile).iChange Or 4) '2. Einlegeschicht
        Case 3 : BS0bldupd(liZeile).iChange = CShort(BS0bldupd(liZeile).iChange And Not 2) '1. Einlegeschicht entfernt
        Case 4 : BS0bldupd(liZeile).iChange = CShort(BS0bldupd(liZeile).iChange And Not 4) '2. Einlegeschicht entfernt
        Case 8 : BS0bldupd(liZeile).iChange = CShort(BS0bldupd(liZeile).iChange Or 8)
        Case 16 : BS0bldupd(liZeile).iChange = CShort(BS0bldupd(liZeile).iChange And Not 8)
        Case 32 'Beide Einlegeschichten sind von Elastischen Dichtung betroffen
          BS0bldupd(liZeile).iChange = CShort(BS0bldupd(liZeile).iChange Or 16)  '1. Schicht von Elastischer Dichtung betroffen
        Case 64
          BS0bldupd(liZeile).iChange = CShort(BS0bldupd(liZeile).iChange And Not 16)  '1. Schicht entfernt
        Case 128
          BS0bldupd(liZeile).iChange = CShort(BS0bldupd(liZeile).iChange Or 32)       'Sichtkante
          BS0bldupd(liZeile).iChange = CShort(BS0bldupd(liZeile).iChange And Not 64) 'Sichtkante entfernt
        Case 256
          BS0bldupd(liZeile).iChange = CShort(BS0bldupd(liZeile).iChange Or 64)
          BS0bldupd(liZeile).iChange = CShort(BS0bldupd(liZeile).iChange And Not 32)
      End Select
    End If

    ' Bit 16384 reads piSchicht as a bit mask: bit 1 stores eEinstAlu(0) with iChange 128, and bit
    ' 2 stores eEinstAlu(1) with iChange 256. piSchicht 3 does both.
    If (piWas And 16384) = 16384 Then
      If (piSchicht And 1) = 1 Then
        BS0bldupd(liZeile).iChange = CShort(BS0bldupd(liZeile).iChange Or 128)
        BS0bldupd(liZeile).eEinstAlu(0) = ptRdaten.eEinstAlu(0)
      End If
      If (piSchicht And 2) = 2 Then
        BS0bldupd(liZeile).iChange = CShort(BS0bldupd(liZeile).iChange Or 256)
        BS0bldupd(liZeile).eEinstAlu(1) = ptRdaten.eEinstAlu(1)
      End If
    End If

    ' Bits 32768 and 65536 each store one correction value and mark it with iChange 512 or 1024,
    ' which Rahmenaenderungensuchen checks before copying the value back.
    If (piWas And 32768) = 32768 Then
      BS0bldupd(liZeile).iChange = CShort(BS0bldupd(liZeile).iChange Or 512)
      BS0bldupd(liZeile).eKorrEinstBes = ptRdaten.eKorrEinstBes
    End If

    If (piWas And 65536) = 65536 Then
      BS0bldupd(liZeile).iChange = CShort(BS0bldupd(liZeile).iChange Or 1024)
      BS0bldupd(liZeile).eKorrEinstStd = ptRdaten.eKorrEinstStd
    End If

    'Ursprungswerte wiederherstellen
    csFehlerzeile = liCsl
  End Sub


  '***ALT+247********************************************************************** 
  '*                                                                            *  '
  '*  Funktion Rahmenänderung in Sollausblendatenzeile übertragen               *  '
  '*                                                                            *  '
  '*  Parameter:  rdaten         Sollausblendatenzeile                          *  '
  '*              was            Bedingung, wann eine Rahmenänderung vorhanden  *  '
  '*                             ist (Kennung-Item1-Item2-Item3)                *  '
  '*              abbruch        Suchen nach weiteren Rahmenänderungen          *  '
  '*                             (Abbruch-Ebene-Typ-Std. Kennung-Item1)         *  '
  '*              typ            Rahmenänderungskennung                         *  '
  '*              idnr1          Rahmenänderungin-Nr.                           *  '
  '*              ebene          Einbaubereich von-bis                          *  '
  '*              BS0zrahmupd    Maximalanzahl Rahmenänderungen                 *  '
  '*              BS0bldupd      Rahmenänderungsbereich                         *  '
  '*                                                                            *  '
  '******************************************************************************
  Public Sub Rahmenaenderungensuchen(ByRef rdaten As Datenausbldupdate, ByVal beding As Integer, ByVal was As Integer,
                                     ByVal abbruch As Integer, ByVal typ As String, ByVal idnr1 As Integer,
                                     ByVal idnr2 As String, ByVal idnr3 As String, ByVal ebene As Integer,
                                     ByRef BS0zrahmupd As Short, ByRef BS0bldupd() As Trahmenupdate,
                                     Optional ByRef pbChanged As Boolean = False, Optional ByVal pbLoeschenPT As Boolean = False)
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 26

    Dim liZaehler As Integer, liZaehler1 As Integer, liZeile As Short, liWas As Short
    Dim lbBreiteVorhanden As Boolean

    ' Scans from the last row to the first, so with a nonzero abbruch the most recently appended
    ' matching row wins. With abbruch 0 every match is applied, and older rows, handled later,
    ' overwrite newer values, except for breite. The key test is the same as in
    ' Rahmenaenderungupdate, with ebene in place of piSchicht for bit 8.
    For liZaehler = BS0zrahmupd To 1 Step -1
      If BS0bldupd(liZaehler).typ = typ AndAlso
         ((beding And 1) = 1 And BS0bldupd(liZaehler).idnr1 = idnr1 Or (beding And 1) = 0) AndAlso
         ((beding And 2) = 2 And BS0bldupd(liZaehler).idnr2 = idnr2 Or (beding And 2) = 0) AndAlso
         ((beding And 4) = 4 And BS0bldupd(liZaehler).idnr3 = idnr3 Or (beding And 4) = 0) AndAlso
         ((beding And 8) = 8 And Asc_C(BS0bldupd(liZaehler).ebvon) <= ebene And Asc_C(BS0bldupd(liZaehler).ebbis) >= ebene Or (beding And 8) = 0) Then

        ' Bits 16, 32 and 64 of beding change the stored row itself, not rdaten: 16 clears chbyte
        ' bit 4 and ptr(2), 32 zeroes fbptr, and 64 copies rdaten.ptr(2) into the row. They run in
        ' that order, so 16 together with 64 leaves the row holding rdaten's ptr(2) with chbyte
        ' bit 4 cleared.
        If (beding And 16) = 16 Then
          ALLG_SetzeBit(BS0bldupd(liZaehler).chbyte, 4, 0)
          BS0bldupd(liZaehler).ptr(2) = 0
        End If

        If (beding And 32) = 32 Then BS0bldupd(liZaehler).fbptr = 0

        If (beding And 64) = 64 Then BS0bldupd(liZaehler).ptr(2) = rdaten.ptr(2)

        ' A field is copied only when its chbyte bit is also set in was. For breite, the first
        ' match sets the value and later matches can only raise it, so rdaten ends with the
        ' largest flagged width.
        If (Asc_C(BS0bldupd(liZaehler).chbyte) And was And 1) = 1 Then
          If lbBreiteVorhanden Then
            If BS0bldupd(liZaehler).breite > rdaten.breite Then
              rdaten.breite = BS0bldupd(liZaehler).breite
            End If
          Else
            rdaten.breite = BS0bldupd(liZaehler).breite
            lbBreiteVorhanden = True
          End If
        End If

        ' Uses the same doubling as Rahmenaenderungupdate: was bits 2 to 32 select ptr(1) to
        ' ptr(5). pbChanged is only ever set here, never reset, so callers clear it first, and a
        ' match that flags only breite leaves it False. Example: was 63 takes breite and all five
        ' pointers, but not bldrunten (bit 64).
        liWas = 1
        For liZaehler1 = 1 To 5
          liWas = liWas * 2
          If (Asc_C(BS0bldupd(liZaehler).chbyte) And was And liWas) = liWas Then
            rdaten.ptr(liZaehler1) = BS0bldupd(liZaehler).ptr(liZaehler1)
            pbChanged = True
          End If
        Next liZaehler1

        If (Asc_C(BS0bldupd(liZaehler).chbyte) And was And 64) = 64 Then
          rdaten.bldrunten = BS0bldupd(liZaehler).bldrunten
        End If

        ' verbpf, segm and the fbptr test below do not depend on was. Every matching row resets
        ' verbpf to "0" and sets it to "1" only if chbyte bit 128 is on.
        rdaten.verbpf = "0"
        If (Asc_C(BS0bldupd(liZaehler).chbyte) And 128) = 128 Then  'Verbreiterung auf einer Seite
          rdaten.verbpf = "1"
        End If

        ' segm is copied from every matching row, including a zero or a value with 1000 added.
        rdaten.segm = BS0bldupd(liZaehler).segm

        ' fbptr is taken when it is positive or when chbyte bit 4 is set, so a zero fbptr is
        ' passed on only from a row with that bit.
        If BS0bldupd(liZaehler).fbptr > 0 _
           OrElse ((Asc_C(BS0bldupd(liZaehler).chbyte) And 4) > 0) Then rdaten.fbptr = BS0bldupd(liZaehler).fbptr

        ' eDicke needs both the row's iChange bit 1 and was bit &H800; bUpdateDicke tells the
        ' caller that it was set.
        If (BS0bldupd(liZaehler).iChange And 1) > 0 AndAlso (was And &H800) = &H800 Then
          rdaten.eDicke = BS0bldupd(liZaehler).eDicke
          rdaten.bUpdateDicke = True
        End If

        ' Each of was bits 8192, 16384, 32768 and 65536 copies the whole iChange. The last three
        ' also copy their own values, but only when the matching iChange bit (128/256, 512 or
        ' 1024) is set.
        If (was And 8192) > 0 Then
          rdaten.iChange = BS0bldupd(liZaehler).iChange
        End If

        If (was And 16384) > 0 Then
          rdaten.iChange = BS0bldupd(liZaehler).iChange
          If (rdaten.iChange And 128) > 0 Then
            rdaten.eEinstAlu(0) = BS0bldupd(liZaehler).eEinstAlu(0)
          End If
          If (rdaten.iChange And 256) > 0 Then
            rdaten.eEinstAlu(1) = BS0bldupd(liZaehler).eEinstAlu(1)
          End If
        End If

        If (was And 32768) > 0 Then
          rdaten.iChange = BS0bldupd(liZaehler).iChange
          If (rdaten.iChange And 512) > 0 Then
            rdaten.eKorrEinstBes = BS0bldupd(liZaehler).eKorrEinstBes
          End If
        End If

        If (was And 65536) > 0 Then
          rdaten.iChange = BS0bldupd(liZaehler).iChange
          If (rdaten.iChange And 1024) > 0 Then
            rdaten.eKorrEinstStd = BS0bldupd(liZaehler).eKorrEinstStd
          End If
        End If

        ' A nonzero abbruch ends the scan after the first match. csFehlerzeile is restored here
        ' because Exit Sub skips the restore at the end.
        If abbruch <> 0 Then
          csFehlerzeile = liCsl
          Exit Sub
        End If
      End If
    Next liZaehler

    csFehlerzeile = liCsl
  End Sub


  Public Function Rahmenaenderungvorhanden(ByRef piBeding As Short, ByRef psTyp As String, ByRef piIdNr1 As Short,
                                           ByVal psIdNr2 As String, ByVal psIdNr3 As String,
                                           ByRef BS0zrahmupd As Short, ByRef BS0bldupd() As Trahmenupdate) As Short
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 30

    Dim liZeile As Short

    ' Returns the index of the lowest row whose typ and bit-selected keys (1 idnr1, 2 idnr2, 4
    ' idnr3) match, or 0 when none does. Unlike the search, rows are checked from first to last,
    ' and no layer bit is tested.
    Rahmenaenderungvorhanden = 0
    For liZeile = 1 To BS0zrahmupd
      If BS0bldupd(liZeile).typ = psTyp AndAlso
         ((piBeding And 1) = 1 And BS0bldupd(liZeile).idnr1 = piIdNr1 Or (piBeding And 1) = 0) AndAlso
         ((piBeding And 2) = 2 And BS0bldupd(liZeile).idnr2 = psIdNr2 Or (piBeding And 2) = 0) AndAlso
         ((piBeding And 4) = 4 And BS0bldupd(liZeile).idnr3 = psIdNr3 Or (piBeding And 4) = 0) Then
        Rahmenaenderungvorhanden = liZeile
        GoTo Endefunktion
      End If
    Next liZeile


Endefunktion:
    csFehlerzeile = liCsl
  End Function


  Public Sub RahmenTeilungen(ByRef piIdx As Short, ByRef pbGlmTeilen As Boolean, ByRef piAnz As Short,
                             ByRef ptZeile() As RahmenTeilungsZeile, ByRef BS0z As Tzaehler,
                             ByRef BS0bld() As Tblendrahmen, ByRef BS0prs() As Tprs,
                             ByRef BS0bldupd() As Trahmenupdate, ByRef BS0aufd() As Taufdopplung,
                             ByRef BS0zusaufd() As Taufdopplung, Optional ByVal pbLeerzeilenEntfernen As Boolean = False)

    ' Reads the division rows for one element from the change table. piIdx chooses the record kind
    ' and keys, a first search gives the row count and the equal-division flag, and further
    ' searches fill one ptZeile row per layer number.
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 32

    Dim liIdx As Short, liZeile As Short, liRahmSnr As Short, liPnr As Short, liStatus As Short
    Dim lbRahmenAendGefunden As Boolean, lsAnfEcke As String, lcAnfEcke As Char, lsEndEcke As String, lcEndEcke As Char, lsTyp As String
    Dim lpSdaten As Datenausbldupdate = New Datenausbldupdate
    Dim lsId As String = String.Empty
    Dim lbZeileLoeschen() As Boolean

    ' The ranges are tested from the top down and the first matching Case wins. So 3005 is read as
    ' row 5 of BS0zusaufd, 2005 as row 5 of BS0aufd, and values up to 1000 index BS0bld directly.
    Select Case piIdx
      Case Is > 3000
        liPnr = CShort(piIdx - 3000)
        lsTyp = "U"
        ' idnr1 packs two values: snr 7 with iSchicht 2 gives 100*7+2 = 702. The two corner
        ' numbers are turned into characters for idnr2 and idnr3.
        liRahmSnr = CShort(100 * BS0zusaufd(liPnr).snr + BS0zusaufd(liPnr).iSchicht)
        lsAnfEcke = Chr(BS0zusaufd(liPnr).iEckNr(1))
        lsId = Chr(BS0zusaufd(liPnr).iEckNr(2))
        liStatus = 15 'Sollausblendaten + Prio + Ishye/Drehtür
      Case Is > 2000
        liPnr = CShort(piIdx - 2000)
        lsTyp = "U"
        liRahmSnr = CShort(100 * BS0aufd(liPnr).snr + BS0aufd(liPnr).iSchicht)
        lsAnfEcke = Chr(BS0aufd(liPnr).iEckNr(1))
        lsId = Chr(BS0aufd(liPnr).iEckNr(2))
        liStatus = 15 'Sollausblendaten + Prio + Ishye/Drehtür
      Case Is > 1000
        lsTyp = "J"
        liRahmSnr = CShort(piIdx - 1000)
        ' J records use idnr2 Chr(1) for the first row and status 3, so only idnr1 and idnr2 are
        ' compared.
        lsAnfEcke = Chr(1)
        liStatus = 3 '2. Schwert
      Case Else
        lsTyp = "D"
        liRahmSnr = BS0bld(piIdx).snr
        lcAnfEcke = BS0bld(piIdx).anfecke
        lsAnfEcke = lcAnfEcke.ToString
        lcEndEcke = BS0bld(piIdx).endecke
        lsId = lcEndEcke.ToString
        liStatus = 15 'Sollausblendaten + Prio + Ishye/Drehtür
    End Select
    ' Outputs are reset first, so when no record matches, the caller gets piAnz 0 and pbGlmTeilen
    ' False.
    piAnz = 0
    pbGlmTeilen = False
    lbRahmenAendGefunden = False
    ' The first search uses ebene 1 and was 63 (breite plus ptr(1) to ptr(5)).
    ' lbRahmenAendGefunden becomes True only if a matching row had at least one pointer bit set.
    Rahmenaenderungensuchen(lpSdaten, liStatus, 63, -1, lsTyp, liRahmSnr, lsAnfEcke, lsId, 1, BS0z.rahmupd, BS0bldupd, lbRahmenAendGefunden)

    If lbRahmenAendGefunden Then
      ' ptr(1) holds the number of rows and ptr(2) = 1 marks equal division; ptZeile is
      ' reallocated to that count, so the rows used are 1..piAnz.
      piAnz = lpSdaten.ptr(1)
      If piAnz > 0 Then
        ReDim ptZeile(piAnz)
        Initialize(ptZeile)
        pbGlmTeilen = (lpSdaten.ptr(2) = 1)
        ' Equal division needs no further searches: row i gets i/(piAnz+1), so piAnz 3 gives 1/4,
        ' 2/4 and 3/4, each with iWasPfNr -1.
        If (pbGlmTeilen) Then
          For liZeile = 1 To piAnz
            ptZeile(liZeile).iWasPfNr = -1
            ptZeile(liZeile).iNenner = CShort(piAnz + 1)
            ptZeile(liZeile).iZaehler = liZeile
          Next
        Else
          ' Row 1 reuses the first search. Each later row searches again with ebene set to the row
          ' number, so the bit-8 layer key picks the record whose ebvon..ebbis covers it; J
          ' records also move idnr2 to Chr(row).
          For liZeile = 1 To piAnz
            If liZeile > 1 Then
              If lsTyp = "J" Then
                lsAnfEcke = Chr(liZeile)
              End If
              lbRahmenAendGefunden = False
              Rahmenaenderungensuchen(lpSdaten, liStatus, 63, -1, lsTyp, liRahmSnr, lsAnfEcke, lsId, liZeile, BS0z.rahmupd, BS0bldupd, lbRahmenAendGefunden)
            End If
            ' A row is filled only when its own search found a pointer change; otherwise it is
            ' left as it was after Initialize.
            If lbRahmenAendGefunden Then
              ptZeile(liZeile).eMass = lpSdaten.breite
              ptZeile(liZeile).iWasPfNr = lpSdaten.ptr(3)
              ptZeile(liZeile).iZaehler = lpSdaten.ptr(4)
              ptZeile(liZeile).iNenner = lpSdaten.ptr(5)
            End If
          Next
        End If
        'If Glas und Glasleisten Variante Def. ist, Leerzeilen aus Nummerck ausblenden
        If (xiProgramm = 2 OrElse pbLeerzeilenEntfernen) Then
          ' Rows with iWasPfNr 0 and eMass 0 are dropped, and the remaining rows are moved forward
          ' by Clone; equal-division rows carry -1 and are always kept. Example: rows (iWasPfNr,
          ' eMass) of (0,0), (5,10), (0,0) leave one row and piAnz 1.
          ReDim lbZeileLoeschen(piAnz)
          For liZeile = 1 To piAnz
            If ptZeile(liZeile).iWasPfNr = 0 And ptZeile(liZeile).eMass = 0 Then
              lbZeileLoeschen(liZeile) = True
            End If
          Next liZeile
          ' liStatus is reused as the write index; entries after the new piAnz stay in the array
          ' and are not cleared.
          liStatus = 0
          For liZeile = 1 To piAnz
            If lbZeileLoeschen(liZeile) = False Then
              liStatus += 1
              ptZeile(liStatus) = ptZeile(liZeile).Clone
            End If
          Next liZeile
          piAnz = liStatus
        End If
      End If
    End If
    csFehlerzeile = liCsl
  End Sub


  '***PDR*********************************************
  '*                                             *'
  '*  Funktion holen Vorgänger                   *'
  '*    Name: erfz06.BFK                         *'
  '*    Version: 1.02 vom 04.01.1999             *'
  '*                                             *'
  '***********************************************'
  Public Function Vorgaengerbld(ByRef k As Short, ByRef vgl As Short, ByRef BS0bld() As Tblendrahmen) As Short
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 34

    Dim liZ As Short
    ' Predecessor counterpart of Nachfolgerbld: it follows zptr back from k to the first entry
    ' whose kz code shares no bit with vgl, or returns k after a full circle.
    liZ = k
    Do
      liZ = BS0bld(liZ).zptr
    Loop Until (Asc_C(BS0bld(liZ).kz) And vgl) = 0 Or liZ = k
    Vorgaengerbld = liZ

    csFehlerzeile = liCsl
  End Function


  '***PDR********************************************
  '*                                             *
  '*  Funktion holen Vorgänger in dyn. Feld      *
  '*    Name: erfz06.BFK                         *
  '*    Version: 1.02 vom 29.01.1999             *
  '*                                             *
  '***********************************************
  Public Function Vorgaengerbldfeld(ByRef k As Short, ByRef piVgl As Short, ByRef BS0bldfelds() As Tbldfeldseite) As Short
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 36

    Dim liZ As Short
    ' Predecessor walk over BS0bldfelds, via iZptr and sKz.
    liZ = k
    Do
      liZ = BS0bldfelds(liZ).iZptr
    Loop Until (Asc_C(BS0bldfelds(liZ).sKz) And piVgl) = 0 Or liZ = k
    Vorgaengerbldfeld = liZ

    csFehlerzeile = liCsl
  End Function

  '***PDR****************************************************
  '*                                                      *'
  '*  Funktion zur Ermittlung Vorgängereinsatz Raster     *'
  '*    Name: erfz06.BFK                                  *'
  '*    Version: 1.02 vom 21.08.2002                      *'
  '*                                                      *'
  '********************************************************'
  Public Function Vorgaengerbldraster(ByRef piK As Short) As Short
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 38

    ' Cyclic step down through 1..btz, where 1 wraps to btz. With btz 4, 3 gives 2 and 1 gives 4.
    If piK > 1 Then
      Vorgaengerbldraster = CShort(piK - 1)
    Else
      Vorgaengerbldraster = btz
    End If


    csFehlerzeile = liCsl
  End Function


  '***PDR*********************************************
  '*                                             *'
  '*  Funktion holen Vorgänger                   *'
  '*    Name: erfz06.BFK                         *'
  '*    Version: 1.02 vom 04.01.2010             *'
  '*                                             *'
  '***********************************************'
  Public Function Vorgaengerflg(ByVal k As Integer, ByRef vgl As Short, ByRef BS0felds() As Tfeldseite) As Short
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 40

    Dim liZ As Integer
    ' Follows zptr from k, comparing in Integer. Unlike Nachfolgerflg there is no hz test, so
    ' entries with hz bit 8 are not skipped here.
    liZ = k
    Do
      liZ = BS0felds(liZ).zptr
    Loop Until (Asc_C(BS0felds(liZ).kz) And vgl) = 0 Or (liZ = k)

    Vorgaengerflg = CShort(liZ)

    csFehlerzeile = liCsl
  End Function


  '***PDR********************************************
  '*                                             *
  '*  Funktion holen Vorgänger                   *
  '*    Name: erfz06.BFK                         *
  '*    Version: 1.02 vom 04.01.1999             *
  '*                                             *
  '***********************************************
  Public Function Vorgaengerurflg(ByRef k As Short, ByRef piVgl As Short) As Short
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 42

    Dim liZ As Short
    ' Predecessor walk over the shared BSurfelds array.
    liZ = k
    Do
      liZ = BSurfelds(liZ).zptr
    Loop Until (Asc_C(BSurfelds(liZ).kz) And piVgl) = 0 Or liZ = k

    Vorgaengerurflg = liZ

    csFehlerzeile = liCsl
  End Function


  '***PDR********************************************
  '*                                             *
  '*  Funktion holen Vorgänger                   *
  '*    Name: erfz06.BFK                         *
  '*    Version: 1.02 vom 04.01.1999             *
  '*                                             *
  '***********************************************
  Public Function Vorgaengerzwbld(ByRef k As Short, ByRef vgl As Short, ByRef BS0zwbld() As Tzwblendrahmen) As Short
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 44

    Dim liZ As Short
    ' Predecessor walk over BS0zwbld, with the same stop rule as Vorgaengerbld.
    liZ = k
    Do
      liZ = BS0zwbld(liZ).zptr
    Loop Until (Asc_C(BS0zwbld(liZ).kz) And vgl) = 0 Or liZ = k
    Vorgaengerzwbld = liZ

    csFehlerzeile = liCsl
  End Function


  '***PDR********************************************
  '*                                             *'
  '*  Funktion holen Vorgänger in dyn. Feld      *'
  '*    Name: erfz06.BFK                         *'
  '*    Version: 1.02 vom 29.01.1999             *'
  '*                                             *'
  '***********************************************'
  Public Function VorgaengerGlasleiste(ByRef piIdx As Short, ByRef piVgl As Short) As Short
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 46

    Dim liZ As Short
    ' Predecessor walk over the shared BSglasleiste array, via iZptr.
    liZ = piIdx
    Do
      liZ = BSglasleiste(liZ).iZptr
    Loop Until (Asc_C(BSglasleiste(liZ).sKz) And piVgl) = 0 Or liZ = piIdx
    VorgaengerGlasleiste = liZ

    csFehlerzeile = liCsl
  End Function


  '***PDR********************************************
  '*                                             *'
  '*  Funktion holen Vorgänger für Glasseite     *'
  '*    Name: erfz06.BFK                         *'
  '*    Version: 1.02 vom 02.12.2010             *'
  '*                                             *'
  '***********************************************'
  Public Function VorgaengerGlasseite(ByRef piK As Short) As Short
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 48

    Dim lik As Short, liW As Short

    ' Uses no back link and no flags: it walks the whole wptr ring from piK and returns the last
    ' entry before coming back, the one whose wptr is piK. A ring 3, 5, 8 with piK 3 returns 8,
    ' and a ring of one returns piK. The number of steps equals the ring length.
    liW = piK
    Do
      lik = liW
      liW = BSglasseite(liW).wptr
    Loop Until liW = piK
    VorgaengerGlasseite = lik

    csFehlerzeile = liCsl
  End Function


  Public Function VorgaengerSprfeldseite(ByRef piK As Short) As Short
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 50

    Dim lik As Short, liW As Short
    ' Same full-ring walk as VorgaengerGlasseite, over BSsprfeldseite.
    liW = piK
    Do
      lik = liW
      liW = BSsprfeldseite(liW).wptr
    Loop Until liW = piK
    VorgaengerSprfeldseite = lik

    csFehlerzeile = liCsl
  End Function


  Public Function EinstandFluegelGeaendert(ByRef piBeding As Short, ByRef psTyp As String, ByRef piIdNr1 As Short,
                                           ByRef psIdNr2 As String, ByRef psIdNr3 As String, ByRef peEinstFlg As Single,
                                           ByRef BS0zrahmupd As Short, ByRef BS0bldupd() As Trahmenupdate) As Boolean
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 52

    Dim liZeile As Short

    ' Returns True for the lowest row that matches typ and the bit-selected keys 1, 2 and 4 and
    ' has chbyte bit 1 set, handing its breite back in peEinstFlg. Without such a row, peEinstFlg
    ' is left unchanged.
    EinstandFluegelGeaendert = False
    For liZeile = 1 To BS0zrahmupd
      If BS0bldupd(liZeile).typ = psTyp AndAlso
         ((piBeding And 1) = 1 And BS0bldupd(liZeile).idnr1 = piIdNr1 Or (piBeding And 1) = 0) AndAlso
         ((piBeding And 2) = 2 And BS0bldupd(liZeile).idnr2 = psIdNr2 Or (piBeding And 2) = 0) AndAlso
         ((piBeding And 4) = 4 And BS0bldupd(liZeile).idnr3 = psIdNr3 Or (piBeding And 4) = 0) AndAlso
         (Asc_C(BS0bldupd(liZeile).chbyte) And 1) > 0 Then
        peEinstFlg = BS0bldupd(liZeile).breite
        EinstandFluegelGeaendert = True
        GoTo Endefunktion
      End If
    Next liZeile


Endefunktion:
    csFehlerzeile = liCsl
  End Function


  Public Function LgZugabeBldPfoRieVorhanden(ByRef piBeding As Short, ByRef psTyp As String, ByRef piIdNr1 As Short,
                                             ByRef psIdNr2 As String, ByRef psIdNr3 As String, ByRef peZugabe As Single,
                                             ByRef BS0zrahmupd As Short, ByRef BS0bldupd() As Trahmenupdate,
                                             Optional ByRef pbLoeschen As Boolean = False) As Boolean
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 54

    Dim liZeile As Short

    ' The first pass uses all three keys. With pbLoeschen, the first matching row loses chbyte bit
    ' 1 and its breite, and the result stays False.
    LgZugabeBldPfoRieVorhanden = False
    For liZeile = 1 To BS0zrahmupd
      If BS0bldupd(liZeile).typ = psTyp AndAlso
         ((piBeding And 1) = 1 And BS0bldupd(liZeile).idnr1 = piIdNr1 Or (piBeding And 1) = 0) AndAlso
         ((piBeding And 2) = 2 And BS0bldupd(liZeile).idnr2 = psIdNr2 Or (piBeding And 2) = 0) AndAlso
         ((piBeding And 4) = 4 And BS0bldupd(liZeile).idnr3 = psIdNr3 Or (piBeding And 4) = 0) AndAlso
         (Asc_C(BS0bldupd(liZeile).chbyte) And 1) > 0 Then
        If pbLoeschen Then
          ALLG_SetzeBit(BS0bldupd(liZeile).chbyte, 1, 0)
          BS0bldupd(liZeile).breite = 0
        Else
          peZugabe = BS0bldupd(liZeile).breite
          LgZugabeBldPfoRieVorhanden = True
        End If
        GoTo Endefunktion
      End If
    Next liZeile

    ' Reached only when the first pass found nothing, and only for typ "S". This pass drops the
    ' idnr3 key and accepts the width only from a row with segm 0. It stops at the first match
    ' either way, so a matching row with nonzero segm ends the search with False.
    If psTyp = "S" Then
      For liZeile = 1 To BS0zrahmupd
        If BS0bldupd(liZeile).typ = psTyp AndAlso
           ((piBeding And 1) = 1 And BS0bldupd(liZeile).idnr1 = piIdNr1 Or (piBeding And 1) = 0) AndAlso
           ((piBeding And 2) = 2 And BS0bldupd(liZeile).idnr2 = psIdNr2 Or (piBeding And 2) = 0) AndAlso
           (Asc_C(BS0bldupd(liZeile).chbyte) And 1) > 0 Then
          If pbLoeschen Then
            ALLG_SetzeBit(BS0bldupd(liZeile).chbyte, 1, 0)
            BS0bldupd(liZeile).breite = 0
          ElseIf BS0bldupd(liZeile).segm = 0 Then
            peZugabe = BS0bldupd(liZeile).breite
            LgZugabeBldPfoRieVorhanden = True
          End If
          GoTo Endefunktion
        End If
      Next liZeile
    End If


Endefunktion:
    csFehlerzeile = liCsl
  End Function


  Public Sub ALLG_SprossenId(ByVal piIdx As Short, ByRef piId() As Short, Optional ByVal pbMitVerbund As Boolean = False)
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 58

    Dim liZ As Short, liAnz As Short

    ' piId(0) to piId(4) get the character codes of the first five characters of feldnr; the array
    ' must reach index 5, or index 6 when pbMitVerbund is set.
    For liZ = 1 To 5
      piId(liZ - 1) = Asc_C(Mid(BSspr(piIdx).feldnr.Value, liZ, 1))
    Next liZ

    liAnz = 0
    ' piId(5) is the occurrence number among rows 1..piIdx with the same feldnr, counting the row
    ' itself, so the third row sharing a feldnr gets 3.
    For liZ = 1 To piIdx
      If BSspr(liZ).feldnr = BSspr(piIdx).feldnr Then
        liAnz = CShort(liAnz + 1)
      End If
    Next liZ
    piId(5) = liAnz

    ' piId(6) is written only with pbMitVerbund (1 when kz has bit 32); otherwise it keeps
    ' whatever the caller put there.
    If pbMitVerbund Then
      If (Asc_C(BSspr(piIdx).kz) And 32) > 0 Then
        piId(6) = 1
      Else
        piId(6) = 0
      End If
    End If

    csFehlerzeile = liCsl
  End Sub


  ''' <param name="piLage">1 = Anfang; 2 = Ende</param>
  Public Function Idx_SprosseTeiltEinleger(ByVal piIdx As Short, ByVal piLage As Short, ByVal piKennung As Short) As Short
    Dim liCsl As Integer
    liCsl = csFehlerzeile
    csFehlerzeile = klModulID + 60

    Dim liZ As Short, liD As Short, liKennung As Short
    Dim laId(7) As Short

    ' Returns 0 when no BSsprteinl row matches.
    Idx_SprosseTeiltEinleger = 0
    ALLG_SprossenId(piIdx, laId)
    ' The key is the six ALLG_SprossenId values, with piKennung in slot 6 and piLage in slot 7.
    ' pbMitVerbund is not passed, so slot 6 only ever holds piKennung.
    laId(6) = piKennung
    laId(7) = piLage

    ' Returns the lowest row 1..BSz.iSprTeinl whose iId(0..7) equals the key in all eight slots.
    ' The first differing slot sets liKennung to 0 and moves on to the next row.
    For liZ = 1 To BSz.iSprTeinl
      liKennung = liZ
      For liD = 0 To 7
        If BSsprteinl(liZ).iId(liD) <> laId(liD) Then
          liKennung = 0
          Exit For
        End If
      Next liD
      If liKennung > 0 Then
        Idx_SprosseTeiltEinleger = liKennung
        Exit For
      End If
    Next liZ

    csFehlerzeile = liCsl
  End Function


End Module
