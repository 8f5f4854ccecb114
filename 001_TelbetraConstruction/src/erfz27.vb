' Shared helper routines that answer geometric and matching questions about frames, profiles and
' inserts. They work on module-wide arrays such as BS1bld, BS1prs, BSidbp, eckentab and BSurfelds,
' and read bit flags from character codes through Asc_C. Every routine saves csFehlerzeile, sets
' its own marker, and restores the saved value on each exit path. ALLG_BldAusBockHatAussenprofil
' relies on ALLG_ZwNrausBlendrahmen, and ALLG_EINL_Aktiv relies on ALLG_EINL_KriterienSeite. The
' switch gtSchalter.bBearbeitenBldEinleger changes where the insert routines read their data, and
' ALLG_SetzeHoleSchalterBldeinleger sets and restores it.
Option Explicit On
Option Strict Off
Imports Telbetra.Construction.Formulas

Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Editor
Imports Telbetra.Construction.Editor.Rahmen
Partial Public Module erfz27

#Region "Declarations"

  Private Const klModul As Short = 6217
  Private Const klModulID As Integer = 6217000

  Private Const kiSandwich As Short = 1
  Private Const kiBeschlag As Short = 2
  Private Const kiHolzart As Short = 3
  Private Const keAbstandUnten As Short = 10

  Private Const kiLageAnfang As Short = 0
  Private Const kiLageEnde As Short = 1

  ''' <summary>
  ''' These are powers of two, so any of them can be combined with Or into one flag value.
  ''' </summary>
  Private Const kiUfKombiAufd As Short = 1
  Private Const kiUfKombiBld As Short = 2
  Private Const kiUfKombiPfRi As Short = 4
  Private Const kiUfKombiFlg As Short = 8
  Private Const kiUfKombiKopp As Short = 16
  Private Const kiUfKombiStulp As Short = 32
  Private Const kiUfKombiSpr As Short = 64
  Private Const kiUfKombiVerglasung As Short = 128



  Private miWertUfProfil(14) As Short

#End Region

  ''' <summary>
  ''' Returns True when the frame at piIdx should be treated as a single-point case and a non-zero
  ''' intermediate frame number can be found for it; piZwNr and possibly piAptr are returned ByRef.
  ''' </summary>
  Public Function ALLG_BldAusBockHatAussenprofil(ByRef piIdx As Short, Optional ByRef piZwNr As Short = 0, Optional ByRef piAptr As Short = 0) As Boolean


    Dim erg As Boolean
    Dim mlFehlerzeileHier As Integer
    Dim miprs As Short
    Dim i, j, k, prsidxbld, merkidxbld As Short
    Dim miUF(2) As Short
    Dim bEinpunkt As Boolean
    Dim mfxmitte, mfymitte As Single
    Dim msEcke As String = String.Empty


    mlFehlerzeileHier = csFehlerzeile
    csFehlerzeile = 6217002

    ' Starts as True. A frame whose snr is 1000 or less, or whose profile lacks kz bit 4, keeps
    ' this value and is decided only by the intermediate-frame lookup at Beginn.
    bEinpunkt = True

    If BS1bld(piIdx).snr > 1000 Then
      prsidxbld = BS1bld(piIdx).snr - 1000
      If (Asc_C(BS1prs(prsidxbld).kz) And 4) = 4 Then
        ' If kz bit 4 is set but neither bit 8 nor bit 16 is (mask 24), bEinpunkt stays False and
        ' the result is False.
        bEinpunkt = False

        If (Asc_C(BS1prs(prsidxbld).kz) And 24) > 0 Then
          miUF(1) = prstab(prsidxbld).nr1
          miUF(2) = prstab(prsidxbld).nr2

          merkidxbld = 0
          ' Midpoint of the frame's outer line. It is used to choose, among the intermediate
          ' frames linked to this profile, the one whose outer line contains it.
          mfxmitte = (BS1bld(piIdx).aussen.ax + BS1bld(piIdx).aussen.ex) / 2
          mfymitte = (BS1bld(piIdx).aussen.ay + BS1bld(piIdx).aussen.ey) / 2
          With BSiz
            For i = 1 To .idbp
              With BSidbp(i)
                If .pnr = prsidxbld Then
                  ' merkidxbld is overwritten for each matching entry. If no outer line contains
                  ' the midpoint, the last matching bldnr remains in use.
                  merkidxbld = .bldnr
                  If PunktinStrecke(BS1zwbld(merkidxbld).aussen.ax, BS1zwbld(merkidxbld).aussen.ay, BS1zwbld(merkidxbld).aussen.ex, BS1zwbld(merkidxbld).aussen.ey, mfxmitte, mfymitte, False, 0, False) Then
                    Exit For
                  End If
                End If
              End With
            Next i
          End With
          If merkidxbld > 0 Then
            ' Checks the two end corners of the profile (nr1, nr2) and stops at the first one that
            ' sets bEinpunkt.
            For i = 1 To 2

              With eckentab(miUF(i))
                For k = 1 To .anz
                  ' A corner qualifies only if it has at least four entries, one of them is a "B"
                  ' entry for the chosen frame, its fourth entry is seated "X", and that entry's
                  ' profile also has kz bit 4 set.
                  If .zutr(k).kenn = "B" And .zutr(k).nr = merkidxbld AndAlso .anz >= 4 Then
                    If .zutr(4).sitz = "X" AndAlso (Asc_C(BS1prs(.zutr(4).nr).kz) And 4) = 4 Then
                      bEinpunkt = True
                      msEcke = StringTools.Chr(miUF(i))
                      Dim tud = New Datenausbldupdate
                      tud.ptr(1) = 0
                      Rahmenaenderungensuchen(tud, 5, 2, -1, "L", prsidxbld, "",
                                              msEcke, 0, BS1z.rahmupd, BS1bldupd, False, False)
                      ' A ptr(1) result of 32 or 64 from Rahmenaenderungensuchen vetoes the case.
                      ' The jump skips the remaining corners and makes the function return False.
                      If tud.ptr(1) = 32 Or tud.ptr(1) = 64 Then
                        bEinpunkt = False
                        GoTo Beginn
                      End If
                      piAptr = BS1zwbld(merkidxbld).aptr
                      Exit For
                    End If
                  End If
                Next k
              End With

              If bEinpunkt = True Then
                Exit For
              End If

            Next
          End If
        End If

      End If
    End If

' Only when bEinpunkt holds is the intermediate frame looked up; the function returns True only if
' that number is greater than 0.
Beginn:
    If bEinpunkt Then
      piZwNr = ALLG_ZwNrausBlendrahmen(piIdx, BS1zwbld, BS1bld, BS1prs)
      If piZwNr > 0 Then
        erg = True
      End If
    Else
      erg = False
    End If

    csFehlerzeile = mlFehlerzeileHier

    Return erg

  End Function

  '*************************************************************************************************
  ' LETZTE ÄNDERUNG:        Dienstag, 14. März 2006
  ' Beschreibung der Änderung:		Beginn der Modularisierung der Berechnungen
  '
  '*************************************************************************************************
  Public Function ALLG_EINL_Aktiv(ByVal piBeding As Short, ByVal piIdx As Short, ByVal pbVerbund As Boolean,
  ByVal piAnz As Short, ByRef piFeldNr() As Short, ByVal piSeite As Short,
  ByRef BS0bld() As Tblendrahmen,
  ByRef BS0felds() As Tfeldseite,
  ByRef BS0einl() As Teinleger,
  Optional ByVal pbNehmeMerkSnr As Boolean = False) As Boolean
    'GEÄNDERT AM: 10.07.01
    '********************************************************************************************
    'Beschreibung:  Überprüfung ob Einleger die Bedingungen (Feldinhalte und Offenstellungen)
    '               erfüllt.
    '********************************************************************************************
    'Veränderte Felder: keine
    '********************************************************************************************
    Dim mlFehlerzeileHier As Integer
    ' Returns True when insert piIdx satisfies every condition selected by the bits of piBeding.
    ' piSeite supplies the reference intermediate frame number and corners to compare against.
    Dim miZwNr As Short
    Dim mwFldSeite As Short
    Dim mlBeding As Short
    Dim miEinlNr As Short
    Dim merkKz As Short
    Dim merkDreh As Short
    Dim sEcke, sEinlEcke As String
    Dim erg As Boolean

    sEinlEcke = String.Empty : sEcke = String.Empty

    mlFehlerzeileHier = csFehlerzeile
    csFehlerzeile = 6217004
    erg = False

    ' A non-positive index returns False immediately, before any array is read.
    If piIdx <= 0 Then
      csFehlerzeile = mlFehlerzeileHier
      Exit Function
    End If


    If (piBeding And 1) = 1 Then
      mlBeding = mlBeding Or 1
    End If

    ' Bit 2 of the caller switches on two internal checks at once: the intermediate frame number
    ' (2) and the corner pair (4). Later steps may clear the corner check again.
    If (piBeding And 2) = 2 Then
      mlBeding = mlBeding Or 6
    End If

    If (piBeding And 4) = 4 Then
      mlBeding = mlBeding Or 8
    End If

    If (piBeding And 16) = 16 Then
      mlBeding = mlBeding Or 16
    End If

    ' Encoding of piSeite: 1001..10000 means insert number piSeite-1000, and 1..1000 means a field
    ' side. Any other value leaves miZwNr at 0 and both corners empty. For example, piSeite 1003
    ' compares against insert 3.
    If piSeite <= 10000 Then
      '****************************
      ' Alle Seitenbedingungen
      If piSeite > 1000 Then
        miEinlNr = piSeite - 1000

        miZwNr = BS0einl(miEinlNr).zwnr

        ' If the reference insert has iChange bit 2 set, its corners are not compared at all;
        ' otherwise its start and end corners become the reference.
        If (BS0einl(miEinlNr).iChange And 2) > 0 Then
          mlBeding = mlBeding And Not 4
        Else
          sEinlEcke = BS0einl(miEinlNr).anfecke
          sEcke = BS0einl(miEinlNr).endecke
        End If

      ElseIf piSeite > 0 Then
        ALLG_EINL_KriterienSeite(piSeite, miZwNr, sEinlEcke, sEcke, BS0bld, BS0felds, pbNehmeMerkSnr)
      End If

    End If

    ' While the switch is on, the expected side value becomes 1, and the corner check is dropped
    ' for inserts whose own iChange bit 2 is set.
    If gtSchalter.bBearbeitenBldEinleger Then
      mwFldSeite = 1
      If (BS0einl(piIdx).iChange And 2) > 0 Then
        mlBeding = mlBeding And Not 4
      End If
    End If


    If pbVerbund Then merkKz = 128

    ' Bit 8 of the caller masks kz with 8 and expects 0, and it overrides the side value set
    ' above. Otherwise the mask is 9. With the switch on, a kz code of 1 gives 1 and matches,
    ' while 9 gives 9 and fails.
    If (piBeding And 8) = 8 Then
      merkDreh = 8
      mwFldSeite = 0
    Else
      merkDreh = 9
    End If

    ' An insert whose kz is "F" never matches. Each further condition passes either because its
    ' bit is clear in mlBeding or because the insert meets it.
    If BS0einl(piIdx).kz <> "F" Then
      If (Asc_C(BS0einl(piIdx).kz) And merkDreh) = mwFldSeite Then
        If (mlBeding And 16) = 0 OrElse ((mlBeding And 16) = 16 AndAlso (BS0einl(piIdx).iChange And 2) = 0) Then
          If (mlBeding And 2) = 0 OrElse ((mlBeding And 2) = 2 AndAlso BS0einl(piIdx).zwnr = miZwNr) Then
            If (mlBeding And 1) = 0 OrElse ((mlBeding And 1) = 1 AndAlso ALLG_EINL_Aktiv_FeldOk(piIdx, piAnz, piFeldNr, BS0einl)) Then
              ' The corners are compared as one concatenated string, so both the start and the end
              ' must match in order.
              If (mlBeding And 4) = 0 OrElse (((mlBeding And 4) = 4 AndAlso (CStr(BS0einl(piIdx).anfecke) & CStr(BS0einl(piIdx).endecke)) = (sEinlEcke & sEcke))) Then
                ' Verbund
                If (mlBeding And 8) = 0 OrElse (mlBeding And 8) = 8 AndAlso (Asc_C(BS0einl(piIdx).kz) And 128) = merkKz Then
                  erg = True

                End If
              End If
            End If
          End If
        End If
      End If
    End If

    csFehlerzeile = mlFehlerzeileHier
    Return erg
  End Function

  ''' <summary>
  ''' Maps a course code and a line to a side number, labelled in the code's own comments as 1 oben,
  ''' 2 unten, 3 links and 4 rechts. Codes "1", "3", "5", "7" and "9" map directly; "0", "2", "4"
  ''' and "6" depend on the slope; any other code returns 0.
  ''' </summary>
  Public Function ALLG_BestimmeLageHolz(ByVal psKurs As String,
  ByVal ptKoord As echtkoord) As Short
    Dim merg As Short
    Dim mlFehlerzeileHier As Integer
    Dim mfSteigung As Single

    mlFehlerzeileHier = csFehlerzeile
    csFehlerzeile = 6217006

    ' *** Unterscheiden zwischen horizontal, vertikal und geneigt
    Select Case psKurs
      Case "5"
        merg = 2    ' unten
      Case "7"
        merg = 3    ' links
      Case "1"
        merg = 4    ' rechts
      Case "3", "9"
        merg = 1	  ' oben
      Case Else
        ' Ist die Strecke in Wahrheit annähernd senkrecht ?
        If Math.Abs(ptKoord.ex - ptKoord.ax) < 0.1 Then
          ' annähernd senkrecht
          mfSteigung = 10
        Else
          ' sonst normaler schräger Schnitt
          mfSteigung = Math.Abs((ptKoord.ey - ptKoord.ay) / (ptKoord.ex - ptKoord.ax))
          ' The slope is rounded to three decimals before it is compared with 1. For a run of 100
          ' and a rise of 99.9996, 0.999996 rounds to 1.0 and counts as steep. Near-vertical lines
          ' (dx < 0.1) are forced to slope 10, which avoids dividing by zero.
          mfSteigung = ALLG_Runden(mfSteigung, 3)
        End If

        Select Case psKurs
          Case "2"
            If (mfSteigung < 1) Then	' flacher als 45 Grad
              merg = 1	' oben
            Else
              merg = 4	' rechts
            End If
          Case "4"
            If mfSteigung < 1 Then	' flacher als 45 Grad
              merg = 1	' oben
            Else
              merg = 2	' unten
            End If
          Case "6"
            If mfSteigung < 1 Then	' flacher als 45 Grad
              merg = 3	' links
            Else
              merg = 2	' unten
            End If
          Case "0"
            If mfSteigung < 1 Then	' flacher als 45 Grad
              merg = 3	' links
            Else
              merg = 4	' rechts
            End If
        End Select
    End Select
    ALLG_BestimmeLageHolz = merg
    csFehlerzeile = mlFehlerzeileHier

  End Function

  ''' <summary>
  ''' Does the same classification as ALLG_BestimmeLageHolz but returns a text code with a different
  ''' numbering. An unrecognised course code leaves the result empty.
  ''' </summary>
  Public Function ALLG_BestimmeLageKunst(ByVal psKurs As String,
  ByVal ptKoord As echtkoord,
  Optional ByVal pbUmsetzenAufKurs As Boolean = False) As String
    Dim erg As String
    Dim mlFehlerzeileHier As Integer
    Dim mfSteigung As Single

    mlFehlerzeileHier = csFehlerzeile
    csFehlerzeile = 6217008
    erg = String.Empty

    ' *** Unterscheiden zwischen horizontal, vertikal und geneigt
    Select Case psKurs
      Case "7"
        erg = "2"      ' oben
      Case "1"
        erg = "3"      ' links
      Case "5"
        erg = "4"      ' rechts
      Case "3", "9"
        erg = "1"	      ' unten
      Case Else
        ' *** Unterscheiden zwischen horizontal, vertikal und geneigt
        ' Ist die Strecke in Wahrheit annähernd senkrecht ?

        If Math.Abs(ptKoord.ex - ptKoord.ax) < 0.1 Then
          ' annähernd senkrecht
          mfSteigung = 10
        Else
          ' sonst normaler schräger Schnitt
          mfSteigung = Math.Abs((ptKoord.ey - ptKoord.ay) / (ptKoord.ex - ptKoord.ax))
          mfSteigung = ALLG_Runden(mfSteigung, 3)
        End If

        Select Case psKurs
          Case "2"
            If mfSteigung < 1 Then '	flacher als 45  Grad
              erg = "1"      ' unten
            Else
              erg = "3"  ' links
            End If
          Case "4"
            If mfSteigung < 1 Then '	flacher als 45  Grad
              erg = "1"	' unten
            Else
              erg = "4"      ' rechts
            End If
          Case "6"
            If mfSteigung < 1 Then ' flacher als 45  Grad
              erg = "2"	' oben
            Else
              erg = "4"  ' rechts
            End If
          Case "0"
            If mfSteigung < 1 Then  ' flacher als 45  Grad
              erg = "2"	' oben
            Else
              erg = "3"      ' links
            End If
        End Select
    End Select
    ' The optional conversion maps the side code back to a course code: 1→3, 2→7, 3→1 and 4→5.
    ' This is the reverse of the direct cases above, except that "9" comes back as "3". An empty
    ' result stays empty.
    If pbUmsetzenAufKurs Then
      'Falls erforderlich Kurs umsetzen
      Select Case erg
        Case "1"
          erg = "3"
        Case "2"
          erg = "7"
        Case "3"
          erg = "1"
        Case "4"
          erg = "5"
      End Select
    End If
    ALLG_BestimmeLageKunst = erg
    csFehlerzeile = mlFehlerzeileHier
  End Function
  ''' <summary>
  ''' Returns True when the two frames attached to profile piPnr meet it at the same corner
  ''' position. It returns False at once if the profile appears as pnr1 or pnr2 in any BSidpp entry.
  ''' </summary>
  Public Function ALLG_PruefeBockVersetzt(ByRef piPnr As Short) As Boolean
    Dim merg As Boolean
    Dim mlFehlerzeileHier As Integer
    Dim mibldnr(2), i, k, l, m As Short
    Dim miUF(2) As Short
    Dim mieck(2) As Short

    mlFehlerzeileHier = csFehlerzeile
    csFehlerzeile = 6217010

    merg = False
    With BSiz
      For i = 1 To .idpp
        ' *** Feststellen, ob Profil Senkprofil ist
        With BSidpp(i)
          If .pnr1 = piPnr Or .pnr2 = piPnr Then
            csFehlerzeile = mlFehlerzeileHier
            Exit Function
          End If
        End With
      Next i

      ' *** Nummern der BLDs dieser Zeile mithilfe des Profils suchen
      k = 0
      With BSiz
        For i = 1 To .idbp
          ' *** Profil suchen, das in BSidbp steht
          With BSidbp(i)
            If .pnr = piPnr Then
              k = k + 1
              ' Counts every link to the profile but keeps only the first two frame numbers. The
              ' corner test runs only when there are exactly two links.
              If k <= 2 Then mibldnr(k) = .bldnr
            End If
          End With
        Next i
      End With
      If k = 2 Then
        miUF(1) = prstab(piPnr).nr1
        miUF(2) = prstab(piPnr).nr2
        ' For each end corner, mieck records the last of positions 1 and 2 whose "B" entry names
        ' either frame. If neither corner has such an entry, both values stay 0 and compare as
        ' equal.
        For i = 1 To 2
          For l = 1 To 2
            For m = 1 To 2
              ' *** Nummern der Ecken suchen, die im Profil die BLD-Nummer
              '     tragen
              With eckentab(miUF(i))
                If .zutr(l).kenn = "B" And .zutr(l).nr = mibldnr(m) Then
                  mieck(i) = l
                End If
              End With
            Next m
          Next l
        Next i
        If mieck(1) = mieck(2) Then
          merg = True
        End If
      End If
    End With
    csFehlerzeile = mlFehlerzeileHier
    ALLG_PruefeBockVersetzt = merg
  End Function

  ''' <summary>
  ''' piWas = 1 saves the current switch in a static slot and sets it to pbWert; any other value
  ''' restores the saved value. There is only one slot, so set and restore calls must be paired
  ''' without nesting. A restore before any save writes False.
  ''' </summary>
  Public Sub ALLG_SetzeHoleSchalterBldeinleger(ByRef piWas As Short,
  Optional ByRef pbWert As Boolean = True)
    Dim mlFehlerzeileHier As Integer
    Static mbMerk As Boolean


    mlFehlerzeileHier = csFehlerzeile
    csFehlerzeile = 6217012

    If piWas = 1 Then
      mbMerk = gtSchalter.bBearbeitenBldEinleger
      gtSchalter.bBearbeitenBldEinleger = pbWert
    Else
      gtSchalter.bBearbeitenBldEinleger = mbMerk
    End If
    csFehlerzeile = mlFehlerzeileHier

  End Sub

  ' ************************************************************************************************
  ' LETZTE ÄNDERUNG:        Dienstag, 04. September 2001
  ' ************************************************************************************************
  Public Function ALLG_ZwNrausBlendrahmen(ByRef piBnr As Short,
  ByRef BS0zwbld() As Tzwblendrahmen,
  ByRef BS0bld() As Tblendrahmen,
  ByRef BS0prs() As Tprs) As Short
    ' Beschreibung :        Liefert die Nummer des Zwischenrahmens eines Blendrahmens
    '                       aus dem Array BS0bld mit der Nummer piBnr. piBnr wird überprüft,
    '                       ob es sich dabei um einen dreiseitigen Blendrahmen (Einleger)
    '                       oder um einen Zwischenrahmen handelt.
    ' *****************************************************************************************
    Dim mlFehlerzeileHier As Integer
    ' Returns the intermediate frame for frame piBnr, or 0 when none is found.
    Dim miprs As Short
    Dim mlRueck As Short
    Dim horver As Short
    Dim i, mizwnr As Short
    Dim mfxmitte, mfymitte As Single

    mlFehlerzeileHier = csFehlerzeile
    csFehlerzeile = 6217014


    mlRueck = 0

    ' An snr below 1000 is already the intermediate frame number. Larger values encode profile
    ' number snr-1000, and the frame is then located geometrically.
    If BS0bld(piBnr).snr < 1000 Then
      mlRueck = BS0bld(piBnr).snr
    Else
      miprs = BS0bld(piBnr).snr - 1000
      ' Bit 64 of the profile's kz decides whether the x or the y coordinate of the midpoint is
      ' tested.
      horver = CType((Asc_C(BS0prs(miprs).kz) And 64) = 64, Short)	' Horizontal
      mfxmitte = (BS0bld(piBnr).aussen.ax + BS0bld(piBnr).aussen.ex) / 2
      mfymitte = (BS0bld(piBnr).aussen.ay + BS0bld(piBnr).aussen.ey) / 2
      With BSiz
        For i = 1 To .idbp
          With BSidbp(i)
            If .pnr = miprs Then
              mizwnr = .bldnr
              If horver Then
                ' The test is strict, so a midpoint lying exactly on an end of the candidate's
                ' span is not inside. The first candidate that contains it wins.
                If Minimum(BS0zwbld(mizwnr).aussen.ax, BS0zwbld(mizwnr).aussen.ex) < mfxmitte And mfxmitte < Maximum(BS0zwbld(mizwnr).aussen.ax, BS0zwbld(mizwnr).aussen.ex) Then
                  mlRueck = mizwnr
                  Exit For
                End If
              Else
                If Minimum(BS0zwbld(mizwnr).aussen.ay, BS0zwbld(mizwnr).aussen.ey) < mfymitte And mfymitte < Maximum(BS0zwbld(mizwnr).aussen.ay, BS0zwbld(mizwnr).aussen.ey) Then
                  mlRueck = mizwnr
                  Exit For
                End If
              End If
            End If
          End With
        Next i
      End With
    End If


    csFehlerzeile = mlFehlerzeileHier
    Return mlRueck

  End Function

  ''' <summary>
  ''' Fills piZwNr, psAnfEcke and psEndEcke for side piIdx. When the switch is on, piIdx indexes
  ''' BSurfelds directly; when it is off, it indexes BS0felds, whose snr leads into BSurfelds.
  ''' </summary>
  Public Sub ALLG_EINL_KriterienSeite(ByRef piIdx As Short,
    ByRef piZwNr As Short,
    ByRef psAnfEcke As String,
    ByRef psEndEcke As String,
    ByRef BS0bld() As Tblendrahmen,
    ByRef BS0felds() As Tfeldseite,
    Optional ByVal pbNehmeMerkSnr As Boolean = False)

    Dim mlFehlerzeileHier As Integer
    Dim SnrFeld As Short

    mlFehlerzeileHier = csFehlerzeile
    csFehlerzeile = 6217016

    If gtSchalter.bBearbeitenBldEinleger = True Then
      If pbNehmeMerkSnr Then
        SnrFeld = BSurfelds(piIdx).iMerkSnr
      Else
        SnrFeld = BSurfelds(piIdx).snr
      End If
      ' When the field's number is 0 or less, piZwNr is left as the caller passed it, but the
      ' corners are still overwritten.
      If SnrFeld > 0 Then
        If SnrFeld > 1000 Then
          ' Values above 1000 are passed through unchanged, still carrying their +1000 offset.
          piZwNr = SnrFeld
        Else
          ' When xiProgramm is 1 or bit 1 of aktion2 is set, the lookup goes to BS1bld. Otherwise
          ' it uses the caller's BS0bld, falling back to BS1bld only for indexes beyond BS0bld's
          ' upper bound.
          If xiProgramm = 1 OrElse (Asc_C(CSaftmerk.aktion2) And 1) > 0 Then
            piZwNr = BS1bld(SnrFeld).snr
          Else
            If SnrFeld > UBound(BS0bld) Then
              piZwNr = BS1bld(SnrFeld).snr
            Else
              piZwNr = BS0bld(SnrFeld).snr
            End If
          End If
        End If
      End If
      psAnfEcke = BSurfelds(piIdx).anfecke.ToString
      psEndEcke = BSurfelds(piIdx).endecke.ToString
    Else
      ' Same decision chain as above, but there is no upper-bound fallback to BS1bld.
      If BSurfelds(BS0felds(piIdx).snr).snr > 0 Then
        If BSurfelds(BS0felds(piIdx).snr).snr > 1000 Then
          piZwNr = BSurfelds(BS0felds(piIdx).snr).snr
        Else
          If xiProgramm = 1 OrElse (Asc_C(CSaftmerk.aktion2) And 1) > 0 Then
            piZwNr = BS1bld(BSurfelds(BS0felds(piIdx).snr).snr).snr
          Else
            piZwNr = BS0bld(BSurfelds(BS0felds(piIdx).snr).snr).snr
          End If
        End If
      End If
      psAnfEcke = BS0felds(piIdx).anfecke.ToString
      psEndEcke = BS0felds(piIdx).endecke.ToString
    End If

    csFehlerzeile = mlFehlerzeileHier

  End Sub
  ''' <summary>
  ''' Returns the first frame, across all rings listed in BS1bldueb, whose sTypER differs from typ,
  ''' or 0 when all agree.
  ''' </summary>
  Public Function ALLG_IdxAeIrBld() As Short
    Dim mlFehlerzeileHier As Integer
    Dim i, j As Short
    Dim erg As Short

    mlFehlerzeileHier = csFehlerzeile
    csFehlerzeile = 6217017
    erg = 0
    With BS1z
      For i = 1 To .bldueb
        j = BS1bldueb(i).ptr
        ' Follows the wptr chain from the ring's start until it returns to the start. Each ring
        ' must close back on its ptr, or this loop does not end.
        Do
          If BS1bld(j).sTypER <> BS1bld(j).typ Then
            ' This Exit For leaves the outer ring loop too, so the first mismatch found is
            ' returned.
            erg = j : Exit For
          End If
          j = BS1bld(j).wptr
        Loop Until j = BS1bldueb(i).ptr
      Next i
    End With
    csFehlerzeile = mlFehlerzeileHier
    Return erg

  End Function

  ''' <summary>
  ''' Decides whether a line counts as left or top for its course code. When piIdxSprFelds is
  ''' positive, the course and endpoints come from that BSsprfeldseite entry and its wptr successor,
  ''' and psKurs and ptKoord are ignored.
  ''' </summary>
  Public Function ALLG_LinksOben(ByVal psKurs As String, ByRef ptKoord As echtkoord,
  Optional ByRef piIdxSprFelds As Short = 0,
  Optional ByRef pbGedreht As Boolean = False) As Boolean

    Dim erg As Boolean
    Dim mlFehlerzeileHier As Integer
    Dim merg As Boolean
    Dim mlzwfeld As Short
    Dim mfsteigung As Single
    Dim msKurs As String = String.Empty
    Dim mtKoord As New echtkoord

    mlFehlerzeileHier = csFehlerzeile
    csFehlerzeile = 6217018

    If piIdxSprFelds > 0 Then
      msKurs = BSsprfeldseite(piIdxSprFelds).kurs.ToString
      mlzwfeld = BSsprfeldseite(piIdxSprFelds).wptr
      mtKoord.ax = BSsprfeldseite(piIdxSprFelds).ax
      mtKoord.ay = BSsprfeldseite(piIdxSprFelds).ay
      mtKoord.ex = BSsprfeldseite(mlzwfeld).ax
      mtKoord.ey = BSsprfeldseite(mlzwfeld).ay

    Else
      msKurs = psKurs
      mtKoord = ptKoord
    End If

    Select Case msKurs
      ' Codes "5", "6" and "7" always qualify; codes other than these and "0" and "4" never do.
      Case "5", "6", "7"
        merg = True
      Case "0", "4"
        ' A vertical line gets slope 2 so that it falls on the steep side of the test at 1; the
        ' rounding matches the other routines in this module.
        If Math.Abs(mtKoord.ax - mtKoord.ex) < 0.000001 Then
          mfsteigung = 2
        Else
          mfsteigung = (mtKoord.ay - mtKoord.ey) / (mtKoord.ax - mtKoord.ex)
          mfsteigung = ALLG_Runden(Math.Abs(mfsteigung), 3)
        End If

        ' pbGedreht is only ever set to True here, never reset, so callers must initialise it.
        ' Code "4" qualifies when steep, and "0" qualifies when flat.
        If mfsteigung >= 1 Then
          pbGedreht = True
        End If

        If (msKurs = "4" And mfsteigung >= 1) Or (msKurs = "0" And mfsteigung < 1) Then
          merg = True
        End If

      Case Else
        merg = False
    End Select

    csFehlerzeile = mlFehlerzeileHier
    Return merg

  End Function

End Module
