' Resolves part-type names, price-table names and pricing-container names to 1-based indexes in
' the global tables SSeinzeltyp, SSpreistab and SSprfcon, and appends a new entry when a name is
' not there yet. For a new part type, EZT_ZeigerFluegelTyp first loads the type previews into the
' shared TypePreviewCache through EZT_CacheHolen, but only while glCacheNrEzTyp(giCacheIdx) is
' still zero. It then pulls the matching record with EZT_DatenAusCache, decodes its byte blob into
' the level/rank tables, and links the price table and the container. Each routine saves the
' global csFehlerzeile, sets it to klModulID plus its own offset, and restores it on every exit,
' so nested calls leave the caller's marker intact.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Gateways.Business
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Text.StringTools
Imports Telbetra.Framework
Imports Telbetra.Framework.Exchange
Imports Telbetra.Construction.Services.Outgoing
Imports Telbetra.Construction.Utility

Module erfz02
    '****************************************************************
	'*  Comment : Unterprogramme fuer Einzelteil-Zeichnung          *
	'*                                                              *
	'*   Datum  : 04.08.93                                          *
	'****************************************************************

    Private Const klModul As Short = 6192
    ''' <summary>
    ''' Base for the csFehlerzeile markers: each routine here adds its own even offset, from 2 to
    ''' 10, so the marker shows which routine was running.
    ''' </summary>
    Private Const klModulID As Integer = 6192000

    ''' <summary>
    ''' Loads the type previews from the service into the shared cache and stores the cache's count
    ''' afterwards in glCacheNrEzTyp(giCacheIdx). EZT_DatenAusCache subtracts one from that number
    ''' to read the same batch back, so zero means nothing has been loaded yet.
    ''' </summary>
    Public Sub EZT_CacheHolen()
        'Holt die Einzelteil-Typ - Eigenschaften in den Cache

        Dim ilAlterFehler As Integer
        ilAlterFehler = csFehlerzeile
        csFehlerzeile = klModulID + 2

        ' Any failure other than ExchangeException is logged here, which leaves glCacheNrEzTyp
        ' unchanged.
        Try

            Dim previews As Window.TypePreviewOut() = Nothing
            Try
                previews = GetTypePreviewService.Execute.GetPreviews
                SingletonBase(Of TypePreviewCache, Lazy(Of TypePreviewCache)).Instance.Add(previews)
                ' Count is taken after Add, so the stored value is one past the zero-based
                ' position that EZT_DatenAusCache reads. If the service call throws, this line is
                ' skipped and the number stays as it was, which callers test for zero.
                glCacheNrEzTyp(giCacheIdx) = SingletonBase(Of TypePreviewCache, Lazy(Of TypePreviewCache)).Instance.Count
            Catch ex As ExchangeException
                ' Service errors are recorded and evaluated through the common error routines
                ' rather than logged, and the method then returns normally.
                ALLG_FEHL_aufnehmen(2, 550, 0, ex.Message, 95, False)
                Dim alterWks As Short = 0
                ALLG_FEHL_auswerten(alterWks)
            End Try

        Catch ex As Exception
            Loggen("Exception in EZT_CacheHolen : " & ex.ToString)
        End Try

        csFehlerzeile = ilAlterFehler
    End Sub

    ''' <summary>
    ''' Looks up psFlgTyp in the cached batch by a case-insensitive match on Number. It copies the
    ''' description, element id and blob to the ByRef outputs, with the blob length in plLg. When no
    ''' entry matches, all outputs keep the values the caller passed in.
    ''' </summary>
    Public Sub EZT_DatenAusCache(ByRef psFlgTyp As String, _
                   ByRef psTypBez As String, _
                   ByRef psElemKen As String, _
                   ByRef plLg As Integer, _
                   ByRef pyPuffer() As Byte, _
                   ByRef pbMitPreistabelle As Boolean, _
                   ByRef psPreisTab As String, _
                   ByRef psPreisPool As String)
        '************************************************************************
        '*  Comment : sucht die Teiletyp-Daten aus den Defaults im Cache        *
        '*                                                                      *
        '*  Datum   : 26.04.94                                                  *
        '************************************************************************

        Dim ilAlterFehler As Integer
        ilAlterFehler = csFehlerzeile
        csFehlerzeile = klModulID + 4

        Try

            Dim ilIndex As Integer
            Dim preview As Window.TypePreviewOut = Nothing
            Dim bGefunden As Boolean

            ' The index is one less than the stored cache number, which matches how EZT_CacheHolen
            ' records Count after Add.
            Dim previews As Window.TypePreviewOut() = SingletonBase(Of TypePreviewCache, Lazy(Of TypePreviewCache)).Instance(glCacheNrEzTyp(giCacheIdx) - 1)

            bGefunden = False
            For ilIndex = 0 To previews.Length - 1
                preview = previews(ilIndex)
                If psFlgTyp.Equals(preview.Number, StringComparison.OrdinalIgnoreCase) Then
                    bGefunden = True
                    Exit For
                End If
            Next

            ' bGefunden guards against a loop that ends without a match, where preview would still
            ' hold the last element examined.
            If bGefunden And (Not preview Is Nothing) Then
                psTypBez = preview.Description
                psElemKen = preview.ElementId
                pyPuffer = preview.GetBlob
                plLg = pyPuffer.Length
                If pbMitPreistabelle Then
                    psPreisPool = preview.PreisPool
                    Try
                        ' Comparing with Nothing tests for the default value of PriceTableId's
                        ' type. That case yields an empty table key, which EZT_ZeigerPreistab
                        ' later maps to pointer 0.
                        If preview.PriceTableId = Nothing Then
                            psPreisTab = String.Empty
                        Else
                            ' Otherwise the price-table key is the Key of the article found by
                            ' that id. If the lookup throws ExchangeException, the error is
                            ' recorded and psPreisTab keeps its incoming value.
                            Dim articleResult As Article.GetBasicArticleByIdResult = GetBasicArticleByIdService.Execute(preview.PriceTableId)
                            psPreisTab = articleResult.Key
                        End If
                    Catch ex As ExchangeException
                        ALLG_FEHL_aufnehmen(2, 550, 0, ex.Message, 95, False)
                        Dim alterWks As Short = 0
                        ALLG_FEHL_auswerten(alterWks)
                    End Try
                End If
            End If

        Catch ex As Exception
            Loggen("Exception in EZT_DatenAusCache : " & ex.ToString)
        End Try

        csFehlerzeile = ilAlterFehler
    End Sub

    ''' <summary>
    ''' Returns the 1-based index of the price table whose trimmed kbez equals the trimmed name, and
    ''' appends a new entry when none matches. A blank name returns 0 without touching the table.
    ''' </summary>
    Public Function EZT_ZeigerPreistab(ByRef psPreisTab As String) As Short
        '**************************************************************
        '*  Comment : liefert Zeiger auf Preistabelle und legt sie an *
        '*                                                            *
        '*  Datum   : 16.08.93                                        *
        '**************************************************************
        Dim ilAlterFehler As Integer
        ilAlterFehler = csFehlerzeile
        csFehlerzeile = klModulID + 6

        Dim SIcl As Short
        Dim hilfprts As String = String.Empty
        EZT_ZeigerPreistab = 0
        hilfprts = Trim(psPreisTab)
        If hilfprts = String.Empty Then
            csFehlerzeile = ilAlterFehler
            Exit Function
        End If
        For SIcl = 1 To SSzprt
            If (Trim(SSpreistab(SIcl).kbez.ToString) = hilfprts) Then
                EZT_ZeigerPreistab = SIcl
                csFehlerzeile = ilAlterFehler
                Exit Function
            End If
        Next
        ' The table grows by one while keeping earlier entries, so indexes already handed out stay
        ' valid. The untrimmed name is stored, which still matches later because comparisons trim
        ' both sides.
        SSzprt = SSzprt + 1
        ReDim Preserve SSpreistab(SSzprt)
        Initialize(SSpreistab)
        SSpreistab(SSzprt).kbez = psPreisTab
        EZT_ZeigerPreistab = SSzprt
        csFehlerzeile = ilAlterFehler
    End Function

    ''' <summary>
    ''' Returns the 1-based index of a part type in SSeinzeltyp. The entry is created on first use
    ''' and, where possible, filled from the cached type defaults.
    ''' </summary>
    Public Function EZT_ZeigerFluegelTyp(ByRef psFlgTyp As String) As Short
        '*************************************************************************
        '*  Comment : liefert Zeiger auf Fluegeltyp und legt ihn an, wenn noetig *
        '*                                                                       *
        '*  Datum   : 05.03.1993                                                 *
        '*************************************************************************
        Dim SIcr As Short
        Dim SIcl As Short
        Dim SIl As Short
        Dim SIr As Short
        Dim SIl2 As Short
        Dim SIst As Short
        Dim ilOff As Short
        Dim bTyp2 As Boolean
        Dim slHilfTyp As String = String.Empty
        Dim slDaten As String = String.Empty
        Dim slTypBez As String = String.Empty
        Dim slPreisTab As String = String.Empty
        Dim slPreisPool As String = String.Empty
        Dim slElemKen As String = String.Empty
        Dim ilLg As Integer
        Dim ilPtr As Short
        Dim ilAlterFehler As Integer
        Dim hilfe() As Byte
        ' --------------------------- Initialisierungen
        ilAlterFehler = csFehlerzeile
        csFehlerzeile = klModulID + 8

        ReDim hilfe(1)
        EZT_ZeigerFluegelTyp = 0
        ' A leading Chr(24) marks an encoded value instead of a name. Characters 2-3 are read with
        ' GetInt16 and returned only when negative; otherwise 0 is returned, and no table lookup
        ' is done.
        If Left(psFlgTyp, 1) = (StringTools.Chr(24)) Then
            If Mid(psFlgTyp, 2, 2) <> "  " Then
                ilPtr = GetInt16(Mid(psFlgTyp, 2, 2))
                If ilPtr < 0 Then
                    EZT_ZeigerFluegelTyp = ilPtr
                End If
            End If
            csFehlerzeile = ilAlterFehler
            Exit Function
        End If
        slHilfTyp = Trim(psFlgTyp)
        For SIcl = 1 To SSztyp
            If (Trim(SSeinzeltyp(SIcl).kbez.ToString) = slHilfTyp) Then
                EZT_ZeigerFluegelTyp = SIcl
                csFehlerzeile = ilAlterFehler
                Exit Function
            End If
        Next
        ' Not found: the trimmed name is appended as a new entry, and its index is the result even
        ' when the defaults below cannot be read.
        SSztyp = SSztyp + 1
        ReDim Preserve SSeinzeltyp(SSztyp)
        Initialize(SSeinzeltyp)
        SSeinzeltyp(SSztyp).kbez = slHilfTyp
        EZT_ZeigerFluegelTyp = SSztyp
        ' When xiProgramm is 2, the new entry keeps only its name and no defaults are loaded.
        If xiProgramm = 2 Then
            csFehlerzeile = ilAlterFehler
            Exit Function
        End If
        '---------   lesen Defaults
        If glCacheNrEzTyp(giCacheIdx) = 0 Then
            ' The cache is loaded once on demand; if it is still empty afterwards, the entry is
            ' left with just its name.
            EZT_CacheHolen()
            If glCacheNrEzTyp(giCacheIdx) = 0 Then
                csFehlerzeile = ilAlterFehler
                Exit Function
            End If
        End If
        ' hilfe is replaced by the blob of the matching preview. When no preview matches, ilLg
        ' stays 0 and the blob parsing below is skipped, which leaves description and element id
        ' empty.
        EZT_DatenAusCache(slHilfTyp, slTypBez, slElemKen, ilLg, hilfe, True, slPreisTab, slPreisPool)
        SSeinzeltyp(SSztyp).sBez = slTypBez
        SSeinzeltyp(SSztyp).sElementKennung = slElemKen
        If ilLg > 0 Then
            '-------   lesen Rang-Tabelle
            SIcr = ALLG_ByteInInteger(1, hilfe)
            ' A zero at byte 3, read with the flag set, selects the first layout: text via
            ' ALLG_ByteInString and table offset 7. Any other value selects the second layout:
            ' text via OemToWideChar and offset 6. SIl2 is added to a marker's position in the
            ' text to reach the table bytes in the blob.
            If ALLG_ByteInInteger(3, hilfe, True) = 0 Then
                bTyp2 = False
                SIl2 = 7
            Else
                bTyp2 = True
                SIl2 = 6
            End If
            SSeinzeltyp(SSztyp).iAnzEbene = ALLG_ByteInInteger(3, hilfe, bTyp2)
            ' A level count above 1000 carries the bMitBS2 flag; for example, 1003 gives bMitBS2
            ' True and 3 levels.
            If SSeinzeltyp(SSztyp).iAnzEbene > 1000 Then
                SSeinzeltyp(SSztyp).bMitBS2 = True
                SSeinzeltyp(SSztyp).iAnzEbene = SSeinzeltyp(SSztyp).iAnzEbene - 1000
            Else
                SSeinzeltyp(SSztyp).bMitBS2 = False
            End If
            SSeinzeltyp(SSztyp).iAnzRang = ALLG_ByteInInteger(5, hilfe, bTyp2)
            If bTyp2 Then
                slDaten = OemToWideChar(hilfe, 6, SIcr - 4, False)   'Angeb
            Else
                ALLG_ByteInString(False, False, slDaten, 13, SIcr - 8, hilfe, 0, True)
            End If         '  Angeb
            ' The CR LF marker ends the description kept in sDaten, and the rank table starts SIl2
            ' past the marker. Without a marker, the whole text is the description and every cell
            ' of the rank table is 1.
            SIst = InStr(slDaten, StringTools.Chr(13) & StringTools.Chr(10))
            If SIst = 0 Then
                SSeinzeltyp(SSztyp).sDaten = slDaten
                For SIl = 1 To SSeinzeltyp(SSztyp).iAnzEbene
                    For SIr = 1 To SSeinzeltyp(SSztyp).iAnzRang
                        SSeinzeltyp(SSztyp).yFeldTab(SIl, SIr) = 1
                    Next SIr
                Next SIl
            Else
                SSeinzeltyp(SSztyp).sDaten = Left(slDaten, SIst - 1)
                SIst = SIst + SIl2
                For SIl = 1 To SSeinzeltyp(SSztyp).iAnzEbene
                    For SIr = 1 To SSeinzeltyp(SSztyp).iAnzRang
                        ' Cells are stored level by level. With the marker at 20, SIl2 = 7 and 3
                        ' ranks, level 2 rank 1 reads byte 27 + 3 + 1 = 31.
                        ilOff = SIst + (SIl - 1) * SSeinzeltyp(SSztyp).iAnzRang + SIr
                        SSeinzeltyp(SSztyp).yFeldTab(SIl, SIr) = ALLG_EinByteAusByte(ilOff, hilfe, bTyp2, 1)
                    Next SIr
                Next SIl
            End If
            '------   lesen StulpMuster-Tabelle
            SIst = InStr(slDaten, StringTools.Chr(10) & StringTools.Chr(10))
            ' This search and the next run over the full text in slDaten, not the shortened
            ' sDaten, so markers after the CR LF are still found. A missing LF LF marker sets
            ' every pattern cell to 0.
            If SIst = 0 Then
                For SIl = 1 To SSeinzeltyp(SSztyp).iAnzEbene
                    For SIr = 1 To SSeinzeltyp(SSztyp).iAnzRang
                        SSeinzeltyp(SSztyp).yStulpMuster(SIl, SIr) = 0
                    Next SIr
                Next SIl
            Else
                SIst = SIst + SIl2
                For SIl = 1 To SSeinzeltyp(SSztyp).iAnzEbene
                    For SIr = 1 To SSeinzeltyp(SSztyp).iAnzRang
                        ilOff = SIst + (SIl - 1) * SSeinzeltyp(SSztyp).iAnzRang + SIr
                        SSeinzeltyp(SSztyp).yStulpMuster(SIl, SIr) = ALLG_EinByteAusByte(ilOff, hilfe, bTyp2, 1)
                    Next SIr
                Next SIl
            End If
            '------   lesen StulpKz-Tabelle
            SIst = InStr(slDaten, StringTools.Chr(13) & StringTools.Chr(13))
            ' The CR CR marker uses the same layout; without it, every code cell is 0.
            If SIst = 0 Then
                For SIl = 1 To SSeinzeltyp(SSztyp).iAnzEbene
                    For SIr = 1 To SSeinzeltyp(SSztyp).iAnzRang
                        SSeinzeltyp(SSztyp).yStulpKz(SIl, SIr) = 0
                    Next SIr
                Next SIl
            Else
                SIst = SIst + SIl2
                For SIl = 1 To SSeinzeltyp(SSztyp).iAnzEbene
                    For SIr = 1 To SSeinzeltyp(SSztyp).iAnzRang
                        ilOff = SIst + (SIl - 1) * SSeinzeltyp(SSztyp).iAnzRang + SIr
                        SSeinzeltyp(SSztyp).yStulpKz(SIl, SIr) = ALLG_EinByteAusByte(ilOff, hilfe, bTyp2, 1)
                    Next SIr
                Next SIl
            End If
            '------   lesen NehmeAusTyp-Kz
            SSeinzeltyp(SSztyp).bNehmeAusTyp = (ALLG_EinByteAusByte(SIcr - 1, hilfe, True) = 1)
            ' The flag is set when either of the two bytes at SIcr-1 and SIcr is 1.
            If Not SSeinzeltyp(SSztyp).bNehmeAusTyp Then
                SSeinzeltyp(SSztyp).bNehmeAusTyp = (ALLG_EinByteAusByte(SIcr, hilfe, True) = 1)
            End If
            ' Blank price-table or pool names give pointer 0 here, since both helpers return 0 for
            ' an empty name.
            SSeinzeltyp(SSztyp).ptrPrtab = EZT_ZeigerPreistab(slPreisTab)
            '--------   lesen prfconatiner-zeiger
            SSeinzeltyp(SSztyp).iPtrPrCon = EZT_ZeigerPrfContainer(slPreisPool)
        End If
        csFehlerzeile = ilAlterFehler
    End Function

    ''' <summary>
    ''' Uses the same find-or-append scheme as EZT_ZeigerPreistab, applied to the pricing-container
    ''' table SSprfcon and its count SSzpc, and returns 0 for a blank name.
    ''' </summary>
    Public Function EZT_ZeigerPrfContainer(ByVal psPrfContainer As String) As Short
        '**************************************************************
        '*  Comment : liefert Zeiger auf Preisfindungscontainer   und *
        '* legt diesen an                                            *
        '*  Datum   :  26.04.94                                       *
        '**************************************************************
        Dim ilAlterFehler As Integer
        ilAlterFehler = csFehlerzeile
        csFehlerzeile = klModulID + 10

        Dim hilfprco As String = String.Empty
        Dim SIcl As Short
        EZT_ZeigerPrfContainer = 0
        hilfprco = Trim(psPrfContainer)
        If (hilfprco = "") Then
            csFehlerzeile = ilAlterFehler
            Exit Function
        End If
        For SIcl = 1 To SSzpc
            If (Trim(SSprfcon(SIcl).sKbez) = hilfprco) Then
                EZT_ZeigerPrfContainer = SIcl
                csFehlerzeile = ilAlterFehler
                Exit Function
            End If
        Next
        SSzpc = SSzpc + 1
        ' Growing with Preserve keeps earlier containers at their indexes, so pointers already
        ' stored in SSeinzeltyp stay valid.
        ReDim Preserve SSprfcon(SSzpc)
        Initialize(SSprfcon)
        SSprfcon(SSzpc).sKbez = psPrfContainer
        EZT_ZeigerPrfContainer = SSzpc
        csFehlerzeile = ilAlterFehler
    End Function

End Module
