' Reads the configuration record "KH" into the shared arrays of Public50 (fill objects, fill
' fields and data items), and then, when xiProgramm is 1, loads the JPG records the fields refer
' to. KONF_KH_Read walks the buffer block by block and passes each block to a handler. "S" blocks
' size an array, "C" blocks choose the current index in piIdx, and "D" blocks decode one value and
' store it at that index. That order is needed, because an index from a class block has to fall
' within the array that an earlier sequence block sized. Every routine sets Public50.csFehlerzeile
' to its own number while it runs and puts the caller's value back at the end.
Imports Telbetra.Construction.Types

Module erf102a
    Private Const klModul As Short = 6036
    ''' <summary>
    ''' Base for the per-routine numbers below: 6036 * 1000 = 6036000, so the routine at offset 2
    ''' gets 6036002.
    ''' </summary>
    Private Const klModulID As Integer = klModul * 1000
    Private Const kiLgKopfClass As Short = 6
    ''' <summary>
    ''' Each "Ges" length is the header length plus 2 for the two-byte block key in front of it, so
    ''' a class block takes 6 + 2 = 8 bytes in the buffer.
    ''' </summary>
    Private Const kiLgKopfClassGes As Short = kiLgKopfClass + 2
    Private Const kiLgKopfSeq As Short = 4
    Private Const kiLgKopfSeqGes As Short = kiLgKopfSeq + 2
    Private Const kiLgKopfDaten As Short = 6
    Private Const kiLgKopfDatenGes As Short = kiLgKopfDaten + 2
    Private Const kiLgKopfEnde As Short = 2
    Private Const kiLgKopfEndeGes As Short = kiLgKopfEnde + 2

    ''' <summary>
    ''' Value type codes from a data block's iTyp; KONF_KH_Read_BlockDaten uses them to choose how
    ''' to decode the value bytes.
    ''' </summary>
    Private Const kiTypInteger As Short = 1
    Private Const kiTypSingle As Short = 2
    Private Const kiTypString As Short = 3
    Private Const kiTypBool As Short = 4

    ''' <summary>
    ''' A list id (x00) comes in a sequence block and gives an element count; the matching item id
    ''' (x01) comes in a class block and gives the current index.
    ''' </summary>
    Private Const kiKonFigObjektListe As Short = 100
    Private Const kiKonFigObjekt As Short = 101
    Private Const kiKonFigFeldListe As Short = 200
    Private Const kiKonFigFeld As Short = 201
    Private Const kiKonFigFeldKorrWertListe As Short = 300
    Private Const kiKonFigFeldKorrWert As Short = 301
    Private Const kiKonFigFeldMassListe As Short = 400
    Private Const kiKonFigFeldMass As Short = 401
    Private Const kiKonFigDatenListe As Short = 500
    Private Const kiKonFigDaten As Short = 501

    ''' <summary>
    ''' Data ids that KONF_KH_Read_BlockDaten sends to fill-object fields; 20-32 go to fill fields
    ''' and 50-52 go to data items.
    ''' </summary>
    Private Const kiKonFigObjFeldIds As Short = 1
    Private Const kiKonFigObjProduzent As Short = 2
    Private Const kiKonFigObjBez As Short = 3
    Private Const kiKonFigObjTransKey As Short = 4
    Private Const kiKonFigObjSessionKey As Short = 5
    Private Const kiKonFigObjBelegArt As Short = 6
    Private Const kiKonFigObjBelegNr As Short = 7
    Private Const kiKonFigObjPosNr As Short = 8
    Private Const kiKonFigObjToken As Short = 9

    Private Const kiKonFigFldFib As Short = 20
    Private Const kiKonFigFldKorrWert As Short = 21
    Private Const kiKonFigFldKorrCh As Short = 22
    Private Const kiKonFigFldOpDir As Short = 23
    Private Const kiKonFigFldJpgA As Short = 24
    Private Const kiKonFigFldJpgI As Short = 25
    Private Const kiKonFigFldMaterial As Short = 26
    Private Const kiKonFigFldFuellArt As Short = 27
    Private Const kiKonFigFldTuerTyp As Short = 28
    Private Const kiKonFigFldFeldId As Short = 29
    Private Const kiKonFigFldPos As Short = 30
    Private Const kiKonFigFldBreite As Short = 31
    Private Const kiKonFigFldHoehe As Short = 32

    Private Const kiKonFigDatId As Short = 50
    Private Const kiKonFigDatNr As Short = 51
    Private Const kiKonFigDatItem As Short = 52

    ' -----------------------------------------------------------------------------
    ' FUNCTION   KONF_KH_Read()
    ' -----------------------------------------------------------------------------
    Sub KONF_KH_Read()
        Const klFltNr As Integer = klModulID + 2
        Dim liZaehl As Integer
        Dim liFehler As Short
        Dim liBerei As Short()
        Dim liPufflg As Integer
        Dim lyBuff As Byte()
        Dim ltBlockClass As BlockClass
        Dim ltBlockSeq As BlockSequence
        Dim ltBlockDaten As BlockDaten
        Dim liZael As Short
        Dim lsKeyZeichen As String
        ' Saves the caller's error line so it can be put back before the routine returns.
        Dim liFehlerzeile As Integer = Public50.csFehlerzeile

        Public50.csFehlerzeile = klFltNr   '6036002
        liBerei = New Short() {0, 0}
        ReDim lyBuff(1)

        lsKeyZeichen = String.Empty

        ltBlockClass = New BlockClass()
        ltBlockSeq = New BlockSequence()
        ltBlockDaten = New BlockDaten()

        ' Starts with small, cleared arrays and zero counts, so nothing from an earlier read
        ' remains if the record has no list blocks or cannot be read.
        ReDim Public50.BSfuellobj(1)
        Call Utility.Initialize(Public50.BSfuellobj)
        ReDim Public50.BSfuellflg(1)
        Call Utility.Initialize(Public50.BSfuellflg)
        ReDim Public50.BSfuellitem(1)
        Call Utility.Initialize(Public50.BSfuellitem)

        Public50.BSz.iFuellObj = 0
        Public50.BSz.iFuellFlg = 0
        Public50.BSz.iFuellDat = 0

        ' Read the binary data.
        Call Erf005.PGM_BinaerBelegGet("KH", True, 1,
                                       liFehler, liPufflg, lyBuff, True)

        If (liFehler = 0) Then
            ' Block parsing starts at byte 24, after the record header. This routine does not read
            ' that header.
            liZaehl = 24 ' Start after the header
            Do
                ' Reads the two-byte block key into lsKeyZeichen. Each block header starts right
                ' after its key, which is why the copies below start at liZaehl + 2.
                Call erfz25.ALLG_ByteInString(True, False, lsKeyZeichen, liZaehl + 1, 2, lyBuff, 0, True)
                Select Case lsKeyZeichen
                    Case "C"
                        ' Example: a class block at liZaehl = 24 has its key at bytes 24-25 and
                        ' its header at 26-31, and the next block starts at 32.
                        Dim lyClassBuff(ltBlockClass.SizeOf()) As Byte
                        Buffer.BlockCopy(lyBuff, liZaehl + 2, lyClassBuff, 0, 6)
                        Call ltBlockClass.Deserialize(lyClassBuff)
                        Call KONF_KH_Read_BlockClass(liBerei, ltBlockClass)
                        liZaehl += 8
                    Case "S"
                        Dim lySeqBuff(ltBlockSeq.SizeOf()) As Byte
                        Buffer.BlockCopy(lyBuff, liZaehl + 2, lySeqBuff, 0, 4)
                        Call ltBlockSeq.Deserialize(lySeqBuff)
                        Call KONF_KH_Read_BlockSequence(ltBlockSeq)
                        liZaehl += 6
                    Case "D"
                        Dim lyDatenBuff(ltBlockDaten.SizeOf()) As Byte
                        ' Move the block header to the beginning of its own buffer for the deserialization.
                        Buffer.BlockCopy(lyBuff, liZaehl + 2, lyDatenBuff, 0, 6)
                        Call ltBlockDaten.Deserialize(lyDatenBuff)
                        ' Data blocks have a variable length, so the handler moves liZaehl ByRef
                        ' past both the header and the value bytes.
                        Call KONF_KH_Read_BlockDaten(liBerei, liZaehl, ltBlockDaten, lyBuff)
                    Case "/"
                        ' "/" is a bare two-byte key that closes a list, so the position moves by
                        ' kiLgKopfEndeGes (4).
                        liZaehl += 4
                    Case "E"
                        ' "E" is the only key that ends the loop.
                        Exit Do
                    Case Else
                        ' error: wir sollten hier nicht hinkommen
                End Select
            Loop
        End If

        ' Read the JPG's now.
        If (Public50.xiProgramm = 1) Then
            ' Entries 1 to iFuellFlg are checked, and a JPG index of 0 or less means that side has
            ' no image.
            For liZael = 1 To Public50.BSz.iFuellFlg
                If Public50.BSfuellflg(liZael).iJpgAussen > 0 Then
                    Call KONF_KJ_Read(Public50.BSfuellflg(liZael).iJpgAussen)
                End If
                If Public50.BSfuellflg(liZael).iJpgInnen > 0 Then
                    Call KONF_KJ_Read(Public50.BSfuellflg(liZael).iJpgInnen)
                End If
            Next liZael
        End If

        Public50.csFehlerzeile = liFehlerzeile

    End Sub

    ' -----------------------------------------------------------------------------
    ' FUNCTION   KONF_KH_Read_BlockClass()
    ' -----------------------------------------------------------------------------
    Sub KONF_KH_Read_BlockClass(ByRef piIdx As Short(),
                                ptBlockClass As BlockClass)
        Const klFltNr As Integer = klModulID + 4
        Dim liFehlerzeile As Integer = Public50.csFehlerzeile

        Public50.csFehlerzeile = klFltNr   '6036004
        ' Sets the index that the following data blocks write to. Objects, fields and data items
        ' all share piIdx(0), and piIdx(1) holds the sub-index for correction values and
        ' dimensions.
        Select Case ptBlockClass.iIdNr
            Case kiKonFigObjekt
                piIdx(0) = ptBlockClass.iLfdNr
                ' iLfdNr must be within the array that the list's sequence block sized, or
                ' indexing fails.
                Public50.BSfuellobj(piIdx(0)).bBelegt = True
            Case kiKonFigFeld
                piIdx(0) = ptBlockClass.iLfdNr
                Public50.BSfuellflg(piIdx(0)).bBelegt = True
            Case kiKonFigFeldKorrWert
                piIdx(1) = ptBlockClass.iLfdNr
            Case kiKonFigFeldMass
                piIdx(1) = ptBlockClass.iLfdNr
            Case kiKonFigDaten
                piIdx(0) = ptBlockClass.iLfdNr
        End Select

        Public50.csFehlerzeile = liFehlerzeile

    End Sub

    Sub KONF_KH_Read_BlockSequence(ptBlockSeq As BlockSequence)
        Const klFltNr As Integer = klModulID + 6
        Dim liFehlerzeile As Integer = Public50.csFehlerzeile

        Public50.csFehlerzeile = klFltNr   '6036006
        Select Case ptBlockSeq.iIdNr
            Case kiKonFigObjektListe
                Public50.BSz.iFuellObj = ptBlockSeq.iCount
                ' ReDim without Preserve throws away earlier contents. The upper bound equals the
                ' count, so entries 1 to count can be used, as the JPG loop in KONF_KH_Read
                ' expects.
                ReDim Public50.BSfuellobj(Public50.BSz.iFuellObj)
                Call Utility.Initialize(Public50.BSfuellobj)

            Case kiKonFigFeldListe
                Public50.BSz.iFuellFlg = ptBlockSeq.iCount
                ReDim Public50.BSfuellflg(Public50.BSz.iFuellFlg)
                Call Utility.Initialize(Public50.BSfuellflg)

            Case kiKonFigDatenListe
                Public50.BSz.iFuellDat = ptBlockSeq.iCount
                ReDim Public50.BSfuellitem(Public50.BSz.iFuellDat)
                Call Utility.Initialize(Public50.BSfuellitem)
        End Select

        Public50.csFehlerzeile = liFehlerzeile

    End Sub

    Sub KONF_KH_Read_BlockDaten(piIdx() As Short,
                                ByRef piSatzpos As Integer,
                                ptBlockDaten As BlockDaten,
                                ByRef pyPuffer As Byte())
        Const klFltNr As Integer = klModulID + 8
        Dim liCo As Short
        Dim liFe As Short
        Dim liWert As Short
        Dim lrSpWert As Single
        Dim llWert As Boolean
        Dim lsWert As String
        Dim liFehlerzeile As Integer = Public50.csFehlerzeile

        Public50.csFehlerzeile = klFltNr   '6036008
        lsWert = String.Empty
        ' Skips the key and the six-byte data header (8 bytes), so piSatzpos points just before
        ' the value bytes.
        piSatzpos = piSatzpos + kiLgKopfDatenGes
        ' Only the variable for the block's type is set. The others keep their defaults (0, 0.0,
        ' empty string, False), and a later id that reads another type's variable stores that
        ' default.
        Select Case ptBlockDaten.iTyp
        'Integer
            Case kiTypInteger
                liWert = erfz25.ALLG_ByteInInteger(piSatzpos + 1, pyPuffer, True)
            Case kiTypSingle
                lrSpWert = erfz25.ALLG_ByteInSingle(piSatzpos + 1, pyPuffer, True)
            Case kiTypString
                lsWert = ""
                ' If iBytes is 0, the string stays empty and no bytes are read.
                If (ptBlockDaten.iBytes > 0) Then
                    Call erfz25.ALLG_ByteInString(True, False, lsWert, piSatzpos + 1, ptBlockDaten.iBytes, pyPuffer, 0, True)
                End If
            Case kiTypBool
                liWert = erfz25.ALLG_ByteInInteger(piSatzpos + 1, pyPuffer, True)
                ' Only a stored 1 gives True, and any other integer gives False.
                If (liWert = 1) Then
                    llWert = True
                Else
                    llWert = False
                End If
        End Select
        ' Moves past the value by the byte count from the header, whatever the type, so the
        ' caller's loop lands on the next key.
        piSatzpos = piSatzpos + ptBlockDaten.iBytes

        ' Stores the decoded value in the entry chosen by the last class block. Each target takes
        ' the variable that matches its field type.
        Select Case ptBlockDaten.iIdNr
        'Füllobjekt
            Case kiKonFigObjFeldIds
                Public50.BSfuellobj(piIdx(0)).sFeldIDs = lsWert
            Case kiKonFigObjProduzent
                Public50.BSfuellobj(piIdx(0)).sProduzent = lsWert
            Case kiKonFigObjBez
                Public50.BSfuellobj(piIdx(0)).sBez = lsWert
            Case kiKonFigObjToken
                Public50.BSfuellobj(piIdx(0)).sToken = lsWert
            Case kiKonFigObjTransKey
                Public50.BSfuellobj(piIdx(0)).sTransKey = lsWert
            Case kiKonFigObjSessionKey
                Public50.BSfuellobj(piIdx(0)).sSessionKey = lsWert
            Case kiKonFigObjBelegArt
                Public50.BSfuellobj(piIdx(0)).sBelegArt = lsWert
            Case kiKonFigObjBelegNr
                Public50.BSfuellobj(piIdx(0)).sBelegNr = lsWert
            Case kiKonFigObjPosNr
                Public50.BSfuellobj(piIdx(0)).sPosNr = lsWert
        'Füllfeld
            Case kiKonFigFldFib
                Public50.BSfuellflg(piIdx(0)).bFib = llWert
            Case kiKonFigFldKorrWert
                ' Maps the sub-index to the two array positions: piIdx(1) = 3 gives (0, 2), and
                ' piIdx(1) = 7 gives 7 \ 5 = 1 and 6 Mod 4 = 2, so (1, 2).
                liCo = piIdx(1) \ 5
                liFe = (piIdx(1) - 1) Mod 4
                Public50.BSfuellflg(piIdx(0)).eKorrWert(liCo, liFe) = lrSpWert
            Case kiKonFigFldKorrCh
                liCo = piIdx(1) \ 5
                liFe = (piIdx(1) - 1) Mod 4
                Public50.BSfuellflg(piIdx(0)).bChanged(liCo, liFe) = llWert
            Case kiKonFigFldOpDir
                Public50.BSfuellflg(piIdx(0)).iOeffnungsRichtung = liWert
            Case kiKonFigFldJpgA
                Public50.BSfuellflg(piIdx(0)).iJpgAussen = liWert
            Case kiKonFigFldJpgI
                Public50.BSfuellflg(piIdx(0)).iJpgInnen = liWert
            Case kiKonFigFldMaterial
                Public50.BSfuellflg(piIdx(0)).iMaterialArt = liWert
            Case kiKonFigFldFuellArt
                Public50.BSfuellflg(piIdx(0)).iFuellVariante = liWert
            Case kiKonFigFldTuerTyp
                Public50.BSfuellflg(piIdx(0)).iTuerTyp = liWert
            Case kiKonFigFldFeldId
                Public50.BSfuellflg(piIdx(0)).sFeldID = lsWert
            Case kiKonFigFldPos
                Public50.BSfuellflg(piIdx(0)).sPos = lsWert
            Case kiKonFigFldBreite
                ' Dimension sub-index 1 goes to row 0, with width in column 0 and height in column
                ' 1.
                Public50.BSfuellflg(piIdx(0)).iBrHoe(piIdx(1) - 1, 0) = liWert
            Case kiKonFigFldHoehe
                Public50.BSfuellflg(piIdx(0)).iBrHoe(piIdx(1) - 1, 1) = liWert
        'Füllitem
            Case kiKonFigDatId
                Public50.BSfuellitem(piIdx(0)).iId = liWert
            Case kiKonFigDatNr
                Public50.BSfuellitem(piIdx(0)).iLfdNr = liWert
            Case kiKonFigDatItem
                Public50.BSfuellitem(piIdx(0)).sItem = lsWert

        End Select

        Public50.csFehlerzeile = liFehlerzeile

    End Sub

    ' -----------------------------------------------------------------------------
    ' FUNCTION   KONF_KJ_Read()
    ' -----------------------------------------------------------------------------
    Sub KONF_KJ_Read(piLfdNr As Short)
        Const klFltNr As Integer = klModulID + 10
        Dim liFehler As Short
        Dim liPufflg As Integer
        Dim lyBuff As Byte()
        Dim liFehlerzeile As Integer = Public50.csFehlerzeile

        Public50.csFehlerzeile = klFltNr '6036010
        ReDim lyBuff(1)

        ' Grows BSjpg with Preserve so images that are already loaded stay in place. The array
        ' grows even if the read below then fails.
        If (piLfdNr > Public50.BSz.iJpg) Then
            Public50.BSz.iJpg = piLfdNr
            ReDim Preserve Public50.BSjpg(Public50.BSz.iJpg)
        End If

        ' Read the binary data.
        Call Erf005.PGM_BinaerBelegGet("KJ", True, piLfdNr,
                                       liFehler, liPufflg, lyBuff, True)

        If (liFehler = 0) Then
            ' Removes the 24-byte record header. For example, liPufflg = 1024 gives an array with
            ' upper bound 999, which holds the 1000 image bytes copied from offset 24.
            Dim lyJpg(liPufflg - 25) As Byte
            Buffer.BlockCopy(lyBuff, 24, lyJpg, 0, liPufflg - 24)
            ' If the read fails, the entry is not changed and keeps whatever it held before.
            Public50.BSjpg(piLfdNr) = lyJpg
        End If

        Public50.csFehlerzeile = liFehlerzeile

    End Sub

End Module
