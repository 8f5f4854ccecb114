' Builds lists of dimension lines for frames, fields, glass, the overall window, profiles and
' bars. Each list is an aussenmass array filled from index 1, with a count returned through a
' ByRef argument. Most routines walk a circular list: they start at a pointer, copy each element's
' kurs and coordinates, and follow wptr until they are back at the start. Arched parts get an
' extra vertical entry. When bit &H20 of the Asc_C value of CSaftmerk.merkmal5 is set, each entry
' is mirrored, either by SKO_vermassungGesamt_Drehen or by negating x inline.
' SKO_vermassungSprosse calls SKO_bedingungerfuellt to decide which bars it measures.
Imports Telbetra.Framework.Interop.Btrieve
Imports Telbetra.Framework.Interop.Win32
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Text.StringTools

Public Module erf165

  '---------------------------------------------------------------------------------------
  '   Modul           : erf165
  '   Kurzbeschreibung: Dimensionierung (Fortsetzung erf111)
  '   SUB             : SKO_vermassungAllgFeld /VermassungAllgFeld/
  '                     SKO_vermassungBldr     /VermassungBldrahm/
  '                     SKO_vermassungFeld     /VermassungFeld/
  '                     SKO_vermassungGesamt   /VermassungGesamt/
  '                     SKO_vermassungGesamt_Drehen    /VermassungGesamt_Drehen/
  '                     SKO_vermassungGlas     /VermassungGlas/
  '                     SKO_vermassungPR       /VermassungPR/
  '                     SKO_vermassungSprosse  /VermassungSprosse/
  '                     SKO_vermassungSprrahmen/VermassungSprrahmen/
  '                     SKO_vermassungSprfeld  /VermassungSprfeld/
  '                     SKO_Bedingungerfuellt  /Bedingungerfuellt/
  '   Ver.-Datum      : 03.04.97 - 25.08.97 (04.08)
  '                     13.11.97 (04.21)
  '-------------------------------------------------------------------

#Region "GlobaleDeklarationen"

  Private Const klModul As Short = 6048
  Private Const klModulID As Integer = 6048000

#End Region

#Region "Functions"

  ''' <summary>
  ''' Returns True only when bar piSprNr matches selection mode piAuswahl. The bar's type comes from
  ''' erf614.ALLG_SprossenTyp. piDurchlauf is not read, and piGlasNr is used only by mode 5. Any
  ''' piAuswahl outside 0 to 5 falls through the Select and leaves the result False.
  ''' </summary>
  Public Function SKO_bedingungerfuellt(ByRef piDurchlauf As Short, ByRef piAuswahl As Short, ByRef psBldUeb As String, ByRef piFeldNr As Short, ByRef piGlasNr As Short, _
                                        ByRef piBedingVerbund As Short, ByRef piSprNr As Short, ByRef pbAlleTypen As Boolean) As Boolean

    Dim i As Short
    Dim iST As Short
    '01,02,03,04,05,06,07,08,09,10,11,12,13
    'psbldueb(z,1-5)= Tageslichte
    'psbldueb(z,6)  = hlKreuz/velGlied
    'piblendrahm=AktuellerBInd.Blendr.
    'cspmerk.etah   =Fensterende Horizontal
    'cspmerk.etav   =Fensterende Vertikal

    Dim csFehlerzeile As Integer = Public50.csFehlerzeile
    ' Each routine in this module keeps the same pattern. It saves the shared
    ' Public50.csFehlerzeile, sets its own value while it runs, and writes the saved value back
    ' just before it returns.
    Public50.csFehlerzeile = 6048002

    SKO_bedingungerfuellt = False

    'Keine alle Typ 3 und 6, alle Flügel
    'Bldueberblick   redu.berücksicht. , alle Flügel
    'Bldueberblick   redu.berücksicht. , Flügel
    'Feldnr.         redu.berücksicht., ob verbunden
    'Nur Typ 4, velgl/kregr
    'i =0  - cspmer0.Feldnr
    '     0  - Kennz.Bezugsfeld
    '     0  - KregRef Sprosse

    iST = erf614.ALLG_SprossenTyp(piSprNr)

    ' Each mode tests the bar type first. Modes 0 to 3 and 5 accept or reject types 3 and 6
    ' differently, and mode 4 accepts only type 3.
    Select Case piAuswahl

      Case 0 '-- keine alle Typ 3,6+ Stbv
        ' With pbAlleTypen set, every bar passes. Otherwise types 3 and 6 are excluded.
        If pbAlleTypen Or (iST <> 3 And iST <> 6) Then
          SKO_bedingungerfuellt = True
        End If

      Case 1, 2 '-- Bldueberblick redu.berücksicht. , alle Flügel
        If iST <> 3 And iST <> 6 Then
          ' The field index is the Asc_C value of the first character of the bar's feldnr text. It
          ' selects the BSfeldueb entry whose first bldueb slot must equal psBldUeb.
          i = erfz25.Asc_C(Left(BSspr(piSprNr).feldnr.ToString, 1))
          If BSfeldueb(i).bldueb(1) = psBldUeb Then
            SKO_bedingungerfuellt = True
            ' Mode 2 also requires bit &H40 of the field's hz value, so it returns a subset of
            ' what mode 1 returns.
            If piAuswahl = 2 And (erfz25.Asc_C(BSfeldueb(i).hz) And &H40) = 0 Then
              SKO_bedingungerfuellt = False
            End If
          End If
        End If

      Case 3 '-- Feldnr.redu.berücksicht.,ob verbunden
        If iST <> 3 And iST <> 6 Then
          If piFeldNr = erfz25.Asc_C(Left(BSspr(piSprNr).feldnr.ToString, 1)) Then
            ' The masked value is either 0 or 32. This test therefore matches only when the caller
            ' passes piBedingVerbund as 0 or 32, as SKO_vermassungSprosse does through iVRB0.
            If (erfz25.Asc_C(BSspr(piSprNr).kz) And &H20) = piBedingVerbund Then
              SKO_bedingungerfuellt = True
            End If
          End If
        End If

      Case 4 '-- Sprossen Regelglieder
        If iST = 3 Then
          ' Finds the length of the text before the first Chr(0) within the first five characters
          ' of uf. Example: if Chr(0) is the third character, InStr gives 3 and i becomes 2, so
          ' two characters are compared.
          i = InStr(Left(BSsprfeld(piFeldNr).uf.ToString, 5), Chr(0)) - 1
          ' No Chr(0) in the first five characters makes InStr return 0, so i is -1. The full five
          ' characters are then compared.
          If i = -1 Then
            i = 5
          End If
          If Left(BSsprfeld(piFeldNr).uf.ToString, i) = Left(BSspr(piSprNr).feldnr.ToString, i) Then
            SKO_bedingungerfuellt = True
          End If
        End If

      Case 5 '-- Sprossengruppe
        If iST = 6 Then
          ' Mode 5 requires the same &H20 match as mode 3, and also that the bar's gptr9 equals
          ' the requested glass number.
          If (erfz25.Asc_C(BSspr(piSprNr).kz) And &H20) = piBedingVerbund Then
            If BSspr(piSprNr).gptr9 = piGlasNr Then
              SKO_bedingungerfuellt = True
            End If
          End If
        End If

    End Select

    Public50.csFehlerzeile = csFehlerzeile

  End Function

#End Region

#Region "Subs"

  ''' <summary>
  ''' Copies each side of a field into the output whose kz bit 1 is clear, taking its kurs and its
  ''' berech coordinates. Unlike the other routines, it applies no mirroring.
  ''' </summary>
  Public Sub SKO_vermassungAllgFeld(ByRef piAnzMa As Short, ByRef ptMassAussen As aussenmass(), ByRef piAnzS As Short, ByRef ptFeldSeite As koordinatenfeld())

    Dim s As Short
    Dim csFehlerzeile As Integer = Public50.csFehlerzeile
    Public50.csFehlerzeile = 6048004

    'cp0.pl=AnzahlFeldseiten
    piAnzMa = 0
    ' Resets the output to slots 0 and 1 with a count of zero. Entries start at index 1, so with
    ' no qualifying side the caller gets piAnzMa = 0.
    ReDim ptMassAussen(1)
    Initialize(ptMassAussen)
    For s = 1 To piAnzS
      ' Sides with bit 1 of kz set are skipped and do not take a slot.
      If (erfz25.Asc_C(ptFeldSeite(s).kz) And 1) = 0 Then
        piAnzMa = piAnzMa + 1
        ReDim Preserve ptMassAussen(piAnzMa)
        Initialize(ptMassAussen)
        'Richtungszusatz  1=l/u; 5=r/o; 3=o/l; 7=u/r
        'linke+untere hinzu
        ptMassAussen(piAnzMa).kurs = ptFeldSeite(s).kurs
        ptMassAussen(piAnzMa).koord = ptFeldSeite(s).berech.Clone
      End If
    Next

    Public50.csFehlerzeile = csFehlerzeile

  End Sub

  ''' <summary>
  ''' Walks the circular frame list that starts at BS0bldueb(piBldUebNr).ptr and adds one entry per
  ''' frame element from its aussen coordinates. Each arched element also gets a vertical entry up
  ''' to the top of its arc.
  ''' </summary>
  Public Sub SKO_vermassungBldr(ByRef piBldUebNr As Short, ByRef piAnzMa As Short, ByRef ptMassAussen As aussenmass(), ByRef BS0bldueb As Tbldueberblick(), ByRef BS0bld As Tblendrahmen())

    Dim i, j As Short
    Dim csFehlerzeile As Integer = Public50.csFehlerzeile
    Public50.csFehlerzeile = 6048006

    piAnzMa = 0

    ReDim ptMassAussen(1)
    Initialize(ptMassAussen)

    ' A start pointer of 0 means there is no list, and the output stays empty.
    j = BS0bldueb(piBldUebNr).ptr
    If j > 0 Then
      i = j
      ' The loop stops when wptr leads back to the first element. Every element is therefore
      ' visited exactly once, as long as the list is closed.
      Do
        piAnzMa = piAnzMa + 1
        ReDim Preserve ptMassAussen(piAnzMa)
        Initialize(ptMassAussen)
        ptMassAussen(piAnzMa).kurs = BS0bld(i).kurs
        ptMassAussen(piAnzMa).koord = BS0bld(i).aussen.Clone
        ' Mirroring is applied to each entry right after it is written, while piAnzMa still points
        ' at it.
        If (erfz25.Asc_C(CSaftmerk.merkmal5) And &H20) = &H20 Then
          SKO_vermassungGesamt_Drehen(piAnzMa, ptMassAussen)
        End If
        '** Bogenrahmen  !!!!!!  8.4.97
        If BS0bld(i).typ <> BS0bld(i).sTypER Then
          ' When typ differs from sTypER, the element is treated as an arc and gets a kurs "5"
          ' entry. It is a vertical line at the outer end x, running from the inner start y to the
          ' arc top minus eBreiteER.
          piAnzMa = piAnzMa + 1
          ReDim Preserve ptMassAussen(piAnzMa)
          Initialize(ptMassAussen)
          ptMassAussen(piAnzMa).kurs = "5"c
          ptMassAussen(piAnzMa).koord.ax = BS0bld(i).aussen.ex
          ptMassAussen(piAnzMa).koord.ay = BS0bld(i).innen.ay
          ptMassAussen(piAnzMa).koord.ex = ptMassAussen(piAnzMa).koord.ax
          ' Example: mpy 1000, radius 600 and eBreiteER 68 give ey = 1532.
          ptMassAussen(piAnzMa).koord.ey = BSbogen(BS0bld(i).ptr).mpy + BSbogen(BS0bld(i).ptr).radius - BS0bld(i).eBreiteER
          If (erfz25.Asc_C(CStr(CSaftmerk.merkmal5)) And &H20) = &H20 Then
            SKO_vermassungGesamt_Drehen(piAnzMa, ptMassAussen)
          End If
        End If
        ' Advances along the ring. The addition for arcs happens before this step, so each arch
        ' entry follows its own element.
        i = BS0bld(i).wptr
      Loop Until i = j
    End If

    Public50.csFehlerzeile = csFehlerzeile

  End Sub

  ''' <summary>
  ''' Lists the sides of field piFeldNr, sub-list piFeldIdx. The global zoom switch decides whether
  ''' the inner or the outer coordinates are used and which kz bit excludes a side. Arched sides get
  ''' an extra vertical entry.
  ''' </summary>
  Public Sub SKO_vermassungFeld(ByRef piFeldNr As Short, ByRef piFeldIdx As Short, ByRef piAnzMa As Short, ByRef ptMassAussen As aussenmass(), ByRef BS0felds As Tfeldseite())

    Dim f1, i, j As Short
    Dim csFehlerzeile As Integer = Public50.csFehlerzeile
    Public50.csFehlerzeile = 6048008
    Dim s As String = String.Empty

    'gtschalter.bFeldzoomglaslicht=Status Zoom glaslicht(znetto)/innen(zlicht)
    'cp0.pl    =AnzahlFeldseiten
    ''bggew:1..9 fuer l,t,r,b,x,+x,z,+z,Schraeg
    '01)OberesTageslicht.
    '02)SegmentIntFeldll
    '03)Monierschienen
    '04)Rechteck       ,Gew
    '05)Parallelogramm,Gew
    '06)Schraegc,ag    ,Gew
    '*07)Segmentlic,tl   ,Gew
    '08)Segmentint,tl    ,Gew
    '09)SchraegcHaendel,tl
    '10)Schraeg+      ,tl
    '11)Sternecke(2/4)      ,tl
    '12)Sternecke(3/6)      ,tl
    '13)Verbund Rechteck

    If gtSchalter.bFeldZoomGlaslicht Then f1 = 1 Else f1 = 4
    ' With the zoom switch on, the mask f1 is 1; otherwise it is 4. A side is taken only when that
    ' bit of its kz is clear.
    piAnzMa = 0
    ReDim ptMassAussen(1)
    Initialize(ptMassAussen)

    ' The start pointer comes from the field overview table, indexed by both the field number and
    ' the sub-list index.
    i = BSfeldueb(piFeldNr).fptr(piFeldIdx)
    If i > 0 Then
      j = i
      Do
        If (erfz25.Asc_C(BS0felds(j).kz) And f1) = 0 Then
          piAnzMa = piAnzMa + 1
          ReDim Preserve ptMassAussen(piAnzMa)
          Initialize(ptMassAussen)

          ptMassAussen(piAnzMa).kurs = BS0felds(j).kurs
          If gtSchalter.bFeldZoomGlaslicht Then
            ' The inner outline is used under zoom and the outer one otherwise. The same switch
            ' also chose the exclusion bit above.
            ptMassAussen(piAnzMa).koord = BS0felds(j).innen.Clone
          Else
            ptMassAussen(piAnzMa).koord = BS0felds(j).aussen.Clone
          End If
          If (erfz25.Asc_C(CSaftmerk.merkmal5) And &H20) = &H20 Then
            SKO_vermassungGesamt_Drehen(piAnzMa, ptMassAussen)
          End If

          ' An arched side is marked by sTypER differing from typ. The extra entry starts at the
          ' outer start x and at the einlg start y.
          If BS0felds(j).sTypER <> BS0felds(j).typ Then
            piAnzMa = piAnzMa + 1
            ReDim Preserve ptMassAussen(piAnzMa)
            Initialize(ptMassAussen)
            ptMassAussen(piAnzMa).kurs = "5"c
            ptMassAussen(piAnzMa).koord.ax = BS0felds(j).aussen.ax
            ptMassAussen(piAnzMa).koord.ex = ptMassAussen(piAnzMa).koord.ax
            ptMassAussen(piAnzMa).koord.ay = BS0felds(j).einlg.ay
            ' The top of the vertical line depends on the direction that erfz22.Richtung returns
            ' for einlg. With "3" it is the arc top minus eBreiteER; otherwise it is the einlg end
            ' y.
            If erfz22.Richtung(BS0felds(j).einlg.ax, BS0felds(j).einlg.ay, BS0felds(j).einlg.ex, BS0felds(j).einlg.ey) = "3" Then
              ptMassAussen(piAnzMa).koord.ey = BSbogen(BS0felds(j).ptr).mpy + BSbogen(BS0felds(j).ptr).radius - BS0felds(j).eBreiteER
            Else
              ptMassAussen(piAnzMa).koord.ey = BS0felds(j).einlg.ey
            End If
            If (erfz25.Asc_C(CStr(CSaftmerk.merkmal5)) And &H20) = &H20 Then
              SKO_vermassungGesamt_Drehen(piAnzMa, ptMassAussen)
            End If
          End If
        End If
        ' Advances to the next side whether or not this one was taken, so skipped sides do not
        ' break the ring walk.
        j = BS0felds(j).wptr
      Loop Until j = i
    End If

    Public50.csFehlerzeile = csFehlerzeile

  End Sub

  ''' <summary>
  ''' Builds the overall dimension list. It can include the outer frames, the intermediate frames
  ''' with their doubling neighbours, one arched frame height and the total height line. For
  ''' wood-aluminium, when the mirror bit is set and only doubling applies, it adds four more
  ''' outline entries.
  ''' </summary>
  Public Sub SKO_vermassungGesamt(ByRef ptGesamt As echtkoord, ByRef piAnzMa As Short, ByRef ptMassAussen As aussenmass(), ByRef BS0zzwbld As Short, ByRef BS0zwbld As Tzwblendrahmen())

    Dim csFehlerzeile As Integer = Public50.csFehlerzeile
    Public50.csFehlerzeile = 6048010
    Dim iST As Short 'IndexSteuerti
    Dim i, j, k As Short
    Dim ptGesamtAufd As echtkoord = New echtkoord
    Dim sKurs As String = String.Empty
    Dim bNurGesamtAufd As Boolean

    'Merkmal11:4=Nurzurrahmen
    'Merkmal 1:     64=Steuertiefe
    'Merkmal 1:      8=Monierschienen
    'cp0z.zwbld  =AnzahlZwischenbldr
    'BS0zwbld   =p0zwbld()

    If (CSaftmerk.material.IsWood AndAlso CSaftmerk.steuaufdH = "I") _
     OrElse (Not CSaftmerk.material.IsWood AndAlso CSaftmerk.steuaufdK = "I") Then
      ' bNurGesamtAufd is set when the material's steuauf flag is "I": steuaufdH is checked for
      ' wood and steuaufdK for other materials.
      bNurGesamtAufd = True
    End If
    ' The switch to measure without doubling always overrides the flag above.
    If gtSchalter.bGesamtMassOhneAufd Then
      bNurGesamtAufd = False
    End If

    piAnzMa = 0
    ReDim ptMassAussen(1)
    Initialize(ptMassAussen)
    ' Bit &H20 of merkmal11 adds every BSurbld entry from 1 to BSzurbld before the intermediate
    ' frames are added.
    If (erfz25.Asc_C(CSaftmerk.merkmal11) And &H20) > 0 Then
      For i = 1 To BSzurbld
        piAnzMa = piAnzMa + 1
        ReDim Preserve ptMassAussen(piAnzMa)
        Initialize(ptMassAussen)
        ptMassAussen(piAnzMa).koord = BSurbld(i).aussen.Clone
        ptMassAussen(piAnzMa).kurs = BSurbld(i).kurs
        If (erfz25.Asc_C(CSaftmerk.merkmal5) And &H20) = &H20 Then
          SKO_vermassungGesamt_Drehen(piAnzMa, ptMassAussen)
        End If
      Next
      '###########################################
      '----- Aufdopplung ohne zzwbld-zzwbld
      '#######################################
    End If

    For i = 1 To BS0zzwbld
      ' Intermediate frames with either bit of &H6 set in kz get no entry.
      If (erfz25.Asc_C(BS0zwbld(i).kz) And &H6) = 0 Then
        piAnzMa = piAnzMa + 1
        ReDim Preserve ptMassAussen(piAnzMa)
        Initialize(ptMassAussen)

        ' The source is swapped by bNurGesamtAufd: aufdp for the main entry here, and aussen for
        ' the two neighbour entries below. Without the flag the roles are reversed.
        If bNurGesamtAufd Then
          ptMassAussen(piAnzMa).koord = BS0zwbld(i).aufdp.Clone
        Else
          ptMassAussen(piAnzMa).koord = BS0zwbld(i).aussen.Clone
        End If
        ptMassAussen(piAnzMa).kurs = BS0zwbld(i).kurs
        If (erfz25.Asc_C(CSaftmerk.merkmal5) And &H20) = &H20 Then
          SKO_vermassungGesamt_Drehen(piAnzMa, ptMassAussen)
        End If

        'Aufdopplung 1=links 2=rechts
        If InStr("1357", BS0zwbld(i).kurs) > 0 AndAlso BS0zwbld(i).anzaufd > 0 AndAlso Not gtSchalter.bGesamtMassOhneAufd Then
          ' Adds two entries for frames with kurs 1, 3, 5 or 7 and at least one doubling. Pass 1
          ' uses the successor frame and pass 2 the predecessor, both found by erfz06 with
          ' argument 6.
          For iST = 1 To 2
            piAnzMa = piAnzMa + 1
            ReDim Preserve ptMassAussen(piAnzMa)
            Initialize(ptMassAussen)
            If iST = 1 Then
              k = erfz06.Nachfolgerzwbld(i, 6, BS0zwbld)
            Else
              k = erfz06.Vorgaengerzwbld(i, 6, BS0zwbld)
            End If
            ' The new kurs comes from the frame's own kurs and the neighbour's. Example: own "1"
            ' and neighbour "3" give "3"; own "7" and neighbour "0" give "1". Pairs that are not
            ' listed leave sKurs at its value from the previous pass.
            Select Case BS0zwbld(i).kurs
              Case "1"c, "5"c
                Select Case BS0zwbld(k).kurs
                  Case "0"c, "6"c, "7"c
                    sKurs = "7"
                  Case "2"c, "3"c, "4"c
                    sKurs = "3"
                End Select
              Case "3"c, "7"c
                Select Case BS0zwbld(k).kurs
                  Case "1"c, "2"c, "0"c
                    sKurs = "1"
                  Case "5"c, "4"c, "6"c
                    sKurs = "5"
                End Select
            End Select
            If bNurGesamtAufd Then
              ptMassAussen(piAnzMa).koord = BS0zwbld(i).aussen.Clone
            Else
              ptMassAussen(piAnzMa).koord = BS0zwbld(i).aufdp.Clone
            End If
            ptMassAussen(piAnzMa).kurs = GetChar(sKurs)
            If (erfz25.Asc_C(CSaftmerk.merkmal5) And &H20) = &H20 Then
              SKO_vermassungGesamt_Drehen(piAnzMa, ptMassAussen)
            End If
          Next iST
        End If

      End If
    Next i

    ' Bit &H8 of merkmal1, together with a nonzero iPtrKasten, adds one vertical entry. It runs
    ' from the end of the first qualifying frame of typ "i" up to the top of that frame's arc.
    If (erfz25.Asc_C(CSaftmerk.merkmal1) And &H8) > 0 Then
      If BSrollallg(1).iPtrKasten > 0 Then
        For i = 1 To BS0zzwbld
          If (erfz25.Asc_C(BS0zwbld(i).kz) And &H6) = 0 AndAlso BS0zwbld(i).typ = "i" Then
            piAnzMa = piAnzMa + 1
            ReDim Preserve ptMassAussen(piAnzMa)
            Initialize(ptMassAussen)
            ptMassAussen(piAnzMa).kurs = "5"c
            'oberste von rechts
            ptMassAussen(piAnzMa).koord.ax = BS0zwbld(i).aussen.ex
            ptMassAussen(piAnzMa).koord.ay = BS0zwbld(i).aussen.ey
            ptMassAussen(piAnzMa).koord.ex = ptMassAussen(piAnzMa).koord.ax
            ptMassAussen(piAnzMa).koord.ey = BSbogen(BS0zwbld(i).ptr).mpy + BSbogen(BS0zwbld(i).ptr).radius
            If (erfz25.Asc_C(CSaftmerk.merkmal5) And &H20) = &H20 Then
              SKO_vermassungGesamt_Drehen(piAnzMa, ptMassAussen)
            End If
            ' Exit For limits this addition to the first matching frame, even if more frames
            ' qualify.
            Exit For
          End If
        Next i
      End If
    End If

    '-- Gesamtmaß   ########### !!!!!!!
    piAnzMa = piAnzMa + 1
    ' The total height line is always added, as kurs "5" at the right x of the chosen outline.
    ReDim Preserve ptMassAussen(piAnzMa)
    Initialize(ptMassAussen)
    ptMassAussen(piAnzMa).kurs = "5"c
    ' Example: with an outline of ax 0, ay 0, ex 1200 and ey 1500, the entry runs from (1200,0) to
    ' (1200,1500) before any mirroring.
    If gtSchalter.bGesamtMassOhneAufd Then
      ptMassAussen(piAnzMa).koord.ax = gtGesamtOhneAufd.ex
      ptMassAussen(piAnzMa).koord.ay = gtGesamtOhneAufd.ay
      ptMassAussen(piAnzMa).koord.ex = ptMassAussen(piAnzMa).koord.ax
      ptMassAussen(piAnzMa).koord.ey = gtGesamtOhneAufd.ey
    Else
      ptMassAussen(piAnzMa).koord.ax = ptGesamt.ex
      ptMassAussen(piAnzMa).koord.ay = ptGesamt.ay
      ptMassAussen(piAnzMa).koord.ex = ptMassAussen(piAnzMa).koord.ax
      ptMassAussen(piAnzMa).koord.ey = ptGesamt.ey
    End If
    If (erfz25.Asc_C(CSaftmerk.merkmal5) And &H20) = &H20 Then
      SKO_vermassungGesamt_Drehen(piAnzMa, ptMassAussen)
    End If

    ' This block runs only when the mirror bit is set, so the calls to SKO_vermassungGesamt_Drehen
    ' below are made without testing the bit again.
    If bNurGesamtAufd AndAlso CSaftmerk.material.IsWoodAluminum _
     AndAlso (erfz25.Asc_C(CSaftmerk.merkmal5) And &H20) = &H20 Then
      'Gesamtmass bei I nur Maß und Pfeil am Profilersatz gültig -> Gesamtfläche
      erf164.GRZ_fenster(1, BS1z.zwbld, BS1zwbld, ptGesamtAufd, "A", " ", 0.0F, 0.0F, 0, False)
      piAnzMa = piAnzMa + 1
      ReDim Preserve ptMassAussen(piAnzMa)
      Initialize(ptMassAussen)
      ptMassAussen(piAnzMa).kurs = "5"c
      ' The kurs "5" entry and the kurs "1" entry both run from (ex,ay) to (ax,ey) of
      ' ptGesamtAufd. After mirroring, their kurs values are swapped to "1" and "5".
      ptMassAussen(piAnzMa).koord.ax = ptGesamtAufd.ex
      ptMassAussen(piAnzMa).koord.ay = ptGesamtAufd.ay
      ptMassAussen(piAnzMa).koord.ex = ptGesamtAufd.ax
      ptMassAussen(piAnzMa).koord.ey = ptGesamtAufd.ey
      SKO_vermassungGesamt_Drehen(piAnzMa, ptMassAussen)

      piAnzMa = piAnzMa + 1
      ReDim Preserve ptMassAussen(piAnzMa)
      Initialize(ptMassAussen)
      ptMassAussen(piAnzMa).kurs = "1"c
      ptMassAussen(piAnzMa).koord.ax = ptGesamtAufd.ex
      ptMassAussen(piAnzMa).koord.ay = ptGesamtAufd.ay
      ptMassAussen(piAnzMa).koord.ex = ptGesamtAufd.ax
      ptMassAussen(piAnzMa).koord.ey = ptGesamtAufd.ey
      SKO_vermassungGesamt_Drehen(piAnzMa, ptMassAussen)

      piAnzMa = piAnzMa + 1
      ReDim Preserve ptMassAussen(piAnzMa)
      Initialize(ptMassAussen)
      ptMassAussen(piAnzMa).kurs = "3"c
      ' The kurs "3" entry lies along the top y (ey) and the kurs "7" entry along the bottom y
      ' (ay). Both run from ax to ex, and mirroring leaves kurs 3 and 7 unchanged.
      ptMassAussen(piAnzMa).koord.ax = ptGesamtAufd.ax
      ptMassAussen(piAnzMa).koord.ay = ptGesamtAufd.ey
      ptMassAussen(piAnzMa).koord.ex = ptGesamtAufd.ex
      ptMassAussen(piAnzMa).koord.ey = ptGesamtAufd.ey
      SKO_vermassungGesamt_Drehen(piAnzMa, ptMassAussen)

      piAnzMa = piAnzMa + 1
      ReDim Preserve ptMassAussen(piAnzMa)
      Initialize(ptMassAussen)
      ptMassAussen(piAnzMa).kurs = "7"c
      ptMassAussen(piAnzMa).koord.ax = ptGesamtAufd.ax
      ptMassAussen(piAnzMa).koord.ay = ptGesamtAufd.ay
      ptMassAussen(piAnzMa).koord.ex = ptGesamtAufd.ex
      ptMassAussen(piAnzMa).koord.ey = ptGesamtAufd.ay
      SKO_vermassungGesamt_Drehen(piAnzMa, ptMassAussen)
    End If

    Public50.csFehlerzeile = csFehlerzeile

  End Sub

  ''' <summary>
  ''' Mirrors entry piIdx about the y axis by negating both x values, and swaps the matching
  ''' direction codes: 1 and 5, 2 and 4, 0 and 6. Codes 3 and 7 are kept. Example: ax 100, ex 250
  ''' and kurs "1" become ax -100, ex -250 and kurs "5". Calling it twice restores the entry.
  ''' </summary>
  Public Sub SKO_vermassungGesamt_Drehen(ByRef piIdx As Short, ByRef ptMassAussen As aussenmass())

    Dim csFehlerzeile As Integer = Public50.csFehlerzeile
    Public50.csFehlerzeile = 6048012

    'Massystem drehen
    ptMassAussen(piIdx).koord.ax = -ptMassAussen(piIdx).koord.ax
    ptMassAussen(piIdx).koord.ex = -ptMassAussen(piIdx).koord.ex
    ' Any kurs outside the six listed values, including 3 and 7, stays as it is.
    Select Case ptMassAussen(piIdx).kurs
      Case "1"c
        ptMassAussen(piIdx).kurs = "5"c
      Case "5"c
        ptMassAussen(piIdx).kurs = "1"c
      Case "2"c
        ptMassAussen(piIdx).kurs = "4"c
      Case "4"c
        ptMassAussen(piIdx).kurs = "2"c
      Case "0"c
        ptMassAussen(piIdx).kurs = "6"c
      Case "6"c
        ptMassAussen(piIdx).kurs = "0"c
    End Select

    Public50.csFehlerzeile = csFehlerzeile

  End Sub

  ''' <summary>
  ''' Lists the sides of glass piGlasNr by walking the BSglasseite ring from BSglas(piGlasNr).aptr,
  ''' copying sKurs and tKoord for each side.
  ''' </summary>
  Public Sub SKO_vermassungGlas(ByRef piGlasNr As Short, ByRef piAnzMa As Short, ByRef ptMassAussen As aussenmass())

    Dim i, j As Short
    Dim csFehlerzeile As Integer = Public50.csFehlerzeile
    Public50.csFehlerzeile = 6048014

    'BSglas(p).aptr()updat20.283
    'bsg(j).sptr      =BS0glass.aptr()
    'bsg(j).wptr      =bsg(i).wptr
    'bsg(j).sling     =bsg(i).wptr   !!!!!!!!!!!!!!!!!   GlasFlReduz.!
    'bsg(j).eling     =bsg(q).sling
    'bsgsa(j).kurs      =BS0glass.aptr().kurs
    'bsg(j).kz        =0

    piAnzMa = 0
    ReDim ptMassAussen(1)
    Initialize(ptMassAussen)

    ' An aptr of 0 leaves the output empty with a count of 0.
    i = BSglas(piGlasNr).aptr
    If i > 0 Then
      j = i
      Do
        piAnzMa = piAnzMa + 1
        ReDim Preserve ptMassAussen(piAnzMa)
        Initialize(ptMassAussen)
        ptMassAussen(piAnzMa).kurs = BSglasseite(j).sKurs
        ptMassAussen(piAnzMa).koord = BSglasseite(j).tKoord.Clone
        If (erfz25.Asc_C(CSaftmerk.merkmal5) And &H20) = &H20 Then
          SKO_vermassungGesamt_Drehen(piAnzMa, ptMassAussen)
        End If
        ' The ring is closed when wptr returns to the start side.
        j = BSglasseite(j).wptr
      Loop Until j = i
    End If

    Public50.csFehlerzeile = csFehlerzeile

  End Sub

  ''' <summary>
  ''' Builds inner dimension lines from the BS0prs profiles in two passes. The first pass sets b1
  ''' and b2; the second adds the entries those flags allow. When all entries are selected, it can
  ''' also add short marker stubs at the corners of a window outline.
  ''' </summary>
  Public Sub SKO_vermassungPR(ByRef piDurchlauf As Short, ByRef psBldUeb As String, ByRef piAnzMi As Short, ByRef ptMassInnen As aussenmass(), _
          ByRef BS0z As Tzaehler, ByRef BS0zwbld As Tzwblendrahmen(), ByRef BS0prs As Tprs())

    Dim csFehlerzeile As Integer = Public50.csFehlerzeile
    Public50.csFehlerzeile = 6048016
    Dim i, j As Short
    Dim iCK As Short 'Richtungskennz
    Dim ptMer As echtkoord = New echtkoord
    Dim b1, b2 As Boolean
    Dim bOffenOben, bOffenUnten, bOK As Boolean

    'Hori/Verti   2=r/o; 2,6=r;    ,7=r/o/u
    '1,3=lo/re       ,0,4 = l+re+o ',0,4 = l+re+o
    'Bldueberblick alle=Steuertiefe
    'AlleProfile    Fensterebene   ,Flügelebene   ,Steuertiefe

    iCK = 5
    ' Passing Chr(0) means all entries, and it also narrows the kz mask from 5 to 1, so bit 4 no
    ' longer excludes a profile.
    If psBldUeb = Chr(0) Then
      iCK = 1
    End If

    piAnzMi = 0
    ' Unlike the outer routines this uses ReDim Preserve, so slots 0 and 1 keep their previous
    ' contents and only the count is reset.
    ReDim Preserve ptMassInnen(1)
    Initialize(ptMassInnen)

    b1 = False
    b2 = False
    ' prstab is indexed with the same i as BS0prs, so the two arrays must be kept in step.
    For i = 1 To BS0z.PRS
      If ((erfz25.Asc_C(BS0prs(i).kz) And iCK) = 0) Then
        If prstab(i).kode <> 7 Then
          If psBldUeb = Chr(0) Or psBldUeb = BS0prs(i).bldueb Then
            ' b2 records a kept profile with bit 64 set, and b1 one without it. Either counts only
            ' when bits 8 and 16 (mask 24) are clear.
            If ((erfz25.Asc_C(BS0prs(i).kz) And 64) = 64) Then
              If (erfz25.Asc_C(BS0prs(i).kz) And 24) = 0 Then b2 = True
            Else
              If (erfz25.Asc_C(BS0prs(i).kz) And 24) = 0 Then b1 = True
            End If
          End If
        End If
      End If
    Next i

    '  For Prstemp
    For i = 1 To BS0z.PRS
      If ((erfz25.Asc_C(BS0prs(i).kz) And iCK) = 0) Then
        If prstab(i).kode <> 7 Then
          If psBldUeb = Chr(0) Or psBldUeb = BS0prs(i).bldueb Then
            '  Nur bei Profilueberblick
            bOK = False
            ' Bit-64 profiles are taken when b2 is set. Otherwise a profile is taken when b1 is
            ' set, even if it carries bit 64, and then it counts toward bOffenOben.
            If (erfz25.Asc_C(BS0prs(i).kz) And 64) = 64 And b2 Then
              bOffenUnten = True
              bOK = True
            ElseIf b1 Then
              bOffenOben = True
              bOK = True
            End If
            If bOK Then
              piAnzMi = piAnzMi + 1
              ReDim Preserve ptMassInnen(piAnzMi)
              Initialize(ptMassInnen)
              ' Mirroring is done inline by negating x. kurs is then recomputed by erfz22.Richtung
              ' from the final coordinates, instead of swapping it as SKO_vermassungGesamt_Drehen
              ' does.
              If (erfz25.Asc_C(CSaftmerk.merkmal5) And &H20) = &H20 Then
                ptMassInnen(piAnzMi).koord.ay = BS0prs(i).koord.ay
                ptMassInnen(piAnzMi).koord.ey = BS0prs(i).koord.ey
                ptMassInnen(piAnzMi).koord.ax = -BS0prs(i).koord.ax
                ptMassInnen(piAnzMi).koord.ex = -BS0prs(i).koord.ex
              Else
                ptMassInnen(piAnzMi).koord = BS0prs(i).koord.Clone
              End If
              ptMassInnen(piAnzMi).kurs = erfz22.Richtung(ptMassInnen(piAnzMi).koord.ax, ptMassInnen(piAnzMi).koord.ay, ptMassInnen(piAnzMi).koord.ex, ptMassInnen(piAnzMi).koord.ey)
            End If
          End If
        End If
      End If
    Next i

    ' The marker stubs are added only for the all-entries selection.
    If psBldUeb = Chr(0) And (bOffenOben Or bOffenUnten) Then
      If (erfz25.Asc_C(CSaftmerk.merkmal5) And &H20) = &H20 Then
        ' j is the mirror factor for x.
        j = -1
      Else
        j = 1
      End If
      ' Fills ptMer with mode "B" from the BS0z.zwbld frames for this pass.
      erf164.GRZ_fenster(piDurchlauf, BS0z.zwbld, BS0zwbld, ptMer, "B", " ", 0.0F, 0.0F, 0, False)
      If bOffenOben Then
        '----- Masshoehe orientierung-oben
        piAnzMi = piAnzMi + 1
        ReDim Preserve ptMassInnen(piAnzMi)
        Initialize(ptMassInnen)
        ' bOffenOben adds two vertical stubs 100 long. Example, unmirrored with ptMer ax 0, ay 0,
        ' ex 1200, ey 1500: (0,0)-(0,100) and (1200,1500)-(1200,1600).
        ptMassInnen(piAnzMi).koord.ax = j * ptMer.ax
        ptMassInnen(piAnzMi).koord.ay = ptMer.ay
        ptMassInnen(piAnzMi).koord.ex = j * ptMer.ax
        ptMassInnen(piAnzMi).koord.ey = ptMer.ay + 100
        piAnzMi = piAnzMi + 1
        ReDim Preserve ptMassInnen(piAnzMi)
        Initialize(ptMassInnen)
        ptMassInnen(piAnzMi).koord.ax = j * ptMer.ex
        ptMassInnen(piAnzMi).koord.ay = ptMer.ey
        ptMassInnen(piAnzMi).koord.ex = j * ptMer.ex
        ptMassInnen(piAnzMi).koord.ey = ptMer.ey + 100
      End If
      If bOffenUnten Then
        '----- Masshoehe orientierung-unten
        piAnzMi = piAnzMi + 1
        ReDim Preserve ptMassInnen(piAnzMi)
        Initialize(ptMassInnen)
        ' bOffenUnten adds horizontal stubs. The +100 is added after the mirror factor, so with j
        ' = -1 the stub runs from -1200 to -1100.
        ptMassInnen(piAnzMi).koord.ax = j * ptMer.ax
        ptMassInnen(piAnzMi).koord.ay = ptMer.ay
        ptMassInnen(piAnzMi).koord.ex = j * ptMer.ax + 100
        ptMassInnen(piAnzMi).koord.ey = ptMer.ay
        piAnzMi = piAnzMi + 1
        ReDim Preserve ptMassInnen(piAnzMi)
        Initialize(ptMassInnen)
        ptMassInnen(piAnzMi).koord.ax = j * ptMer.ex
        ptMassInnen(piAnzMi).koord.ay = ptMer.ey
        ptMassInnen(piAnzMi).koord.ex = j * ptMer.ex + 100
        ptMassInnen(piAnzMi).koord.ey = ptMer.ey
      End If
    End If

    Public50.csFehlerzeile = csFehlerzeile

  End Sub

  ''' <summary>
  ''' Adds one inner dimension line per live bar that passes SKO_bedingungerfuellt. The start and
  ''' end points come from the bar's outline in gtSprUmr. With piAuswahl 5 it also blanks ends
  ''' joined to other bars and adds crossing lines for user types 600 to 623.
  ''' </summary>
  Public Sub SKO_vermassungSprosse(ByRef piDurchlauf As Short, ByRef piAuswahl As Short, ByRef psBldUeb As String, ByRef piFeldNr As Short, _
                                   ByRef piGlasNr As Short, ByRef pbVerbund As Boolean, ByRef piAnzMi As Short, ByRef ptMassInnen As aussenmass(), _
                                   Optional ByRef pbAlleTypen As Boolean = False)

    Dim csFehlerzeile As Integer = Public50.csFehlerzeile
    Public50.csFehlerzeile = 6048018
    Dim isoIK, isoIKU As Short
    Dim iSPR0, iSPR1, iAnf, iStr As Short ' indizes
    Dim iVRB0, iDUR1, iRicht, iZweiSpr, isoVB As Short
    Dim ptSPR0Ri As New echtkoord, ptSPR1Ri As New echtkoord, ptTrenn0 As New echtkoord, ptTrenn1 As New echtkoord
    Dim ptSchnitt0 As New echtkoord, ptSchnitt1 As New echtkoord ' schnittpunkte um mitte
    Dim dxSchnitt0, dxSchnitt1, dxRadius As Single
    Dim iTYP As Short

    Dim exMin As Single 'erd
    Dim eyMin As Single 'erd

    ' iVRB0 is the &H20 value that SKO_bedingungerfuellt compares against in modes 3 and 5.
    If pbVerbund Then iVRB0 = 32 Else iVRB0 = 0

    'Horivert negieren
    If (erfz25.Asc_C(CSaftmerk.merkmal5) And &H20) = &H20 Then
      ' iDUR1 mirrors x for most computed points here. SKO_vermassungGesamt_Drehen is not called
      ' in this routine.
      iDUR1 = -1
    Else
      iDUR1 = 1
    End If

    piAnzMi = 0
    ReDim Preserve ptMassInnen(1)
    Initialize(ptMassInnen)

    For iSPR0 = 1 To BSz.sprosse
      ' Bars with kz "F" are skipped.
      If BSspr(iSPR0).kz <> "F" Then  'gelöschte Sprosse?
        ' Bars with bit &H40 of kztyp set are skipped, except in mode 5.
        If (erfz25.Asc_C(BSspr(iSPR0).kztyp) And &H40) = 0 Or piAuswahl = 5 Then
          If SKO_bedingungerfuellt(piDurchlauf, piAuswahl, psBldUeb, piFeldNr, piGlasNr, iVRB0, iSPR0, pbAlleTypen) Then
            If piDurchlauf = 1 Then
              Select Case piAuswahl
                Case 0 To 3
                  iAnf = BSspr(iSPR0).iPtrA : iStr = BSspr(iSPR0).iAnzA
                Case 4
                  iAnf = BSspr(iSPR0).iPtrV : iStr = BSspr(iSPR0).iAnzV
                Case 5
                  iAnf = BSspr(iSPR0).iPtrI : iStr = BSspr(iSPR0).iAnzI
              End Select
            Else
              iAnf = BSspr(iSPR0).iPtrAlu : iStr = BSspr(iSPR0).iAnzAlu
            End If
            If iAnf > 0 Then
              ' isoIK is added to each yVorg value, so yVorg counts positions from 1 within the
              ' block that starts at iAnf.
              isoIK = iAnf - 1
              ' No entry is made unless the lookup returns a positive right-side index.
              isoIKU = UMRI_ALLG_IndexRechteSeite(iStr, gtSprUmr, iAnf)
              If isoIKU > 0 Then
                '* Neu 27.2.97
                piAnzMi = piAnzMi + 1
                ReDim Preserve ptMassInnen(piAnzMi)
                Initialize(ptMassInnen)
                If piAuswahl = 5 Then
                  ' For glass products with exact type-6 bars, kurs "1" becomes "W", "3" becomes
                  ' "S", and every other value becomes "X".
                  If gbGlasProdukt AndAlso gbExakteTyp6Sprossen Then
                    Select Case BSspr(iSPR0).kurs
                      Case "1"
                        ptMassInnen(piAnzMi).kurs = "W"c
                      Case "3"
                        ptMassInnen(piAnzMi).kurs = "S"c
                      Case Else
                        ptMassInnen(piAnzMi).kurs = "X"c
                    End Select
                  Else
                    ptMassInnen(piAnzMi).kurs = BSspr(iSPR0).kurs
                  End If
                End If

                '-- soll Bogen als X-Sprosse importiert werden ?
                '-- Mittelpunkt berechnen...
                If BSspr(iSPR0).typ(1) <> "l" Then
                  ' For arcs, kurs is forced to "X". The radius is the mean of the start and
                  ' right-side radii, and the centre is taken from the right-side element.
                  ptMassInnen(piAnzMi).kurs = "X"c
                  dxRadius = (gtSprUmr(iAnf).eRad + gtSprUmr(isoIKU).eRad) / 2.0F
                  exMin = gtSprUmr(isoIKU).eMpx
                  eyMin = gtSprUmr(isoIKU).eMpy
                End If

                ' ptSPR0Ri runs from the predecessor of the first element to the first element.
                ' ptSPR1Ri runs from the right-side element to its predecessor.
                ptSPR0Ri.ax = gtSprUmr(gtSprUmr(iAnf).yVorg + isoIK).ePx
                ptSPR0Ri.ay = gtSprUmr(gtSprUmr(iAnf).yVorg + isoIK).ePy
                ptSPR0Ri.ex = gtSprUmr(iAnf).ePx
                ptSPR0Ri.ey = gtSprUmr(iAnf).ePy

                ptSPR1Ri.ax = gtSprUmr(isoIKU).ePx
                ptSPR1Ri.ay = gtSprUmr(isoIKU).ePy
                ptSPR1Ri.ex = gtSprUmr(gtSprUmr(isoIKU).yVorg + isoIK).ePx
                ptSPR1Ri.ey = gtSprUmr(gtSprUmr(isoIKU).yVorg + isoIK).ePy

                '********************* sollten nur "l"-Trennlinien sein (muessen mindestens 2 sein)
                If piAuswahl = 5 AndAlso BSspr(iSPR0).typ(1) = "l" Then
                  ' For straight bars in mode 5, ptTrenn0 is the midline between the two sides,
                  ' built by averaging their endpoints.
                  ptTrenn0.ax = (ptSPR0Ri.ax + ptSPR1Ri.ax) / 2.0F
                  ptTrenn0.ay = (ptSPR0Ri.ay + ptSPR1Ri.ay) / 2.0F
                  ptTrenn0.ex = (ptSPR0Ri.ex + ptSPR1Ri.ex) / 2.0F
                  ptTrenn0.ey = (ptSPR0Ri.ey + ptSPR1Ri.ey) / 2.0F
                End If

                '**********************np
                Select Case BSspr(iSPR0).kurs
                  Case "1", "3"
                    ' For kurs "1" or "3" with more than one element after the right side, the
                    ' start is first set to the -999999 marker. It stays there unless the search
                    ' below replaces it.
                    If (iAnf + iStr - isoIKU) > 1 Then
                      ptMassInnen(piAnzMi).koord.ax = -999999
                      ptMassInnen(piAnzMi).koord.ay = -999999
                      '*********************
                      If piAuswahl = 5 AndAlso BSspr(iSPR0).typ(1) = "l" Then
                        ' Example: iAnf 10, iStr 6 and isoIKU 14 give 2, so elements 15 and 16 are
                        ' tested. Both must be straight.
                        If (iAnf + iStr - isoIKU) = 2 Then
                          If gtSprUmr(isoIKU + 1).sTyp = "l" Then
                            If gtSprUmr(isoIKU + 2).sTyp = "l" Then
                              ' Intersects the midline with each of the two following lines. The
                              ' first hit that lies on that segment sets y for kurs 1 or 5, x for
                              ' kurs 3 or 7, and both otherwise.
                              For iRicht = 1 To 2 '1 hor, 2 vert
                                'rechte Trennlinie suchen und schneiden
                                ptTrenn1.ax = gtSprUmr(gtSprUmr(isoIKU + iRicht).yVorg + isoIK).ePx
                                ptTrenn1.ay = gtSprUmr(gtSprUmr(isoIKU + iRicht).yVorg + isoIK).ePy
                                ptTrenn1.ex = gtSprUmr(isoIKU + iRicht).ePx
                                ptTrenn1.ey = gtSprUmr(isoIKU + iRicht).ePy
                                If erfz13.Schnittlinielinie(ptTrenn0.ax, ptTrenn0.ay, ptTrenn0.ex, ptTrenn0.ey, ptTrenn1.ax, ptTrenn1.ay, ptTrenn1.ex, ptTrenn1.ey, dxSchnitt0, dxSchnitt1) = 1 Then
                                  If erfz01.PunktinStrecke(ptTrenn1.ax, ptTrenn1.ay, ptTrenn1.ex, ptTrenn1.ey, dxSchnitt0, dxSchnitt1) Then
                                    Select Case gtSprUmr(isoIKU + iRicht).sKurs
                                      Case "1", "5"
                                        ptMassInnen(piAnzMi).koord.ay = dxSchnitt1
                                        ' Setting iRicht to 2 makes Next end the loop after the
                                        ' first hit.
                                        iRicht = 2 'aus der Schleife
                                      Case "3", "7"
                                        ptMassInnen(piAnzMi).koord.ax = dxSchnitt0
                                        iRicht = 2
                                      Case Else
                                        ptMassInnen(piAnzMi).koord.ay = dxSchnitt1
                                        ptMassInnen(piAnzMi).koord.ax = dxSchnitt0
                                        iRicht = 2
                                    End Select
                                  End If
                                End If
                              Next iRicht
                            End If
                          End If
                        End If
                      End If

                    End If
                  Case Else
                    ' For other kurs values in mode 5, a straight bar's start is the midpoint of
                    ' the two side starts, with x mirrored.
                    If piAuswahl = 5 AndAlso BSspr(iSPR0).typ(1) = "l" Then
                      ptMassInnen(piAnzMi).koord.ax = iDUR1 * (ptSPR0Ri.ax + ptSPR1Ri.ax) / 2.0F
                      ptMassInnen(piAnzMi).koord.ay = (ptSPR0Ri.ay + ptSPR1Ri.ay) / 2.0F

                    Else
                      ' Otherwise the line through the two side starts is intersected with the
                      ' arc.
                      erfz13.Schnittkreislinie(CDbl(ptSPR0Ri.ax), CDbl(ptSPR0Ri.ay), CDbl(ptSPR1Ri.ax), CDbl(ptSPR1Ri.ay), CDbl(exMin), CDbl(eyMin), CDbl(dxRadius), _
                                               ptSchnitt0.ax, ptSchnitt0.ay, ptSchnitt1.ax, ptSchnitt1.ay, _
                                               1, 0, 0, 0, 0, False)
                      'trennlinie verlaeuft im Punkt ptSPR0/ptSPR1 oder im Bogen
                      If erfz01.AbstandAnachB(ptSPR0Ri.ax, ptSPR0Ri.ay, ptSchnitt0.ax, ptSchnitt0.ay) < erfz01.AbstandAnachB(ptSPR0Ri.ax, ptSPR0Ri.ay, ptSchnitt1.ax, ptSchnitt1.ay) Then
                        ' The intersection nearer to the start of ptSPR0Ri is kept, with x
                        ' mirrored by iDUR1.
                        ptMassInnen(piAnzMi).koord.ax = iDUR1 * ptSchnitt0.ax
                        ptMassInnen(piAnzMi).koord.ay = ptSchnitt0.ay
                      Else
                        ptMassInnen(piAnzMi).koord.ax = iDUR1 * ptSchnitt1.ax
                        ptMassInnen(piAnzMi).koord.ay = ptSchnitt1.ay
                      End If
                    End If
                End Select
                '*********************
                'Bei der Linie rechts ist unten und oben mit dem Bogen vertauscht
                '*********************
                Select Case BSspr(iSPR0).kurs
                  ' The end point is computed the same way from the end coordinates. A search hit
                  ' fills ex or ey, and the midpoint or arc intersection uses the .ex and .ey side
                  ' points.
                  Case "1", "3"
                    If piAuswahl = 5 AndAlso BSspr(iSPR0).typ(1) = "l" Then
                      If (iAnf + iStr - isoIKU) = 2 Then
                        If gtSprUmr(isoIKU + 1).sTyp = "l" Then
                          If gtSprUmr(isoIKU + 2).sTyp = "l" Then
                            For iRicht = 1 To 2
                              'rechte Trennlinie suchen und schneiden
                              ptTrenn1.ax = gtSprUmr(gtSprUmr(isoIKU + iRicht).yVorg + isoIK).ePx
                              ptTrenn1.ay = gtSprUmr(gtSprUmr(isoIKU + iRicht).yVorg + isoIK).ePy
                              ptTrenn1.ex = gtSprUmr(isoIKU + iRicht).ePx
                              ptTrenn1.ey = gtSprUmr(isoIKU + iRicht).ePy
                              If erfz13.Schnittlinielinie(ptTrenn0.ax, ptTrenn0.ay, ptTrenn0.ex, ptTrenn0.ey, ptTrenn1.ax, ptTrenn1.ay, ptTrenn1.ex, ptTrenn1.ey, dxSchnitt0, dxSchnitt1) = 1 Then
                                If erfz01.PunktinStrecke(ptTrenn1.ax, ptTrenn1.ay, ptTrenn1.ex, ptTrenn1.ey, dxSchnitt0, dxSchnitt1) Then
                                  Select Case gtSprUmr(isoIKU + iRicht).sKurs
                                    Case "1", "5"
                                      ptMassInnen(piAnzMi).koord.ey = dxSchnitt1
                                      iRicht = 2 'aus der Schleife
                                    Case "3", "7"
                                      ptMassInnen(piAnzMi).koord.ex = dxSchnitt0
                                      iRicht = 2
                                    Case Else
                                      ptMassInnen(piAnzMi).koord.ey = dxSchnitt1
                                      ptMassInnen(piAnzMi).koord.ex = dxSchnitt0
                                      iRicht = 2
                                  End Select
                                End If
                              End If
                            Next iRicht
                          End If
                        End If
                      End If
                    End If
                  Case Else
                    If piAuswahl = 5 AndAlso BSspr(iSPR0).typ(1) = "l" Then
                      ptMassInnen(piAnzMi).koord.ex = iDUR1 * (ptSPR0Ri.ex + ptSPR1Ri.ex) / 2.0F
                      ptMassInnen(piAnzMi).koord.ey = (ptSPR0Ri.ey + ptSPR1Ri.ey) / 2.0F
                    Else
                      erfz13.Schnittkreislinie(CDbl(ptSPR0Ri.ex), CDbl(ptSPR0Ri.ey), CDbl(ptSPR1Ri.ex), CDbl(ptSPR1Ri.ey), CDbl(exMin), CDbl(eyMin), CDbl(dxRadius), _
                                               ptSchnitt0.ax, ptSchnitt0.ay, ptSchnitt1.ax, ptSchnitt1.ay, _
                                               1, 0, 0, 0, 0, False)
                      ' The arc intersection nearer to the end of ptSPR0Ri becomes the end point.
                      If erfz01.AbstandAnachB(ptSPR0Ri.ex, ptSPR0Ri.ey, ptSchnitt0.ax, ptSchnitt0.ay) < erfz01.AbstandAnachB(ptSPR0Ri.ex, ptSPR0Ri.ey, ptSchnitt1.ax, ptSchnitt1.ay) Then
                        ptMassInnen(piAnzMi).koord.ex = iDUR1 * ptSchnitt0.ax
                        ptMassInnen(piAnzMi).koord.ey = ptSchnitt0.ay
                      Else
                        ptMassInnen(piAnzMi).koord.ex = iDUR1 * ptSchnitt1.ax
                        ptMassInnen(piAnzMi).koord.ey = ptSchnitt1.ay
                      End If
                    End If
                End Select

                If piAuswahl = 5 Then
                  ' Only bars with kurs "S" or "W" are checked for joins to other bars.
                  If InStr("SW", ptMassInnen(piAnzMi).kurs) > 0 Then
                    '* Untersuchung, ob die Sprosse Linktyp=3 ist, dann Trennlinie uebermalen !!!!
                    '* vgl. zprs.bas 1.4.97
                    For iZweiSpr = 1 To 2 ' Wahrscheinlich gibt es zur Zeit nur LinkTyp=3
                      isoVB = 0
                      ' Pass 1 checks the start end and pass 2 the end end. A verbindung magnitude
                      ' above 5000 holds a bar index plus 5000. Example: -5012 gives bar 12.
                      If Math.Abs(BSspr(iSPR0).verbindung(1, iZweiSpr)) > 5000 Then
                        isoVB = Math.Abs(BSspr(iSPR0).verbindung(1, iZweiSpr)) - 5000
                      ElseIf Math.Abs(BSspr(iSPR0).verbindung(2, iZweiSpr)) > 5000 Then
                        isoVB = Math.Abs(BSspr(iSPR0).verbindung(2, iZweiSpr)) - 5000
                      End If
                      If isoVB > 0 Then
                        ' When the joined bar's type is 5 or more, that end is set to the -999999
                        ' marker.
                        If erf614.ALLG_SprossenTyp(isoVB) >= 5 Then 'wenn Sprossenverbindung dann Trennlinie wegmachen
                          If iZweiSpr = 1 Then
                            ptMassInnen(piAnzMi).koord.ax = -999999
                            ptMassInnen(piAnzMi).koord.ay = -999999
                          Else
                            ptMassInnen(piAnzMi).koord.ex = -999999
                            ptMassInnen(piAnzMi).koord.ey = -999999
                          End If
                        End If
                      End If
                    Next iZweiSpr
                  End If
                End If
                '**********************
                If piAuswahl = 5 Then   'Nur 6 u. 7
                  'Masslinien benutzen (sind identisch zu NURMASSLINIE)
                  iTYP = BSsprbenutzer(BSspr(iSPR0).ptrben).daten.typeingabe
                  ' For bars of user types 600 to 623, the code looks for the first other live bar
                  ' with the same &H40 kztyp bit and the same ptrben.
                  If iTYP >= 600 And iTYP <= 623 Then
                    For iSPR1 = 1 To BSz.sprosse
                      If BSspr(iSPR1).kz <> "F" Then
                        If (erfz25.Asc_C(BSspr(iSPR1).kztyp) And &H40) = (erfz25.Asc_C(BSspr(iSPR0).kztyp) And &H40) Then
                          If iSPR1 <> iSPR0 And BSspr(iSPR1).ptrben = BSspr(iSPR0).ptrben Then
                            ' Each bar's centreline is the average of its two sides in seiteLiRe.
                            ' The crossing point of the two centrelines becomes dxSchnitt0 and
                            ' dxSchnitt1.
                            ptSPR0Ri.ax = (BSspr(iSPR0).seiteLiRe(1).ax + BSspr(iSPR0).seiteLiRe(2).ax) / 2
                            ptSPR0Ri.ay = (BSspr(iSPR0).seiteLiRe(1).ay + BSspr(iSPR0).seiteLiRe(2).ay) / 2
                            ptSPR0Ri.ex = (BSspr(iSPR0).seiteLiRe(1).ex + BSspr(iSPR0).seiteLiRe(2).ex) / 2
                            ptSPR0Ri.ey = (BSspr(iSPR0).seiteLiRe(1).ey + BSspr(iSPR0).seiteLiRe(2).ey) / 2
                            ptSPR1Ri.ax = (BSspr(iSPR1).seiteLiRe(1).ax + BSspr(iSPR1).seiteLiRe(2).ax) / 2
                            ptSPR1Ri.ay = (BSspr(iSPR1).seiteLiRe(1).ay + BSspr(iSPR1).seiteLiRe(2).ay) / 2
                            ptSPR1Ri.ex = (BSspr(iSPR1).seiteLiRe(1).ex + BSspr(iSPR1).seiteLiRe(2).ex) / 2
                            ptSPR1Ri.ey = (BSspr(iSPR1).seiteLiRe(1).ey + BSspr(iSPR1).seiteLiRe(2).ey) / 2
                            erfz13.Schnittlinielinie(ptSPR0Ri.ax, ptSPR0Ri.ay, ptSPR0Ri.ex, ptSPR0Ri.ey, ptSPR1Ri.ax, ptSPR1Ri.ay, ptSPR1Ri.ex, ptSPR1Ri.ey, dxSchnitt0, dxSchnitt1)
                            piAnzMi = piAnzMi + 1
                            ReDim Preserve ptMassInnen(piAnzMi)
                            Initialize(ptMassInnen)
                            ' Adds a vertical line through the crossing x, with x mirrored, and a
                            ' horizontal line through the crossing y. Both use ±999999 as their
                            ' open ends.
                            ptMassInnen(piAnzMi).koord.ax = iDUR1 * dxSchnitt0
                            ptMassInnen(piAnzMi).koord.ay = -999999
                            ptMassInnen(piAnzMi).koord.ex = iDUR1 * dxSchnitt0
                            ptMassInnen(piAnzMi).koord.ey = 999999
                            piAnzMi = piAnzMi + 1
                            ReDim Preserve ptMassInnen(piAnzMi)
                            Initialize(ptMassInnen)
                            ptMassInnen(piAnzMi).koord.ax = -999999
                            ptMassInnen(piAnzMi).koord.ay = dxSchnitt1
                            ptMassInnen(piAnzMi).koord.ex = 999999
                            ptMassInnen(piAnzMi).koord.ey = dxSchnitt1
                            ' Only the first partner bar gives crossing lines.
                            Exit For
                          End If
                        End If
                      End If
                    Next iSPR1
                  End If
                End If
                '**********************
              End If
            End If
          End If
        End If
      End If
    Next iSPR0

    Public50.csFehlerzeile = csFehlerzeile

  End Sub

  ''' <summary>
  ''' Lists the sides of frame piSprRnr. Each side runs from a corner to the next corner in the
  ''' BSvssprfeldseite ring, and its kurs is computed by erfz22.Richtung.
  ''' </summary>
  Public Sub SKO_vermassungSprrahmen(ByRef piSprRnr As Short, ByRef piAnzMa As Short, ByRef ptMassAussen As aussenmass())

    Dim i, j, iFptr As Short
    Dim csFehlerzeile As Integer = Public50.csFehlerzeile
    Public50.csFehlerzeile = 6048020
    Dim ptTmp As echtkoord = New echtkoord

    piAnzMa = 0
    ReDim ptMassAussen(1)
    Initialize(ptMassAussen)

    ' A start pointer of 0 leaves the output empty.
    i = BSvssprfeld(piSprRnr).fptr
    If i > 0 Then
      iFptr = i
      Do
        piAnzMa = piAnzMa + 1
        ReDim Preserve ptMassAussen(piAnzMa)
        Initialize(ptMassAussen)
        ' Each element stores only a start point, so the end of a side is the start of the element
        ' after it.
        ptTmp.ax = BSvssprfeldseite(iFptr).ax : ptTmp.ay = BSvssprfeldseite(iFptr).ay
        j = BSvssprfeldseite(iFptr).wptr
        ptTmp.ex = BSvssprfeldseite(j).ax : ptTmp.ey = BSvssprfeldseite(j).ay
        ' kurs is derived from the side's own endpoints before mirroring.
        ' SKO_vermassungGesamt_Drehen then swaps it along with x.
        ptMassAussen(piAnzMa).kurs = erfz22.Richtung(ptTmp.ax, ptTmp.ay, ptTmp.ex, ptTmp.ey)
        ptMassAussen(piAnzMa).koord = ptTmp.Clone
        If (erfz25.Asc_C(CSaftmerk.merkmal5) And &H20) = &H20 Then
          SKO_vermassungGesamt_Drehen(piAnzMa, ptMassAussen)
        End If
        ' The side that closes the ring ends at the first corner.
        iFptr = j
      Loop Until iFptr = i
    End If

    Public50.csFehlerzeile = csFehlerzeile

  End Sub

  ''' <summary>
  ''' Appends the sides of field piSprFeldNr to the caller's list. It does not reset piAnzMa or the
  ''' array, so the caller must set both before the first call.
  ''' </summary>
  Public Sub SKO_vermassungSprfeld(ByRef piSprFeldNr As Short, ByRef piAnzMa As Short, ByRef ptMassAussen As aussenmass())

    Dim i, j, k As Short
    Dim csFehlerzeile As Integer = Public50.csFehlerzeile
    Public50.csFehlerzeile = 6048022

    ' A start pointer of 0 adds nothing and leaves the count as it was.
    k = BSsprfeld(piSprFeldNr).fptr
    If k > 0 Then
      i = k
      Do
        ' Each added side is numbered after the caller's existing entries.
        piAnzMa = piAnzMa + 1
        ReDim Preserve ptMassAussen(piAnzMa)
        Initialize(ptMassAussen)
        ptMassAussen(piAnzMa).kurs = BSsprfeldseite(i).kurs
        ptMassAussen(piAnzMa).koord.ax = BSsprfeldseite(i).ax : ptMassAussen(piAnzMa).koord.ay = BSsprfeldseite(i).ay
        j = BSsprfeldseite(i).wptr
        ' The end point is the start of the next element in the ring. kurs is copied from the
        ' stored side rather than computed.
        ptMassAussen(piAnzMa).koord.ex = BSsprfeldseite(j).ax : ptMassAussen(piAnzMa).koord.ey = BSsprfeldseite(j).ay
        If (erfz25.Asc_C(CSaftmerk.merkmal5) And &H20) = &H20 Then
          SKO_vermassungGesamt_Drehen(piAnzMa, ptMassAussen)
        End If
        ' The walk stops when it reaches the first element again.
        i = j
      Loop Until i = k
    End If

    Public50.csFehlerzeile = csFehlerzeile

  End Sub

#End Region

End Module
