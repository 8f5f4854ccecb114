' Unpacks fixed-length records from a byte transfer buffer into module-level arrays: additional
' profiles, glass updates, and the Rolladen data (one general record, then top and bottom
' connection records). Each routine saves Public50.csFehlerzeile, sets its own code and restores
' the old value at the end. It reads records from offset ptPkopf.zeiger, deserializes each into a
' UM…X structure, maps the fields into the BS arrays and moves ptPkopf.zeiger forward by
' ptVkopf.lgtyp, so consecutive calls read consecutive blocks. KDIPX_fuelleRolladenAllgemein sets
' CSaftmerk.iPtrRolladensystem and BSrollallg(1).iRolladenKz, and the connection routines test
' both, so it has to run before them.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text
Partial Public Module Erf102X

#Region "Modulvariablen"
#End Region

#Region "Funktionen"

    '***************************************************************************
    '*  Funktion        : KDIPX_fuelleFzprof ( RÜCKGABECODE )
    '*
    '*  Kurzbeschreibung: Füllen der Extern Felder für Zusatzprofile; entsprichen UMA
    '*
    '*  Beschreibung    : Übergabe von Satz zwischen PufferArray und SR-Feldern
    '*
    '*  Parameterliste  : piDurchlauf       -->    Mehrfachaufruf ?   
    '*                    pyPuffer          -->    Übergabepuffer (BYTE-Array) 
    '*                    ptDkopf           -->    Übergabedatenkopf 
    '*                    ptVkopf           -->    Variablenkopf 
    '*                    ptPkopf           -->    Pufferkopf 
    '*
    '*
    '*
    '*****************************************************************************
    Public Sub KDIPX_fuelleFzprof(ByRef piDurchlauf As Short, ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader, ByRef BS0fzfzprof As Short, ByRef BS0fzprof() As Tflgzusatzprofil)

        ' lfd_ds only counts records, and lgtyp holds the in-memory size of one structure, which
        ' is used to size the scratch buffer.
        Dim lfd_ds As Short, lgtyp As Integer
        Dim csFehlerzeileAlt As Integer
        Dim sProfNrDIN As String
        Dim ptflgzusatzprofil() As UMflgzusatzprofilX

        Dim bSTD As Boolean

        ' The previous marker is kept so that nested callers find their own value again after this
        ' routine returns.
        csFehlerzeileAlt = Public50.csFehlerzeile

        Public50.csFehlerzeile = 6033024
        sProfNrDIN = String.Empty

        ' A one-element array is initialized here only so that SizeOf can be read before the loop.
        ReDim ptflgzusatzprofil(0)
        Call Utility.Initialize(ptflgzusatzprofil)

        bSTD = False
        ' bSTD chooses the lookup path for every record: it is True only for wood or wood-aluminum
        ' material on pass 1, and then STDH_zusatzprofil is used instead of
        ' STDK_AuswahlZusatzprofil.
        If CSaftmerk.material.IsWoodOrWoodAluminum And piDurchlauf = 1 Then
            bSTD = True
        End If

        lgtyp = ptflgzusatzprofil(0).SizeOf

        ' The loop runs ptDkopf.anzahl times, so a count of zero reads nothing and leaves
        ' ptPkopf.zeiger unchanged.
        For lfd_ds = 1 To ptDkopf.anzahl

            ' Each record is deserialized into a freshly initialized structure, so values from the
            ' previous record are not reused.
            ReDim ptflgzusatzprofil(0)
            Call Utility.Initialize(ptflgzusatzprofil)
            ' New Byte(lgtyp) has lgtyp + 1 elements because VB gives the upper bound. BlockCopy
            ' then copies ptVkopf.lgtyp bytes into it, so the record length in the buffer must not
            ' exceed that size, and offset plus length must stay inside pyPuffer.
            Dim temp_Satz As Byte() = New Byte(lgtyp) {}

            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, temp_Satz, 0, ptVkopf.lgtyp)
            ptflgzusatzprofil(0).Deserialize(temp_Satz)

            ' BS0fzfzprof is both the count and the index of the newest element, so the array is
            ' filled from index 1. Example: a count of 2 becomes 3, the array is grown to bounds
            ' 0..3 and this record goes to index 3. The caller's count is updated ByRef.
            BS0fzfzprof = BS0fzfzprof + 1
            ReDim Preserve BS0fzprof(BS0fzfzprof)
            Call Utility.Initialize(BS0fzprof)

            ' These single-byte fields are turned into one-character strings.
            BS0fzprof(BS0fzfzprof).ebene = StringTools.Chr(ptflgzusatzprofil(0).ebene)
            BS0fzprof(BS0fzfzprof).rang = StringTools.Chr(ptflgzusatzprofil(0).rang)
            BS0fzprof(BS0fzfzprof).sKz = StringTools.Chr(ptflgzusatzprofil(0).sKz)

            ' The stored formula is formel followed directly by sFormelErw, both converted from
            ' the OEM code page. sProfNrDIN is only a scratch variable here.
            sProfNrDIN = StringTools.OemToWideChar(ptflgzusatzprofil(0).formel.y)
            BS0fzprof(BS0fzfzprof).sFormel = sProfNrDIN

            sProfNrDIN = StringTools.OemToWideChar(ptflgzusatzprofil(0).sFormelErw.y)
            BS0fzprof(BS0fzfzprof).sFormel &= sProfNrDIN

            ' From here sProfNrDIN holds the profile number. It is used only as a lookup key below
            ' and is not stored in the record.
            sProfNrDIN = StringTools.OemToWideChar(ptflgzusatzprofil(0).profnr.y)
            BS0fzprof(BS0fzfzprof).sProfArt = StringTools.Chr(ptflgzusatzprofil(0).profart)

            If bSTD Then
                ' On the STD path the profile number is passed untrimmed, and profart goes in as a
                ' one-character string.
                BS0fzprof(BS0fzfzprof).iStdPtr = STDH_zusatzprofil(CStr(StringTools.Chr(ptflgzusatzprofil(0).profart)), sProfNrDIN, 0)
                ' A width is taken only for profile type "2". A width of exactly 0 in the record
                ' falls back to the first eBreite entry of the SSHzprof element found by the
                ' lookup.
                If BS0fzprof(BS0fzfzprof).sProfArt = "2" Then
                    BS0fzprof(BS0fzfzprof).eBreite = ByteBuffer.ToSingle(ptflgzusatzprofil(0).eBreite.y)
                    If BS0fzprof(BS0fzfzprof).eBreite = 0 Then
                        BS0fzprof(BS0fzfzprof).eBreite = SSHzprof(BS0fzprof(BS0fzfzprof).iStdPtr).eBreite(0)
                    End If
                End If
            Else
                ' On the other path the number is trimmed before the lookup. yWinkel and yLage are
                ' copied raw and are set only on this path.
                sProfNrDIN = Trim(sProfNrDIN)
                BS0fzprof(BS0fzfzprof).iStdPtr = STDK_AuswahlZusatzprofil(BS0fzprof(BS0fzfzprof).sProfArt, sProfNrDIN, "", False, 0, 0, 0, 0, 0, "")
                BS0fzprof(BS0fzfzprof).yWinkel = ptflgzusatzprofil(0).yWinkel
                BS0fzprof(BS0fzfzprof).yLage = ptflgzusatzprofil(0).yLage
            End If

            ' The offset moves by the record length given in the variable header, not by SizeOf.
            ' Example: zeiger 100, lgtyp 40 and anzahl 3 read at 100, 140 and 180 and leave zeiger
            ' at 220.
            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
        Next

        Public50.csFehlerzeile = csFehlerzeileAlt

    End Sub

    '***************************************************************************
    '*  Funktion        : KDIPX_fuelleGlasupd ( RÜCKGABECODE )
    '*
    '*  Kurzbeschreibung: Füllen der Extern Felder für Glasupdate; entsprichen UMA
    '*
    '*  Beschreibung    : Übergabe von Satz zwischen PufferArray und SR-Feldern
    '*
    '*  Parameterliste  : piWas             -->    Bedeutung bei Variation nach Änderung!   
    '*                    pyPuffer          -->    Übergabepuffer (BYTE-Array) 
    '*                    ptDkopf           -->    Übergabedatenkopf 
    '*                    ptVkopf           -->    Variablenkopf 
    '*                    ptPkopf           -->    Pufferkopf 
    '*
    '*
    '*****************************************************************************
    Public Sub KDIPX_fuelleGlasupd(ByVal piWas As Short, ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)

        ' Uses the same record loop as the profile routine, but fills three global arrays that
        ' share one counter.
        Dim lfd_ds As Short, lgtyp As Integer
        Dim csFehlerzeileAlt As Integer
        Dim mtUmglasupdate() As UMglasupdateX

        csFehlerzeileAlt = Public50.csFehlerzeile

        Public50.csFehlerzeile = 6033026

        ReDim mtUmglasupdate(0)
        Call Utility.Initialize(mtUmglasupdate)

        ' lgtyp sizes the scratch buffer, which holds lgtyp + 1 bytes. The copy length comes from
        ' ptVkopf.lgtyp.
        lgtyp = mtUmglasupdate(0).SizeOf

        For lfd_ds = 1 To ptDkopf.anzahl

            ReDim mtUmglasupdate(0)
            Call Utility.Initialize(mtUmglasupdate)

            Dim temp_Satz() As Byte = New Byte(lgtyp) {}

            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, temp_Satz, 0, ptVkopf.lgtyp)
            mtUmglasupdate(0).Deserialize(temp_Satz)

            ' BSz.glas is the shared upper bound of BSglasupd, BSglas and BSglasK3Tec. All three
            ' grow together, so one index refers to the same glass entry in each array.
            BSz.glas = BSz.glas + 1
            ReDim Preserve BSglasupd(BSz.glas)
            Call Utility.Initialize(BSglasupd)

            ReDim Preserve BSglas(BSz.glas)
            Call Utility.Initialize(BSglas)

            ' BSglasK3Tec is only grown here and none of its fields are set.
            ReDim Preserve BSglasK3Tec(BSz.glas)
            Call Utility.Initialize(BSglasK3Tec)

            ' The new BSglas entry gets kz "F", while the update entry's kz is set to character 0.
            BSglas(BSz.glas).kz = "F"c
            BSglasupd(BSz.glas).ebene = StringTools.Chr(mtUmglasupdate(0).ebene)
            BSglasupd(BSz.glas).rang = StringTools.Chr(mtUmglasupdate(0).rang)
            BSglasupd(BSz.glas).gnr = ByteBuffer.ToInt16(mtUmglasupdate(0).gnr.y)
            BSglasupd(BSz.glas).kz = StringTools.Chr(0)

            ' Bit 4 of piWas forces fuptr to 1 and ignores the record. Example: piWas 6 has bit 4
            ' set and gives 1, while piWas 3 takes fuptr from the record.
            If (piWas And 4) > 0 Then
                BSglasupd(BSz.glas).fuptr = 1
            Else
                BSglasupd(BSz.glas).fuptr = ByteBuffer.ToInt16(mtUmglasupdate(0).fuptr.y)
            End If

            ' The fuptr value from either branch is handed to KDIP_Fuptr_Anpassen before the next
            ' record is read.
            Call KDIP_Fuptr_Anpassen(BSglasupd(BSz.glas).fuptr)

            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
        Next

        Public50.csFehlerzeile = csFehlerzeileAlt

    End Sub

    '***************************************************************************
    '*  Funktion        : KDIPX_fuelleRolladenAllgemein ( RÜCKGABECODE )
    '*
    '*  Kurzbeschreibung: Füllen der Extern Felder Rolladen allgemein; entsprichen UMA
    '*
    '*  Beschreibung    : Übergabe von Satz zwischen PufferArray und SR-Feldern
    '*
    '*  Parameterliste  : pyPuffer          -->    Übergabepuffer (BYTE-Array) 
    '*                    ptDkopf           -->    Übergabedatenkopf 
    '*                    ptVkopf           -->    Variablenkopf 
    '*                    ptPkopf           -->    Pufferkopf 
    '*
    '*
    '*****************************************************************************
    Public Sub KDIPX_fuelleRolladenAllgemein(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)

        ' This routine reads exactly one record and ignores ptDkopf.anzahl. lfd_ds serves only as
        ' the index in the Kasten name searches.
        Dim lfd_ds As Short, iDatenlaenge As Integer
        Dim bKorr As Boolean
        Dim sTextZeile, sKasten As String
        Dim csFehlerzeileAlt As Integer
        Dim mtUmrolladenAllgemein() As UMrolladenallgemeinX
        Dim temp_Satz() As Byte
        Dim iPtrIntern As Short
        Dim eEinstandKasten As Single

        csFehlerzeileAlt = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6033028

        ReDim mtUmrolladenAllgemein(0)
        Call Utility.Initialize(mtUmrolladenAllgemein)
        sKasten = String.Empty
        sTextZeile = String.Empty

        ' The scratch buffer has SizeOf + 1 bytes, and ptVkopf.lgtyp bytes are copied into it.
        iDatenlaenge = mtUmrolladenAllgemein(0).SizeOf
        ReDim temp_Satz(iDatenlaenge)

        Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, temp_Satz, 0, ptVkopf.lgtyp)
        mtUmrolladenAllgemein(0).Deserialize(temp_Satz)

        ' iRolladenKz is a bit mask that decides which parts are applied. Here 1, 2, 4, 8, 128,
        ' 256 and 2048 are tested, and 32 and 64 are tested later by the connection routines.
        BSrollallg(1).iRolladenKz = ByteBuffer.ToInt16(mtUmrolladenAllgemein(0).iRolladenKz.y)

        ' The Rolladensystem text is taken from mtUmaftmerk, not from the record just
        ' deserialized.
        sTextZeile = StringTools.OemToWideChar(mtUmaftmerk.sRolladensystem.y)
        Call KDIP_DiAa_RolladenSystem(sTextZeile, bKorr)
        ' The system is looked up only when bit 1 is set and bKorr is True after the call above,
        ' so here the two are combined with And. Without the lookup, CSaftmerk.iPtrRolladensystem
        ' keeps its earlier value. The top and bottom connection pointers are resolved only when a
        ' system pointer was found.
        If (BSrollallg(1).iRolladenKz And 1) > 0 And bKorr Then
            CSaftmerk.iPtrRolladensystem = STDRV_Rolladensystem(1, sTextZeile)
            If (CSaftmerk.iPtrRolladensystem > 0) Then
                CSaftmerk.iPtrAnsOben = STDRV_RolladenAnschlussOben(CSaftmerk.rollanoben.Value, False)
                CSaftmerk.iPtrAnsUnten = STDRV_RolladenAnschlussUnten(CSaftmerk.rollanunten.Value, False)
            End If
        End If

        sTextZeile = StringTools.OemToWideChar(mtUmrolladenAllgemein(0).sKastenSystem.y)
        Call KDIP_DiAa_KastenSystem(sTextZeile, bKorr)
        ' Unlike the system, the Kasten system is processed when bit 2 is set Or bKorr is True.
        If (BSrollallg(1).iRolladenKz And 2) > 0 Or bKorr Then
            ' A text made only of blanks compares less than or equal to a string of as many
            ' spaces, so it counts as not given. In that case, or without a system, both Kasten
            ' pointers and SRSz.iKasten are reset, which also empties the list searched below.
            If sTextZeile <= Space(Len(sTextZeile)) Or CSaftmerk.iPtrRolladensystem = 0 Then
                BSrollallg(1).iPtrKastenSystem = 0
                BSrollallg(1).iPtrKasten = 0
                SRSz.iKasten = 0
            Else
                ' STDRV_Kastensystem is called only for its effects, and no result is stored here.
                Call STDRV_Kastensystem(False, sTextZeile, "X", True, False, True, False, 0)
            End If
        End If

        If (BSrollallg(1).iRolladenKz And 4) > 0 Then
            sTextZeile = StringTools.OemToWideChar(mtUmrolladenAllgemein(0).sKasten.y)

            ' The Kasten is matched by name after trailing blanks are removed on both sides. The
            ' loop runs over SRSkasten(1..SRSz.iKasten) and takes the first match.
            sKasten = RTrim(sTextZeile)
            If sKasten <= Space(Len(sKasten)) Or CSaftmerk.iPtrRolladensystem = 0 Then
                BSrollallg(1).iPtrKasten = 0
            Else
                For lfd_ds = 1 To SRSz.iKasten
                    If RTrim(SRSkasten(lfd_ds).sKbez) = sKasten Then
                        BSrollallg(1).iPtrKasten = lfd_ds
                        Exit For
                    End If
                Next
                ' When no entry matched and iPtrKasten is still 0, an error entry with the Kasten
                ' name is added. A second entry with level 4 is added when xiProgramm is 1 and
                ' xbLesenPos is set.
                If BSrollallg(1).iPtrKasten = 0 Then
                    Call ALLG_FEHL_aufnehmen(2, 1026, 18, sKasten, 104, False)
                    If xiProgramm = 1 And xbLesenPos Then
                        Call ALLG_FEHL_aufnehmen(4, 1026, 18, sKasten, 104, False)
                    End If
                End If
            End If


            ' The source correction array is zero-based and the target is one-based, so source
            ' elements 0 and 1 go to target elements 1 and 2. They are read only when bit 4 is
            ' set.
            BSrollallg(1).eKastenKorr(1) = ByteBuffer.ToSingle(mtUmrolladenAllgemein(0).eKastenKorr(0).y)
            BSrollallg(1).eKastenKorr(2) = ByteBuffer.ToSingle(mtUmrolladenAllgemein(0).eKastenKorr(1).y)
            BSrollallg(1).sKastenBezug = StringTools.Chr(mtUmrolladenAllgemein(0).sKastenBezug)
        End If

        sTextZeile = StringTools.OemToWideChar(mtUmrolladenAllgemein(0).sPanzerSystem.y)
        Call KDIP_DiAa_PanzerSystem(sTextZeile, bKorr)
        ' The Panzer system follows the Kasten system pattern (bit 8 Or bKorr). A blank name or a
        ' missing system only clears its own pointer.
        If (BSrollallg(1).iRolladenKz And 8) > 0 Or bKorr Then
            If sTextZeile <= Space(Len(sTextZeile)) Or CSaftmerk.iPtrRolladensystem = 0 Then
                BSrollallg(1).iPtrPanzerSystem = 0
            Else
                Call STDRV_Panzersystem(False, sTextZeile, "X", False, True, False, 0)
            End If
        End If


        If (BSrollallg(1).iRolladenKz And 2048) > 0 Then
            sTextZeile = StringTools.OemToWideChar(mtUmrolladenAllgemein(0).sEinstKasten.y)

            sKasten = RTrim(sTextZeile)
            If sKasten <= Space(Len(sKasten)) Or CSaftmerk.iPtrRolladensystem = 0 Then
                ' A blank name or a missing system clears bit 2048 itself. Example: iRolladenKz
                ' 2053 (2048 + 4 + 1) becomes 5, and the pointer and dimension are zeroed.
                BSrollallg(1).iRolladenKz = BSrollallg(1).iRolladenKz And (Not 2048)
                BSrollallg(1).iEinstPtrKasten = 0
                BSrollallg(1).eEinstandKasten = 0
            Else
                ' The dimension is taken only together with a matching Kasten name. If no name
                ' matches, both values keep what they had, and unlike the bit 4 case no error
                ' entry is written.
                For lfd_ds = 1 To SRSz.iKasten
                    If RTrim(SRSkasten(lfd_ds).sKbez) = sKasten Then
                        BSrollallg(1).iEinstPtrKasten = lfd_ds
                        BSrollallg(1).eEinstandKasten = ByteBuffer.ToSingle(mtUmrolladenAllgemein(0).eEinstandKasten.y)
                        Exit For
                    End If
                Next

            End If
        End If

        ' The remaining operation fields are applied only when CSaftmerk.bRolladenAenderung is
        ' nonzero. The Bediensystem also needs a resolved system pointer.
        If (CSaftmerk.bRolladenAenderung <> 0) And (CSaftmerk.iPtrRolladensystem > 0) Then
            sTextZeile = StringTools.OemToWideChar(mtUmrolladenAllgemein(0).sBediensystem.y)
            BSrollallg(1).iPtrBedienSystem = STDRV_Bediensystem(False, sTextZeile, False, True, False)
        End If

        ' Side and Gurthoehe overwrite the current values only when they are positive, so a 0 in
        ' the record keeps the existing value. The local eEinstandKasten is only reused to hold
        ' Gurthoehe.
        iPtrIntern = ByteBuffer.ToInt16(mtUmrolladenAllgemein(0).iBedienSeite.y)
        If (CSaftmerk.bRolladenAenderung <> 0) And (iPtrIntern > 0) Then
            BSrollallg(1).iBedienSeite = iPtrIntern
        End If

        eEinstandKasten = ByteBuffer.ToSingle(mtUmrolladenAllgemein(0).eGurthoehe.y)
        If (CSaftmerk.bRolladenAenderung <> 0) And (eEinstandKasten > 0) Then
            BSrollallg(1).eGurthoehe = eEinstandKasten
        End If

        'Verwendung des RoMaßsystem beachten
        If (BSrollallg(1).iRolladenKz And 128) > 0 Then
            ' Bits 128 and 256 copy their values from umaftmerk rather than from this record.
            CSaftmerk.sRolladenMassBasis = StringTools.Chr(umaftmerk.sRolladenMassBasis)
        End If

        If (BSrollallg(1).iRolladenKz And 256) > 0 Then
            CSaftmerk.eLichteRahmen = ByteBuffer.ToSingle(umaftmerk.eLichteRahmen.y)
        End If
        ' The offset moves by one record length, even though only one record was read.
        ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
        Public50.csFehlerzeile = csFehlerzeileAlt

    End Sub
    '***************************************************************************
    '*  Funktion        : KDIPX_fuelleRolladenAnsOben ( RÜCKGABECODE )
    '*
    '*  Kurzbeschreibung: Füllen der Extern Felder Rolladen Anschluss oben; entsprichen UMA
    '*
    '*  Beschreibung    : Übergabe von Satz zwischen PufferArray und SR-Feldern
    '*
    '*  Parameterliste  : pyPuffer          -->    Übergabepuffer (BYTE-Array) 
    '*                    ptDkopf           -->    Übergabedatenkopf 
    '*                    ptVkopf           -->    Variablenkopf 
    '*                    ptPkopf           -->    Pufferkopf 
    '*
    '*
    '*****************************************************************************
    Public Sub KDIPX_fuelleRolladenAnsOben(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)

        ' Appends one BSrollansO entry per record, using BSrollz(1).iAnzAnsO as count and newest
        ' index.
        Dim lfd_ds As Short, lgtyp As Integer
        Dim bKorr As Boolean
        Dim csFehlerzeileAlt As Integer
        Dim sy_Anschluss As String
        Dim mtUmrolladenAnsoben() As UMrolladenansobenX

        csFehlerzeileAlt = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6033030
        sy_Anschluss = String.Empty

        ReDim mtUmrolladenAnsoben(0)
        Call Utility.Initialize(mtUmrolladenAnsoben)

        lgtyp = mtUmrolladenAnsoben(0).SizeOf
        ' With an anzahl of 0 nothing is appended and the offset stays unchanged.
        For lfd_ds = 1 To ptDkopf.anzahl

            ReDim mtUmrolladenAnsoben(0)
            Call Utility.Initialize(mtUmrolladenAnsoben)

            Dim temp_Satz() As Byte = New Byte(lgtyp) {}

            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, temp_Satz, 0, ptVkopf.lgtyp)
            mtUmrolladenAnsoben(0).Deserialize(temp_Satz)

            ' The counter is raised before the ReDim, so the first record lands at index 1 when
            ' the count starts at 0.
            BSrollz(1).iAnzAnsO = BSrollz(1).iAnzAnsO + 1
            ReDim Preserve BSrollansO(BSrollz(1).iAnzAnsO)
            Call Utility.Initialize(BSrollansO)

            sy_Anschluss = StringTools.OemToWideChar(mtUmrolladenAnsoben(0).sAnsOben.y)
            Call KDIP_DiAa_AnsOben(sy_Anschluss, bKorr)
            ' The connection is looked up only when a Rolladen system is resolved and either bit
            ' 32 of iRolladenKz is set or bKorr is True. Otherwise iPtrAnsOben keeps its
            ' initialized value.
            If CSaftmerk.iPtrRolladensystem > 0 And ((BSrollallg(1).iRolladenKz And 32) > 0 Or bKorr) Then
                BSrollansO(BSrollz(1).iAnzAnsO).iPtrAnsOben = STDRV_RolladenAnschlussOben(sy_Anschluss, True)
            End If

            ' iZwNr is always taken from the record, whichever branch follows.
            BSrollansO(BSrollz(1).iAnzAnsO).iZwNr = ByteBuffer.ToInt16(mtUmrolladenAnsoben(0).iZwNr.y)

            ' Bit 128 of gtDiAa(0).iFlag(17) takes the three formula/correction pairs (Fuehr,
            ' Flatter, Abroll) from the SRSoben entry at iPtrAnsOben. They are then taken from
            ' that entry even when the lookup above was skipped.
            If (gtDiAa(0).iFlag(17) And 128) > 0 Then
                BSrollansO(BSrollz(1).iAnzAnsO).sFormel = SRSoben(BSrollansO(BSrollz(1).iAnzAnsO).iPtrAnsOben).sFuehrMass
                BSrollansO(BSrollz(1).iAnzAnsO).eKorrektur = SRSoben(BSrollansO(BSrollz(1).iAnzAnsO).iPtrAnsOben).eFuehrMass
                BSrollansO(BSrollz(1).iAnzAnsO).sFormelFl = SRSoben(BSrollansO(BSrollz(1).iAnzAnsO).iPtrAnsOben).sFlatterMass
                BSrollansO(BSrollz(1).iAnzAnsO).eKorrFl = SRSoben(BSrollansO(BSrollz(1).iAnzAnsO).iPtrAnsOben).eFlatterMass
                BSrollansO(BSrollz(1).iAnzAnsO).sFormelAb = SRSoben(BSrollansO(BSrollz(1).iAnzAnsO).iPtrAnsOben).sAbrollMass
                BSrollansO(BSrollz(1).iAnzAnsO).eKorrAb = SRSoben(BSrollansO(BSrollz(1).iAnzAnsO).iPtrAnsOben).eAbrollMass
            Else
                ' Otherwise the formula codes are single characters and the corrections are
                ' single-precision values from the record.
                BSrollansO(BSrollz(1).iAnzAnsO).sFormel = StringTools.Chr(mtUmrolladenAnsoben(0).sFormel)
                BSrollansO(BSrollz(1).iAnzAnsO).eKorrektur = ByteBuffer.ToSingle(mtUmrolladenAnsoben(0).eKorrektur.y)
                BSrollansO(BSrollz(1).iAnzAnsO).sFormelFl = StringTools.Chr(mtUmrolladenAnsoben(0).sFormelFl)
                BSrollansO(BSrollz(1).iAnzAnsO).eKorrFl = ByteBuffer.ToSingle(mtUmrolladenAnsoben(0).eKorrFl.y)
                BSrollansO(BSrollz(1).iAnzAnsO).sFormelAb = StringTools.Chr(mtUmrolladenAnsoben(0).sFormelAb)
                BSrollansO(BSrollz(1).iAnzAnsO).eKorrAb = ByteBuffer.ToSingle(mtUmrolladenAnsoben(0).eKorrAb.y)
            End If

            ' Each record moves the shared offset by ptVkopf.lgtyp.
            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
        Next
        Public50.csFehlerzeile = csFehlerzeileAlt

    End Sub
    '***************************************************************************
    '*  Funktion        : KDIPX_fuelleRolladenAnsUnten ( RÜCKGABECODE )
    '*
    '*  Kurzbeschreibung: Füllen der Extern Felder Rolladen Anschluss unten; entsprichen UMA
    '*
    '*  Beschreibung    : Übergabe von Satz zwischen PufferArray und SR-Feldern
    '*
    '*  Parameterliste  : pyPuffer          -->    Übergabepuffer (BYTE-Array) 
    '*                    ptDkopf           -->    Übergabedatenkopf 
    '*                    ptVkopf           -->    Variablenkopf 
    '*                    ptPkopf           -->    Pufferkopf 
    '*
    '*
    '*****************************************************************************
    Public Sub KDIPX_fuelleRolladenAnsUnten(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)

        ' Mirrors the top connection routine for BSrollansU, counted by BSrollz(1).iAnzAnsU.
        Dim lfd_ds As Short, lgtyp As Integer
        Dim bKorr As Boolean
        Dim csFehlerzeileAlt As Integer
        Dim sy_Anschluss As String
        Dim mtUmrolladenAnsunten() As UMrolladenansuntenX

        csFehlerzeileAlt = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6033032
        sy_Anschluss = String.Empty

        ReDim mtUmrolladenAnsunten(0)
        Call Utility.Initialize(mtUmrolladenAnsunten)

        lgtyp = mtUmrolladenAnsunten(0).SizeOf
        For lfd_ds = 1 To ptDkopf.anzahl

            ReDim mtUmrolladenAnsunten(0)
            Call Utility.Initialize(mtUmrolladenAnsunten)

            Dim temp_Satz() As Byte = New Byte(lgtyp) {}

            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, temp_Satz, 0, ptVkopf.lgtyp)
            mtUmrolladenAnsunten(0).Deserialize(temp_Satz)

            BSrollz(1).iAnzAnsU = BSrollz(1).iAnzAnsU + 1
            ReDim Preserve BSrollansU(BSrollz(1).iAnzAnsU)
            Call Utility.Initialize(BSrollansU)

            sy_Anschluss = StringTools.OemToWideChar(mtUmrolladenAnsunten(0).sAnsUnten.y)
            Call KDIP_DiAa_AnsUnten(sy_Anschluss, bKorr)
            ' Here bit 64 of iRolladenKz is tested, together with bKorr, and only when a Rolladen
            ' system is resolved.
            If CSaftmerk.iPtrRolladensystem > 0 And ((BSrollallg(1).iRolladenKz And 64) > 0 Or bKorr) Then
                BSrollansU(BSrollz(1).iAnzAnsU).iPtrAnsUnten = STDRV_RolladenAnschlussUnten(sy_Anschluss, True)
            End If

            ' iZwNr is always copied from the record.
            BSrollansU(BSrollz(1).iAnzAnsU).iZwNr = ByteBuffer.ToInt16(mtUmrolladenAnsunten(0).iZwNr.y)

            ' Bit 256 of gtDiAa(0).iFlag(17) takes the guide formula, its correction and the cut
            ' angle from the SRSunten entry. The bottom side carries only this one pair plus the
            ' angle.
            If (gtDiAa(0).iFlag(17) And 256) > 0 Then
                BSrollansU(BSrollz(1).iAnzAnsU).sFormel = SRSunten(BSrollansU(BSrollz(1).iAnzAnsU).iPtrAnsUnten).sFuehrMass
                BSrollansU(BSrollz(1).iAnzAnsU).eKorrektur = SRSunten(BSrollansU(BSrollz(1).iAnzAnsU).iPtrAnsUnten).eFuehrMass
                BSrollansU(BSrollz(1).iAnzAnsU).eSchnittwink = SRSunten(BSrollansU(BSrollz(1).iAnzAnsU).iPtrAnsUnten).eSchnittwinkel
            Else
                BSrollansU(BSrollz(1).iAnzAnsU).sFormel = StringTools.Chr(mtUmrolladenAnsunten(0).sFormel)
                BSrollansU(BSrollz(1).iAnzAnsU).eKorrektur = ByteBuffer.ToSingle(mtUmrolladenAnsunten(0).eKorrektur.y)
                BSrollansU(BSrollz(1).iAnzAnsU).eSchnittwink = ByteBuffer.ToSingle(mtUmrolladenAnsunten(0).eSchnittwink.y)
            End If

            ' The offset moves by ptVkopf.lgtyp per record, so the next block starts right after
            ' this one.
            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
        Next
        Public50.csFehlerzeile = csFehlerzeileAlt

    End Sub

#End Region

End Module
