' Reads fixed-size records out of a byte transfer buffer, converts them and appends them to
' 1-based arrays. It also removes selected entries from one of those arrays. Each reader takes the
' record count from the data header, the record length from the variable header and the start
' offset from the buffer header. It advances that offset past each record, so a following reader
' continues where this one stopped. Three readers append to module-level arrays counted in BSz and
' one appends to an array passed by the caller; KIDP_AufbauNrLoeschen filters the array filled by
' KDIP_fuelleAufbauNr. Each routine swaps csFehlerzeile for its own value and puts the caller's
' value back on normal exit.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Text

Partial Public Module Erf102

    '**************************************************************************************************
    '*Sub: KDIP_FuelleOhneAV()                                                                       '
    '*                                                                                               '
    '*Beschreibung: Allgemeine Funktion zum Standardfüllen und -prüfen von MDT-Puffer von Datei        '
    '*              "Auftragsart"                                                                     '
    '*                                                                                               '
    '*Parameter: piAnz      = Zeiger auf Gesamt(-alt + -neu)-Artikelanzahl (predef. = 0)             '
    '*           BS0ohneAV = Zeiger auf Gesamt(-alt + -neu)-Speicher (predef. = 0)                   '
    '*           pyPuffer  = MDT-Übergabepuffer                                                      '
    '*           ptDkopf   = MDT-Datenheader                                                         '
    '*           ptVkopf   = MDT-Variablenheader                                                     '
    '*           ptPkopf   = MDT-Pufferheader                                                        '
    '*                                                                                               '
    '*Return: ohne                                                                                   '
    '*                                                                                               '
    '**************************************************************************************************


    Public Sub KDIP_FuelleOhneAV(ByRef piAnz As Short, ByRef BS0ohneAV() As TohneAV, ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)

        Dim ix As Short
        Dim lgtyp As Integer
        Dim UMsave() As UMTohneAV
        Dim MDTBereich() As Byte


        Dim iAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017118
        ReDim UMsave(0)
        Initialize(UMsave)
        ' A throwaway record is built only to learn its serialized size, which sizes the scratch
        ' byte array in each pass.
        lgtyp = UMsave(0).SizeOf


        ' ptDkopf.anzahl records are read; with a count of zero or less the loop body never runs
        ' and only csFehlerzeile is touched.
        For ix = 1 To ptDkopf.anzahl

            ReDim UMsave(0)
            Initialize(UMsave)

            ' ReDim with upper bound lgtyp yields lgtyp + 1 bytes. The copy below takes
            ' ptVkopf.lgtyp bytes, so that header length must fit both this array and pyPuffer
            ' from the current offset, or BlockCopy throws.
            ReDim MDTBereich(lgtyp)

            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, MDTBereich, 0, ptVkopf.lgtyp)

            UMsave(0).Deserialize(MDTBereich)

            ' piAnz is incremented before the array grows, so entries sit at 1..piAnz and slot 0
            ' stays unused; a caller passing piAnz = 2 gets the new records at 3, 4 and so on.
            piAnz += 1S

            ReDim Preserve BS0ohneAV(piAnz)
            Initialize(BS0ohneAV)

            BS0ohneAV(piAnz).iArt = ALLG_ByteInInteger(1, UMsave(0).iArt.y)
            BS0ohneAV(piAnz).iId = ALLG_ByteInInteger(1, UMsave(0).iId.y)
            BS0ohneAV(piAnz).iWas = ALLG_ByteInInteger(1, UMsave(0).iWas.y)

            ' Advances the caller's read offset by the header's record length; with zeiger = 100,
            ' lgtyp = 12 and anzahl = 3, records are read at 100, 112 and 124 and zeiger is left
            ' at 136 for the next reader.
            ptPkopf.zeiger += ptVkopf.lgtyp

        Next ix

        csFehlerzeile = iAlteFehlerzeile

    End Sub

    ''' <summary>
    ''' Same reading scheme as above, appending each record to the module-level BSgllupd array with
    ''' BSz.iGllseiteupd as its 1-based count.
    ''' </summary>
    Public Sub KDIP_FuelleEckVbGll(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)

        Dim x As Short
        Dim lgtyp As Integer
        Dim UMsave() As UMgllseiteupd
        Dim MDTBereich() As Byte

        Dim iAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017120
        ReDim UMsave(0)
        Initialize(UMsave)
        lgtyp = UMsave(0).SizeOf

        For x = 1S To ptDkopf.anzahl

            ReDim UMsave(0)
            Initialize(UMsave)

            ReDim MDTBereich(lgtyp)

            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, MDTBereich, 0, ptVkopf.lgtyp)

            UMsave(0).Deserialize(MDTBereich)

            BSz.iGllseiteupd += 1S

            ReDim Preserve BSgllupd(BSz.iGllseiteupd)
            Initialize(BSgllupd)

            ' Single-byte fields become one-character strings via Chr.
            BSgllupd(BSz.iGllseiteupd).sEbene = Chr(UMsave(0).sEbene)
            BSgllupd(BSz.iGllseiteupd).sRang = Chr(UMsave(0).sRang)
            ' bVerbund is set only when the decoded value is exactly 1; any other value leaves
            ' whatever Initialize gave the new entry.
            If ALLG_ByteInInteger(1, UMsave(0).bVerbund.y) = 1 Then BSgllupd(BSz.iGllseiteupd).bVerbund = True
            BSgllupd(BSz.iGllseiteupd).iLfdGlasNr = ALLG_ByteInInteger(1, UMsave(0).iLfdGlasNr.y)
            BSgllupd(BSz.iGllseiteupd).iIdxGll = ALLG_ByteInInteger(1, UMsave(0).iIdxGll.y)
            BSgllupd(BSz.iGllseiteupd).iKurs = ALLG_ByteInInteger(1, UMsave(0).iKurs.y)
            BSgllupd(BSz.iGllseiteupd).iLage = ALLG_ByteInInteger(1, UMsave(0).iLage.y)
            BSgllupd(BSz.iGllseiteupd).iEckVb = ALLG_ByteInInteger(1, UMsave(0).iEckVb.y)

            ptPkopf.zeiger += ptVkopf.lgtyp

        Next x

        csFehlerzeile = iAlteFehlerzeile

    End Sub

    ''' <summary>
    ''' Appends records to BSvstprof, counted by BSz.iVstProf, using the same buffer scheme.
    ''' </summary>
    Public Sub KDIP_fuelleAufbauNr(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)

        Dim x, y As Short
        Dim UMsave() As UMverstaerkungProfil
        Dim MDTBereich() As Byte
        Dim lgtyp As Integer

        Dim iAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017122
        ReDim UMsave(0)
        Initialize(UMsave)
        lgtyp = UMsave(0).SizeOf

        For x = 1S To ptDkopf.anzahl

            ReDim UMsave(0)
            Initialize(UMsave)

            ReDim MDTBereich(lgtyp)

            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, MDTBereich, 0, ptVkopf.lgtyp)

            UMsave(0).Deserialize(MDTBereich)

            BSz.iVstProf += 1S

            ReDim Preserve BSvstprof(BSz.iVstProf)
            Initialize(BSvstprof)

            BSvstprof(BSz.iVstProf).iWas = ALLG_ByteInInteger(1, UMsave(0).iWas.y)

            ' Each record carries eight ids, at indices 0 to 7, converted one by one.
            For y = 0S To 7S
                BSvstprof(BSz.iVstProf).iId(y) = ALLG_ByteInInteger(1, UMsave(0).iId(y).y)
            Next y
            BSvstprof(BSz.iVstProf).iAufbauNr = ALLG_ByteInInteger(1, UMsave(0).iAufbauNr.y)

            BSvstprof(BSz.iVstProf).sWebVon = Chr(UMsave(0).sWebVon)
            BSvstprof(BSz.iVstProf).sWebBis = Chr(UMsave(0).sWebBis)
            BSvstprof(BSz.iVstProf).sSebVon = Chr(UMsave(0).sSebVon)
            BSvstprof(BSz.iVstProf).sSebBis = Chr(UMsave(0).sSebBis)

            ptPkopf.zeiger += ptVkopf.lgtyp

        Next x

        csFehlerzeile = iAlteFehlerzeile

    End Sub

    ''' <summary>
    ''' Removes from BSvstprof every entry whose iWas is 2, 4, 8, 10, 11 or 12, keeping the rest in
    ''' their original order.
    ''' </summary>
    Public Sub KIDP_AufbauNrLoeschen()

        Dim x, z As Short
        Dim lBackupVst() As Boolean

        Dim iAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017124
        ' Flags are indexed 1..iVstProf like the entries; index 0 is unused.
        ReDim lBackupVst(BSz.iVstProf)

        For x = 1S To BSz.iVstProf
            ' The listed cases have empty bodies, so a match drops out of the Select and reaches
            ' the flag assignment, while Case Else skips it.
            Select Case BSvstprof(x).iWas
                Case 2
                Case 4
                Case 8
                Case 10
                Case 11
                Case 12
                Case Else
                    Continue For
            End Select
            lBackupVst(x) = True
        Next x

        ' Compacts in place: z never exceeds x, so an entry is only copied onto a slot already
        ' read. With iWas values 2, 5, 8, 7 at positions 1 to 4, positions 1 and 3 are dropped, 5
        ' and 7 move to 1 and 2, and the count becomes 2.
        z = 0S
        For x = 1S To BSz.iVstProf
            If lBackupVst(x) = True Then Continue For

            z += 1S
            BSvstprof(z) = BSvstprof(x).Clone
        Next x
        ' The array keeps its length; entries past the new count stay in place but fall outside
        ' the counted range.
        BSz.iVstProf = z

        csFehlerzeile = iAlteFehlerzeile

    End Sub

    ''' <summary>
    ''' Appends records to BSsprteinl, counted by BSz.iSprTeinl, with the same buffer scheme.
    ''' </summary>
    Public Sub KDIP_fuelleSprTeiltEinl(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)

        Dim x, y As Short
        Dim lgtyp As Integer
        Dim UMsave() As UMsprosseTeiltEinleger
        Dim MDTBereich() As Byte

        Dim iAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017126
        ReDim UMsave(0)
        Initialize(UMsave)
        lgtyp = UMsave(0).SizeOf

        For x = 1S To ptDkopf.anzahl

            ReDim UMsave(0)
            Initialize(UMsave)

            ReDim MDTBereich(lgtyp)

            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, MDTBereich, 0, ptVkopf.lgtyp)

            UMsave(0).Deserialize(MDTBereich)


            BSz.iSprTeinl += 1S

            ReDim Preserve BSsprteinl(BSz.iSprTeinl)
            Initialize(BSsprteinl)

            For y = 0S To 7S
                BSsprteinl(BSz.iSprTeinl).iId(y) = ALLG_ByteInInteger(1, UMsave(0).iId(y).y)
            Next y

            BSsprteinl(BSz.iSprTeinl).iAnzDurch = ALLG_ByteInInteger(1, UMsave(0).iAnzDurch.y)
            ' Every entry read from the buffer is marked as occupied.
            BSsprteinl(BSz.iSprTeinl).bBelegt = True

            ptPkopf.zeiger += ptVkopf.lgtyp

        Next x

        csFehlerzeile = iAlteFehlerzeile

    End Sub

End Module
