' Reads the special-settings section of a construction data file from a shared line reader
' (Input_C, EOF_C) and copies its keyed values into the global records SSKvorbeleg(1) and
' SSKdichtsys(1). STDK_Speziell opens the service and passes each section name that STDK_HoleDaten
' returns to a nested reader. Each nested reader loops over the same stream until its own closing
' tag, such as "/Bogen", or end of file, so the caller carries on right after that section. Every
' routine saves csFehlerzeile, sets its own value while it runs and restores the saved value on
' exit. Keys that no Case lists are read and ignored at every level.
Imports Telbetra.Construction.Text

Partial Public Module erf110n

  ''' <summary>
  ''' Entry point: prepares the corner-joint data and miAusfBis, opens the service, reads the whole
  ''' stream section by section, then closes the service.
  ''' </summary>
  Sub STDK_Speziell()
    Dim csFehlerzeileAlt As Integer = csFehlerzeile
    csFehlerzeile = 6023191

    Dim lPos As String = String.Empty
    Dim lEinZBase As Integer
    Dim sText As String = String.Empty
    Dim sZeile As String = String.Empty
    Dim iServiceNr As Short
    Dim iFehlCode As Short
    Dim sType As String = String.Empty

    If SSKz.iEckVb < 13 Then
      STDK_Eckverb_Init()
    End If
    miAusfBis(2) = 1
    miAusfBis(3) = 3
    miAusfBis(4) = 1
    miAusfBis(5) = 1
    miAusfBis(6) = 1
    Dim sPara(1) As String
    Telbetra.Construction.Utility.Initialize(sPara, String.Empty)
    ' The material chooses the second argument to STDK_Service_Open: 1 for AluPlus, 3 otherwise.
    If CSaftmerk.material.IsAluPlus Then
      lEinZBase = 1
    Else
      lEinZBase = 3
    End If
    STDK_Service_Open(1, lEinZBase, String.Empty, iServiceNr, sPara, sType, iFehlCode, 0, "", "")
    ' A nonzero error code is logged and nothing is read; STDK_Service_Close is then skipped, but
    ' csFehlerzeile is still restored below.
    If iFehlCode Then
      ALLG_FEHL_aufnehmen(2, 7009, 12, String.Empty, iFehlCode, False)
    Else
      '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
      'Dateischluß (Vorwort und Basisdaten) einlesen
      '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
      Do Until EOF_C()
        sZeile = Input_C()
        STDK_HoleDaten(sZeile, lPos, sText)
        Select Case lPos
          Case "Vorbelegung"
            STDK_Speziell_Vorbelegung()
          Case "Dichtsystem"
            STDK_Speziell_Dichtsystem()
          Case "StandardtexteEckVb"
            STDK_Speziell_StandardtexteEckVb()
          Case "StandardtexteEckVbGll"
            STDK_Speziell_StandardtexteEckVbGD()

          ' Vorbelegung's "Sonstiges" branch also sets this flag for AluPlus, so whichever of the
          ' two appears later in the file decides the final value.
          Case "UfProfilAuswSerie"
            SSKvorbeleg(1).bUfUeberProfil = (sText = "1")

        End Select
      Loop
      '~~~~~~~~~~~~~~~~~~~~~~~~~
      'Dateischluß übergeben
      '~~~~~~~~~~~~~~~~~~~~~~~~~
      STDK_Service_Close(sType)
    End If
    csFehlerzeile = csFehlerzeileAlt

  End Sub

  ''' <summary>
  ''' Reads the sealing-system section; glass, frame and wing lines all go to one handler, and each
  ''' gets a running index that encodes its grid cell.
  ''' </summary>
  Sub STDK_Speziell_Dichtsystem()

    Dim csFehlerzeileAlt As Integer = csFehlerzeile
    csFehlerzeile = 6023192

    Dim lPos As String = String.Empty
    Dim lEinZBase As Short
    Dim lEinZGlasL As Short
    Dim lEinZRahm As Short
    Dim lEinZFlueg As Short
    Dim sZeile As String = String.Empty
    Dim sText As String = String.Empty

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    'Dateischluß (Vorwort und Basisdaten) einlesen
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    If CSaftmerk.material.IsAluPlus Then
      lEinZBase = 22
    Else
      lEinZBase = 14
    End If

    Do Until EOF_C()
      sZeile = Input_C()
      STDK_HoleDaten(sZeile, lPos, sText)
      Select Case lPos
        Case "Allg"
          STDK_Speziell_Dichtsystem_Allg()
        Case "Glaszeile"
          ' Glass lines count from 1 (row 1 column 1, row 1 column 2, row 2 column 1 …), and frame
          ' lines count from 13, so the first frame line lands in row 7, column 1.
          lEinZGlasL += 1
          STDK_Speziell_Dichtsystem_Glaszeile(lEinZGlasL)
        Case "Rahmenzeile"
          lEinZRahm += 1
          STDK_Speziell_Dichtsystem_Glaszeile(12 + lEinZRahm)
        Case "Fluegelzeile"
          lEinZFlueg += 1
          STDK_Speziell_Dichtsystem_Glaszeile(lEinZBase + lEinZFlueg)
        Case "/Dichtsystem"
          Exit Do
      End Select
    Loop

    csFehlerzeile = csFehlerzeileAlt

  End Sub

  ''' <summary>
  ''' Reads the general block of the sealing system into SSKdichtsys(1) until "/Allg".
  ''' </summary>
  Sub STDK_Speziell_Dichtsystem_Allg()

    Dim csFehlerzeileAlt As Integer = csFehlerzeile
    csFehlerzeile = 6023194

    Dim lPos As String = String.Empty
    Dim sZeile As String = String.Empty
    Dim sText As String = String.Empty

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    'Hauptschleife (Subdateien-Abbruchbedingung)
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Do Until EOF_C()
      sZeile = Input_C()
      STDK_HoleDaten(sZeile, lPos, sText)
      Select Case lPos
        Case "Aktiv"
          If sText = "0" AndAlso (xiProgramm = 1 And (Asc_C(CSaftmerk.gstatus) And &H1) = 0) Then
            '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
            'Dichtsystem kann nur online kalkuliert werden, nicht jedoch während der Angebotserstellung
            '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
          End If
        Case "Kbez"
          SSKdichtsys(1).sKbez = sText
        Case "Bez"
          SSKdichtsys(1).sBez = sText
        Case "Online"
          SSKdichtsys(1).sOnline = sText
        Case "/Allg"
          Exit Do
      End Select
    Loop

    csFehlerzeile = csFehlerzeileAlt

  End Sub

  ''' <summary>
  ''' Maps the running index piZ to a row and column of yFormelNr and yLieferForm, then fills that
  ''' cell from the keys of one row block.
  ''' </summary>
  Sub STDK_Speziell_Dichtsystem_Glaszeile(piZ As Integer)

    Dim csFehlerzeileAlt As Integer = csFehlerzeile
    csFehlerzeile = 6023196

    Dim lPos2 As String = String.Empty
    Dim sZeile As String = String.Empty
    Dim sText2 As String = String.Empty
    Dim iFormNr As Short
    Dim iColNr As Short
    Dim iZeile As Short

    ' Odd indices go to column 1 and even ones to column 2. Integer division then pairs them into
    ' rows: piZ 13 gives column 1, row (13+1)\2 = 7, and piZ 14 gives column 2, row 7.
    If piZ Mod 2 = 1 Then
      iColNr = 1
    Else
      iColNr = 2
    End If
    iZeile = CShort((piZ + 1) \ 2)

    Do Until EOF_C()
      sZeile = Input_C()
      STDK_HoleDaten(sZeile, lPos2, sText2)
      Select Case lPos2
        Case "FormelNr"
          ' FormelNr and EckVb both write the same yFormelNr cell, so the later key in the block
          ' wins.
          SSKdichtsys(1).yFormelNr(iZeile, iColNr) = CByte(Val(sText2))
        Case "EckVb"
          ' The code is compared in upper case; any unlisted code falls back to formula 1.
          Select Case Strings.UCase(sText2)
            Case "GE" : iFormNr = 1
            Case "UM" : iFormNr = 2
            Case "SW" : iFormNr = 3
            Case "SS" : iFormNr = 4
            Case "SZ" : iFormNr = 5
            Case Else : iFormNr = 1
          End Select
          SSKdichtsys(1).yFormelNr(iZeile, iColNr) = CByte(iFormNr)
        Case "Lieferform"
          SSKdichtsys(1).yLieferForm(iZeile, iColNr) = CByte(Val(sText2))
        ' All three closing tags are accepted because glass, frame and wing rows share this
        ' handler.
        Case "/Glaszeile", "/Rahmenzeile", "/Fluegelzeile"
          Exit Do
      End Select
    Loop

    csFehlerzeile = csFehlerzeileAlt

  End Sub

  ''' <summary>
  ''' Counts corner-joint text rows and hands each stored row its 1-based slot number.
  ''' </summary>
  Sub STDK_Speziell_StandardtexteEckVb()

    Dim csFehlerzeileAlt As Integer = csFehlerzeile
    csFehlerzeile = 6023198

    Dim lPos As String = String.Empty
    Dim iAnzEckVb As Short
    Dim iAnzLoops As Short
    Dim sZeile As String = String.Empty
    Dim sText As String = String.Empty

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    'Hauptschleife (Subdateien-Abbruchbedingung)
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Do Until EOF_C()
      sZeile = Input_C()
      STDK_HoleDaten(sZeile, lPos, sText)
      Select Case lPos
        Case "EckVbzeile"
          iAnzLoops += 1
          ' Only the first 24 rows are stored. For a 25th or later row, its inner keys reach this
          ' loop, match no case and are skipped until the section's closing tag.
          If iAnzLoops < 25 Then
            iAnzEckVb += 1
            STDK_Speziell_StandardtexteEckVb_EckVbzeile(iAnzEckVb)
          End If
        Case "/StandardtexteEckVb"
          Exit Do
      End Select
    Loop

    csFehlerzeile = csFehlerzeileAlt

  End Sub

  Sub STDK_Speziell_StandardtexteEckVb_EckVbzeile(ByRef piZ As Short)

    Dim csFehlerzeileAlt As Integer = csFehlerzeile
    csFehlerzeile = 6023200

    Dim lPos As String = String.Empty
    Dim sZeile As String = String.Empty
    Dim sText As String = String.Empty

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    'Hauptschleife (Subdateien-Abbruchbedingung)
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Do Until EOF_C()
      sZeile = Input_C()
      STDK_HoleDaten(sZeile, lPos, sText)
      Select Case lPos
        Case "Kbez"
          ' The short code is stored in upper case, and the description as given.
          SSKvorbeleg(1).sEckvb(piZ) = StringTools.UCase(sText)
        Case "Bez"
          SSKvorbeleg(1).sBezEckVb(piZ) = sText
        Case "RedGlaseinstand"
          SSKvorbeleg(1).yEckVbRedGlas(piZ) = CByte(Val(sText))
        Case "/EckVbzeile"
          Exit Do
      End Select
    Loop

    csFehlerzeile = csFehlerzeileAlt

  End Sub

  ''' <summary>
  ''' Reads the glass-bead corner-joint texts, keeping a separate slot counter per type.
  ''' </summary>
  Sub STDK_Speziell_StandardtexteEckVbGD()

    Dim csFehlerzeileAlt As Integer = csFehlerzeile
    csFehlerzeile = 6023201

    Dim lPos As String = String.Empty
    ' Counters for types 0 and 1 live for the whole section, so each row lands in the next free
    ' slot of its type.
    Dim iAnzGD(1) As Short
    Dim sZeile As String = String.Empty
    Dim sText As String = String.Empty

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    'Hauptschleife (Subdateien-Abbruchbedingung)
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Do Until EOF_C()
      sZeile = Input_C()
      STDK_HoleDaten(sZeile, lPos, sText)
      Select Case lPos
        Case "EckVbzeile"
          STDK_Speziell_StandardtexteEckVbGD_EckVbzeile(iAnzGD)
        Case "/StandardtexteEckVbGll"
          Exit Do
      End Select
    Loop

    csFehlerzeile = csFehlerzeileAlt

  End Sub

  ''' <summary>
  ''' Arrays are reference types, so although piAnz is passed ByVal, the increments below change the
  ''' caller's iAnzGD.
  ''' </summary>
  Sub STDK_Speziell_StandardtexteEckVbGD_EckVbzeile(ByVal piAnz() As Short)

    Dim csFehlerzeileAlt As Integer = csFehlerzeile
    csFehlerzeile = 6023202

    Dim lPos As String = String.Empty
    Dim iTyp As Short
    Dim sZeile As String = String.Empty
    Dim sText As String = String.Empty

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    'Hauptschleife (Subdateien-Abbruchbedingung)
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Do Until EOF_C()
      sZeile = Input_C()
      STDK_HoleDaten(sZeile, lPos, sText)
      Select Case lPos
        ' Typ picks the counter and moves it on by one; Kbez and Bez that follow use the new slot.
        ' For example, two rows of Typ 1 fill slots 1 and 2 of type 1.
        Case "Typ"
          iTyp = CShort(Val(sText))
          piAnz(iTyp) += 1
        Case "Kbez"
          ' Only slots 1 to 5 are filled; a sixth row of one type is counted but its texts are
          ' dropped. If Kbez comes before Typ, iTyp is still 0 from its fresh declaration, so type
          ' 0's current slot is used.
          If piAnz(iTyp) < 6 Then
            SSKvorbeleg(1).sEckvbGD(iTyp, piAnz(iTyp)) = Strings.UCase(sText)
          End If
        Case "Bez"
          If piAnz(iTyp) < 6 Then
            SSKvorbeleg(1).sBezEckVbGD(iTyp, piAnz(iTyp)) = sText
          End If
        Case "/EckVbzeile"
          Exit Do
      End Select
    Loop

    csFehlerzeile = csFehlerzeileAlt

  End Sub

  ''' <summary>
  ''' Passes each default-value subsection to its reader until "/Vorbelegung".
  ''' </summary>
  Sub STDK_Speziell_Vorbelegung()

    Dim csFehlerzeileAlt As Integer = csFehlerzeile
    csFehlerzeile = 6023203

    Dim lPos As String = String.Empty
    Dim sZeile As String = String.Empty
    Dim sText As String = String.Empty

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    'Hauptschleife (Subdateien-Abbruchbedingung)
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Do Until EOF_C()
      sZeile = Input_C()
      STDK_HoleDaten(sZeile, lPos, sText)
      Select Case lPos
        Case "Anschluesse"
          STDK_Speziell_Vorbelegung_Anschluesse()
        ' Both subsection names are read by the same handler.
        Case "Verstaerken", "Statik"
          STDK_Speziell_Vorbelegung_Verstaerken()
        Case "Bogen"
          STDK_Speziell_Vorbelegung_Bogen()
        Case "Sonstiges"
          ' For AluPlus the flag is forced to True before the rest of the subsection is read.
          If CSaftmerk.material.IsAluPlus Then
            SSKvorbeleg(1).bUfUeberProfil = True
          End If
          STDK_Speziell_Vorbelegung_Sonstiges()

        Case "/Vorbelegung"
          Exit Do
      End Select
    Loop

    csFehlerzeile = csFehlerzeileAlt

  End Sub

  ''' <summary>
  ''' Turns connection codes into corner-joint pointers held in fixed slots of yEckPtr (1 BockW, 2
  ''' BockS, 3 KoppProfil, 4 Einleger, 5 Aufdopplung, 6 BogenGerade, 7 StossBogen, 8
  ''' AufdoppZwischen, 9 AufdoppGeteilt, 10 EinlegerGeteilt).
  ''' </summary>
  Sub STDK_Speziell_Vorbelegung_Anschluesse()

    Dim csFehlerzeileAlt As Integer = csFehlerzeile
    csFehlerzeile = 6023204

    Dim lPos As String = String.Empty
    Dim sZeile As String = String.Empty
    Dim sText As String = String.Empty
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    'Hauptschleife (Subdateien-Abbruchbedingung)
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Do Until EOF_C()
      sZeile = Input_C()
      STDK_HoleDaten(sZeile, lPos, sText)
      Select Case lPos
        ' The code gets "/--" appended and is resolved by STDK_Eckverb. CByte narrows the result
        ' and throws OverflowException outside 0 to 255.
        Case "BockW" : SSKvorbeleg(1).yEckPtr(1) = CByte(STDK_Eckverb(False, sText & "/--"))
        Case "BockS" : SSKvorbeleg(1).yEckPtr(2) = CByte(STDK_Eckverb(False, sText & "/--"))
        Case "KoppProfil"
          ' Only KoppProfil, BogenGerade and StossBogen map an empty value straight to 0; the
          ' other keys call STDK_Eckverb even when the text is empty.
          If sText = String.Empty Then
            SSKvorbeleg(1).yEckPtr(3) = 0
          Else
            SSKvorbeleg(1).yEckPtr(3) = CByte(STDK_Eckverb(False, sText & "/--"))
          End If
        Case "Einleger" : SSKvorbeleg(1).yEckPtr(4) = CByte(STDK_Eckverb(False, sText & "/--"))
        Case "EinlegerGeteilt" : SSKvorbeleg(1).yEckPtr(10) = CByte(STDK_Eckverb(False, sText & "/--"))
        Case "Aufdopplung" : SSKvorbeleg(1).yEckPtr(5) = CByte(STDK_Eckverb(False, sText & "/--"))

        Case "BogenGerade"
          If sText = String.Empty Then
            SSKvorbeleg(1).yEckPtr(6) = 0
          Else
            ' For arc joints the same code is put on both sides, giving "X/X" in place of "X/--".
            SSKvorbeleg(1).yEckPtr(6) = CByte(STDK_Eckverb(False, sText & "/" & sText))
          End If
        Case "StossBogen"
          If sText = String.Empty Then
            SSKvorbeleg(1).yEckPtr(7) = 0
          Else
            SSKvorbeleg(1).yEckPtr(7) = CByte(STDK_Eckverb(False, sText & "/" & sText))
          End If
        Case "AufdoppZwischen" : SSKvorbeleg(1).yEckPtr(8) = CByte(STDK_Eckverb(False, sText & "/--"))
        Case "AufdoppGeteilt" : SSKvorbeleg(1).yEckPtr(9) = CByte(STDK_Eckverb(False, sText & "/--"))

        Case "Glasleiste90"
          ' The raw code is always stored. The formula index is set only for the five codes
          ' listed, matched exactly as written, with "ST" here where the glass-row mapping uses
          ' "UM". Any other text leaves iKzGllFormel(0) as it was.
          SSKvorbeleg(1).sEckvbGll(0) = sText
          Select Case sText
            Case "GE" : SSKvorbeleg(1).iKzGllFormel(0) = 1
            Case "ST" : SSKvorbeleg(1).iKzGllFormel(0) = 2
            Case "SW" : SSKvorbeleg(1).iKzGllFormel(0) = 3
            Case "SS" : SSKvorbeleg(1).iKzGllFormel(0) = 4
            Case "SZ" : SSKvorbeleg(1).iKzGllFormel(0) = 5
          End Select
        Case "GlasleisteUngleich90"
          SSKvorbeleg(1).sEckvbGll(1) = sText
          Select Case sText
            Case "GE" : SSKvorbeleg(1).iKzGllFormel(1) = 1
            Case "ST" : SSKvorbeleg(1).iKzGllFormel(1) = 2
            Case "SW" : SSKvorbeleg(1).iKzGllFormel(1) = 3
            Case "SS" : SSKvorbeleg(1).iKzGllFormel(1) = 4
            Case "SZ" : SSKvorbeleg(1).iKzGllFormel(1) = 5
          End Select
        Case "/Anschluesse"
          Exit Do
      End Select
    Loop

    csFehlerzeile = csFehlerzeileAlt

  End Sub

  ''' <summary>
  ''' Reads the arc settings into SSKvorbeleg(1) until "/Bogen".
  ''' </summary>
  Sub STDK_Speziell_Vorbelegung_Bogen()

    Dim csFehlerzeileAlt As Integer = csFehlerzeile
    csFehlerzeile = 6023206

    Dim lPos As String = String.Empty
    Dim sZeile As String = String.Empty
    Dim sText As String = String.Empty

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    'Hauptschleife (Subdateien-Abbruchbedingung)
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Do Until EOF_C()
      sZeile = Input_C()
      STDK_HoleDaten(sZeile, lPos, sText)
      Select Case lPos
        Case "BogenAlsU" : SSKvorbeleg(1).bBogenAlsU = (sText = "1")
        ' Val reads only a leading number with a period as decimal sign, so text that is not
        ' numeric yields 0.
        Case "Toleranzwinkel" : SSKvorbeleg(1).eToleranzWinkel = CSng(Val(sText))
        Case "ZugabeGebogen" : SSKvorbeleg(1).eZugabeBiegeteilBogen = CSng(Val(sText))
        Case "ZugabeGerade" : SSKvorbeleg(1).eZugabeBiegeteilGerade = CSng(Val(sText))

        Case "/Bogen"
          Exit Do
      End Select
    Loop

    csFehlerzeile = csFehlerzeileAlt

  End Sub

End Module
