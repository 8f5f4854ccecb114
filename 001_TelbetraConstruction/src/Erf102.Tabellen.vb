' Turns fixed-length binary records from a byte buffer into the program's typed tables, one
' routine per record kind, plus a helper that appends a remark text and returns its index. Every
' fill routine follows the same path: it reads ptDkopf.anzahl records starting at ptPkopf.zeiger,
' each ptVkopf.lgtyp bytes long, deserializes each into a scratch UM structure, converts its byte
' fields into numbers, chars or strings, and appends the result at the next 1-based slot of a
' table. Because the buffer header is passed ByRef, the caller sees the advanced zeiger and can
' pass the same header to the next routine for the block that follows. Most routines take their
' table and counter as arguments, while KDIP_fuellePrstab and KDIP_fuelleVsutab grow module-level
' tables and counters instead. Each routine sets csFehlerzeile while it runs and puts the caller's
' value back on normal exit.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Enumerations
Imports Telbetra.Construction.Structures
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.BoolExt

Partial Public Module Erf102
#Region "Kopieren der Datenelemente aus dem Puffer (Deserialisierung)"

#Region "Information (Kode - 601) - Zeigerfunktionen"

    '--------------------------------------------------------------------------
    ' Baut die Zeigerdaten auf
    '--------------------------------------------------------------------------
    '+ Ex:KDIP_zeigerBemerkung
    Public Function KDIP_zeigerBemerkung(ByRef psText As String) As Short
        ' The caller's csFehlerzeile is kept here and written back before returning, so a routine
        ' called from another one leaves the outer routine's value in place once it finishes.
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017056

        KDIP_zeigerBemerkung = 0
        ' A text is stored only if it compares greater than a run of spaces of the same length;
        ' under binary comparison an empty text, a text of only spaces, or a Nothing text (treated
        ' as empty by the VB operator) gives False and the function returns 0. Example: "  A"
        ' against "   " differs first at the third character, where 'A' sorts above the space, so
        ' it is stored.
        If psText > Space(Len(psText)) Then
            BSztext = BSztext + 1
            ' The table grows by one and the text goes to the new top index, so slot 0 is never
            ' filled here and the first stored remark gets index 1.
            ReDim Preserve BSbemerkung(BSztext)
            Utility.Initialize(BSbemerkung)
            BSbemerkung(BSztext).text = psText
            ' The result is the index of the new remark in BSbemerkung; 0 means nothing was
            ' stored, so callers can use 0 as "no remark".
            KDIP_zeigerBemerkung = BSztext
        End If
        csFehlerzeile = iFehlerzeile
    End Function

#End Region

#Region "Bemerkung - Kopfdaten (Kode 602)"

    '--------------------------------------------------------------------------
    ' Daten Vorbereitungen
    '--------------------------------------------------------------------------
    '+ Ex:KDIP_fuellePrstab
    Public Sub KDIP_fuellePrstab(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                 ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017058

        Dim i As Short
        Dim j As Short
        Dim prssatzsize As Integer
        Dim sText As String = String.Empty

        ' A one-element scratch array is used only to ask the structure for its serialized size,
        ' which sizes the byte array each record is copied into.
        Dim _prssatz(0) As UMprssatz
        Utility.Initialize(_prssatz)
        prssatzsize = _prssatz(0).SizeOf()
        ' Runs once per record announced in the data header; with anzahl 0 or negative the loop is
        ' skipped and neither the table, the counter nor zeiger changes.
        For i = 1 To ptDkopf.anzahl
            ' The scratch record is recreated for each pass so no field from the previous record
            ' carries over into the next one.
            ReDim _prssatz(0)
            Utility.Initialize(_prssatz)

            ' In VB the bound is the upper index, so the array holds SizeOf() + 1 bytes; BlockCopy
            ' copies lgtyp bytes from zeiger and throws ArgumentException if lgtyp exceeds that
            ' length or the read runs past the end of pyPuffer, and a shorter lgtyp leaves the
            ' remaining bytes zero.
            Dim bytearray(prssatzsize) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, bytearray, 0, ptVkopf.lgtyp)
            _prssatz(0).Deserialize(bytearray)

            ' Unlike most fill routines, this one appends to the module-level prstab and anzprs,
            ' so repeated calls keep adding after the entries already present.
            anzprs = anzprs + 1
            ReDim Preserve prstab(anzprs)
            ' Initialize receives the whole table after every growth, not just the new slot, so
            ' earlier entries pass through it again on each record.
            Utility.Initialize(prstab)

            ' Numeric fields arrive as byte arrays (.y) in the record and are turned into Short
            ' values field by field.
            prstab(anzprs).kode = ByteBuffer.ToInt16(_prssatz(0).kode.y)
            prstab(anzprs).ax = ByteBuffer.ToInt16(_prssatz(0).ax.y)
            prstab(anzprs).ay = ByteBuffer.ToInt16(_prssatz(0).ay.y)
            prstab(anzprs).ex = ByteBuffer.ToInt16(_prssatz(0).ex.y)
            prstab(anzprs).ey = ByteBuffer.ToInt16(_prssatz(0).ey.y)
            prstab(anzprs).nr1 = ByteBuffer.ToInt16(_prssatz(0).nr1.y)
            prstab(anzprs).nr2 = ByteBuffer.ToInt16(_prssatz(0).nr2.y)
            ' The record stores the two coupling characters at 0 and 1, while the table uses
            ' indexes 1 and 2, hence j - 1.
            For j = 1 To 2
                prstab(anzprs).koppl(j) = StringTools.Chr(_prssatz(0).koppl(j - 1))
            Next
            prstab(anzprs).ident = StringTools.Chr(_prssatz(0).ident)
            For j = 1 To 2
                ' Both system strings are built through the shared sText variable and stored only
                ' after the optional second call below.
                ALLG_ByteInString(sText, 0, 0, (_prssatz(0).kpsys(j - 1)).y)

                ' For material flagged IsAluPlus, the extension bytes sSysErw of the same slot are
                ' also passed to ALLG_ByteInString with sText before the value is stored.
                If CSaftmerk.material.IsAluPlus Then
                    ALLG_ByteInString(True, True, sText, 0, 0, _prssatz(0).sSysErw(j - 1).y)
                End If

                prstab(anzprs).kpsys(j) = sText
            Next
            ' Moves to the next record; CShort throws OverflowException once the sum exceeds the
            ' Short range. Example: zeiger 100, lgtyp 24 and anzahl 3 read at 100, 124 and 148,
            ' and zeiger ends at 172 for the next block.
            ptPkopf.zeiger = CShort(ptPkopf.zeiger + ptVkopf.lgtyp)
        Next
        csFehlerzeile = iFehlerzeile
    End Sub

    '--------------------------------------------------------------------------
    ' Daten Vorbereitungen
    '--------------------------------------------------------------------------
    '+ Ex:KDIP_fuelleBldraster
    Public Sub KDIP_fuelleBldraster(ByRef piAnz As Short, ByRef ptBldraster() As rasterseite, _
                                    ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                    ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017060

        Dim i As Short
        Dim rasterseitesize As Integer
        Dim sText As String = String.Empty
        Dim _rasterseite(0) As UMrasterseite
        Utility.Initialize(_rasterseite)
        rasterseitesize = _rasterseite(0).SizeOf()
        For i = 1 To ptDkopf.anzahl
            ReDim _rasterseite(0)
            Utility.Initialize(_rasterseite)

            Dim bytearray(rasterseitesize) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, bytearray, 0, ptVkopf.lgtyp)
            _rasterseite(0).Deserialize(bytearray)
            ' The counter and the table belong to the caller and must be in step: the new entry
            ' goes to index piAnz after the increment, so a counter lower than the table's upper
            ' bound cuts off the entries above it.
            piAnz = piAnz + 1
            ReDim Preserve ptBldraster(piAnz)
            Utility.Initialize(ptBldraster)

            ptBldraster(piAnz).ax = ByteBuffer.ToInt16(_rasterseite(0).ax.y)
            ptBldraster(piAnz).ay = ByteBuffer.ToInt16(_rasterseite(0).ay.y)
            ptBldraster(piAnz).ex = ByteBuffer.ToInt16(_rasterseite(0).ex.y)
            ptBldraster(piAnz).ey = ByteBuffer.ToInt16(_rasterseite(0).ey.y)
            ' The side marker uses the overload with two extra flags, while most text fields in
            ' this file use the four-argument form.
            ALLG_ByteInString(False, False, sText, 0, 0, _rasterseite(0).ken.y)
            ptBldraster(piAnz).ken = sText
            ' The mpx/mpy, radius and start/end angle values are taken over unchanged as Short; no
            ' arc geometry is worked out here.
            ptBldraster(piAnz).mpx = ByteBuffer.ToInt16(_rasterseite(0).mpx.y)
            ptBldraster(piAnz).mpy = ByteBuffer.ToInt16(_rasterseite(0).mpy.y)
            ptBldraster(piAnz).radius = ByteBuffer.ToInt16(_rasterseite(0).radius.y)
            ptBldraster(piAnz).startwinkel = ByteBuffer.ToInt16(_rasterseite(0).startwinkel.y)
            ptBldraster(piAnz).endwinkel = ByteBuffer.ToInt16(_rasterseite(0).endwinkel.y)
            ' The single-byte priority field becomes one character through StringTools.Chr.
            ptBldraster(piAnz).vorrang = StringTools.Chr(_rasterseite(0).vorrang)
            ptPkopf.zeiger = CShort(ptPkopf.zeiger + ptVkopf.lgtyp)
        Next
        csFehlerzeile = iFehlerzeile
    End Sub

    '--------------------------------------------------------------------------
    ' Daten Vorbereitungen
    '--------------------------------------------------------------------------
    '+ Ex:KDIP_fuelleVbldrutab
    Public Sub KDIP_fuelleVbldrutab(ByRef piAnz As Short, ByRef ptVbldrutab() As utlg, _
                                    ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                    ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017062

        Dim i As Short
        Dim j As Short
        Dim utlgsize As Integer
        Dim sText As String = String.Empty
        Dim _utlg(0) As UMutlg
        Utility.Initialize(_utlg)
        utlgsize = _utlg(0).SizeOf()
        For i = 1 To ptDkopf.anzahl
            ReDim _utlg(0)
            Utility.Initialize(_utlg)

            Dim bytearray(utlgsize) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, bytearray, 0, ptVkopf.lgtyp)
            _utlg(0).Deserialize(bytearray)

            piAnz = piAnz + 1
            ReDim Preserve ptVbldrutab(piAnz)
            Utility.Initialize(ptVbldrutab)

            ptVbldrutab(piAnz).kennung = StringTools.Chr(_utlg(0).kennung)
            ' The five bldrnr values come from record slots 0 to 4 and land in table slots 1 to 5.
            For j = 1 To 5
                ptVbldrutab(piAnz).bldrnr(j) = ByteBuffer.ToInt16(_utlg(0).bldrnr(j - 1).y)
            Next
            ptVbldrutab(piAnz).eax = ByteBuffer.ToInt16(_utlg(0).eax.y)
            ptVbldrutab(piAnz).eay = ByteBuffer.ToInt16(_utlg(0).eay.y)
            ptVbldrutab(piAnz).sperre = StringTools.Chr(_utlg(0).sperre)
            ALLG_ByteInString(sText, 0, 0, _utlg(0).eingabe.y)
            ptVbldrutab(piAnz).eingabe = sText
            ' wert is read as a Single from its bytes, unlike the Short fields around it.
            ptVbldrutab(piAnz).wert = ByteBuffer.ToSingle(_utlg(0).wert.y)
            ptVbldrutab(piAnz).koord1 = ByteBuffer.ToInt16(_utlg(0).koord1.y)
            ptVbldrutab(piAnz).koord2 = ByteBuffer.ToInt16(_utlg(0).koord2.y)
            ' kennung is a Char matched against Char literals, so only the exact upper-case
            ' letters O and U get m_x; for any other value m_x is not assigned here.
            Select Case ptVbldrutab(piAnz).kennung
                Case "O"c, "U"c
                    ' m_x is the midpoint of koord1 and koord2; "/" yields a Double and CShort
                    ' rounds halves to even. Example: koord1 10 and koord2 23 give 10 + 6.5 =
                    ' 16.5, stored as 16; koord2 25 gives 17.5, stored as 18.
                    ptVbldrutab(piAnz).m_x = CShort(ptVbldrutab(piAnz).koord1 + (ptVbldrutab(piAnz).koord2 - ptVbldrutab(piAnz).koord1) / 2)
                Case Else

            End Select
            ptPkopf.zeiger = CShort(ptPkopf.zeiger + ptVkopf.lgtyp)
        Next
        csFehlerzeile = iFehlerzeile
    End Sub

    '--------------------------------------------------------------------------
    ' Daten Vorbereitungen
    '--------------------------------------------------------------------------
    '+ Ex:KDIP_fuelleVlutab
    Public Sub KDIP_fuelleVlutab(ByRef piAnz As Short, ByRef ptVlutab() As lufteingabe, _
                                 ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                 ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017064

        Dim i As Short
        Dim lufteingabesize As Integer
        Dim sText As String = String.Empty
        Dim _lufteingabe(0) As UMlufteingabe
        Utility.Initialize(_lufteingabe)
        lufteingabesize = _lufteingabe(0).SizeOf()
        ' Only the two entry positions and the input text are taken from each record; every other
        ' field of the new entry is left as Initialize leaves it.
        For i = 1 To ptDkopf.anzahl
            ReDim _lufteingabe(0)
            Utility.Initialize(_lufteingabe)

            Dim bytearray(lufteingabesize) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, bytearray, 0, ptVkopf.lgtyp)
            _lufteingabe(0).Deserialize(bytearray)

            piAnz = piAnz + 1
            ReDim Preserve ptVlutab(piAnz)
            Utility.Initialize(ptVlutab)

            ' eax/eay are Short values read from the record, as in the other input tables here.
            ptVlutab(piAnz).eax = ByteBuffer.ToInt16(_lufteingabe(0).eax.y)
            ptVlutab(piAnz).eay = ByteBuffer.ToInt16(_lufteingabe(0).eay.y)
            ALLG_ByteInString(sText, 0, 0, _lufteingabe(0).eingabe.y)
            ptVlutab(piAnz).eingabe = sText
            ptPkopf.zeiger = CShort(ptPkopf.zeiger + ptVkopf.lgtyp)
        Next
        csFehlerzeile = iFehlerzeile
    End Sub

    '--------------------------------------------------------------------------
    ' Daten Vorbereitungen
    '--------------------------------------------------------------------------
    '+ Ex:KDIP_fuelleVprutab
    Public Sub KDIP_fuelleVprutab(ByRef piAnz As Short, ByRef ptTab() As prsutlg, _
                                  ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                  ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017066

        Dim i As Short
        Dim prsutlgsize As Integer
        Dim sText As String = String.Empty
        Dim _prsutlg(0) As UMprsutlg
        Utility.Initialize(_prsutlg)
        prsutlgsize = _prsutlg(0).SizeOf()
        For i = 1 To ptDkopf.anzahl
            ReDim _prsutlg(0)
            Utility.Initialize(_prsutlg)

            Dim bytearray(prsutlgsize) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, bytearray, 0, ptVkopf.lgtyp)
            _prsutlg(0).Deserialize(bytearray)

            piAnz = piAnz + 1
            ReDim Preserve ptTab(piAnz)
            Utility.Initialize(ptTab)

            ' The record carries two matching groups of coordinate, type, feature, marker and
            ' number, each copied into the field with the same suffix.
            ptTab(piAnz).koord1 = ByteBuffer.ToInt16(_prsutlg(0).koord1.y)
            ptTab(piAnz).typ1 = StringTools.Chr(_prsutlg(0).typ1)
            ptTab(piAnz).merkmal1 = StringTools.Chr(_prsutlg(0).merkmal1)
            ptTab(piAnz).ken1 = StringTools.Chr(_prsutlg(0).ken1)
            ptTab(piAnz).nr1 = ByteBuffer.ToInt16(_prsutlg(0).nr1.y)
            ptTab(piAnz).koord2 = ByteBuffer.ToInt16(_prsutlg(0).koord2.y)
            ptTab(piAnz).typ2 = StringTools.Chr(_prsutlg(0).typ2)
            ptTab(piAnz).merkmal2 = StringTools.Chr(_prsutlg(0).merkmal2)
            ptTab(piAnz).ken2 = StringTools.Chr(_prsutlg(0).ken2)
            ptTab(piAnz).nr2 = ByteBuffer.ToInt16(_prsutlg(0).nr2.y)
            ptTab(piAnz).teilung = StringTools.Chr(_prsutlg(0).teilung)
            ptTab(piAnz).eax = ByteBuffer.ToInt16(_prsutlg(0).eax.y)
            ptTab(piAnz).eay = ByteBuffer.ToInt16(_prsutlg(0).eay.y)
            ' The input text goes through the shared sText and is copied into the entry before
            ' sText is reused.
            ALLG_ByteInString(sText, 0, 0, _prsutlg(0).eingabe.y)
            ptTab(piAnz).eingabe = sText
            ptTab(piAnz).sperre = StringTools.Chr(_prsutlg(0).sperre)
            ' wert is decoded as a Single, as in KDIP_fuelleVbldrutab.
            ptTab(piAnz).wert = ByteBuffer.ToSingle(_prsutlg(0).wert.y)
            ptPkopf.zeiger = CShort(ptPkopf.zeiger + ptVkopf.lgtyp)
        Next
        csFehlerzeile = iFehlerzeile
    End Sub

    '--------------------------------------------------------------------------
    ' Daten Vorbereitungen
    '--------------------------------------------------------------------------
    '+ Ex:KDIP_fuelleVsutab
    Public Sub KDIP_fuelleVsutab(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                 ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017068

        Dim x As Short
        Dim i As Short
        Dim j As Short
        Dim schrutlgsize As Integer
        Dim sText As String = String.Empty

        Dim _schrutlg(0) As UMschrutlg
        Utility.Initialize(_schrutlg)
        schrutlgsize = _schrutlg(0).SizeOf()
        For i = 1 To ptDkopf.anzahl
            ReDim _schrutlg(0)
            Utility.Initialize(_schrutlg)

            Dim bytearray(schrutlgsize) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, bytearray, 0, ptVkopf.lgtyp)
            _schrutlg(0).Deserialize(bytearray)

            ' This routine appends to the module-level vsutab and CSanzschr instead of taking a
            ' table and counter as parameters.
            CSanzschr = CSanzschr + 1
            ReDim Preserve vsutab(CSanzschr)
            Utility.Initialize(vsutab)

            vsutab(CSanzschr).snr = ByteBuffer.ToInt16(_schrutlg(0).snr.y)
            ' Both corners use 0-based indexes on both sides, unlike the inner arrays below, which
            ' are 1-based in the table.
            For j = 0 To 1
                vsutab(CSanzschr).ecke(j).enr = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).enr.y)
                vsutab(CSanzschr).ecke(j).eckax = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).eckax.y)
                vsutab(CSanzschr).ecke(j).eckay = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).eckay.y)
                ALLG_ByteInString(False, False, sText, 0, 0, _schrutlg(0).ecke(j).erftyp.y)
                vsutab(CSanzschr).ecke(j).erftyp = sText
                vsutab(CSanzschr).ecke(j).anzein = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).anzein.y)
                ' smit, mass and para read record slots from 0 and write table slots from 1, hence
                ' x - 1.
                For x = 1 To 2
                    vsutab(CSanzschr).ecke(j).smit(x) = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).smit(x - 1).y)
                Next
                For x = 1 To 3
                    ' Each of the three measure texts goes through the shared sText and is copied
                    ' into the table before the next call.
                    ALLG_ByteInString(sText, 0, 0, _schrutlg(0).ecke(j).mass(x - 1).y)
                    vsutab(CSanzschr).ecke(j).mass(x) = sText
                Next
                vsutab(CSanzschr).ecke(j).weax = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).weax.y)
                vsutab(CSanzschr).ecke(j).weay = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).weay.y)
                vsutab(CSanzschr).ecke(j).wsw = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).wsw.y)
                vsutab(CSanzschr).ecke(j).wew = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).wew.y)
                vsutab(CSanzschr).ecke(j).bznr = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).bznr.y)
                vsutab(CSanzschr).ecke(j).berechnung = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).berechnung.y)
                vsutab(CSanzschr).ecke(j).bezug = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).bezug.y)
                vsutab(CSanzschr).ecke(j).offset = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).offset.y)
                vsutab(CSanzschr).ecke(j).richtungAX = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).richtungAX.y)
                vsutab(CSanzschr).ecke(j).richtungY = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).richtungY.y)
                vsutab(CSanzschr).ecke(j).anzpara = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).anzpara.y)
                ' The five para values follow the same shift: record 0 to 4 into table 1 to 5;
                ' anzpara is copied as stored and does not limit this loop.
                For x = 1 To 5
                    vsutab(CSanzschr).ecke(j).para(x) = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).para(x - 1).y)
                Next
                vsutab(CSanzschr).ecke(j).pausw = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).pausw.y)
            Next
            ' The pointer moves by lgtyp once per record, after both corners have been read.
            ptPkopf.zeiger = CShort(ptPkopf.zeiger + ptVkopf.lgtyp)
        Next
        csFehlerzeile = iFehlerzeile
    End Sub

    '--------------------------------------------------------------------------
    ' Daten Vorbereitungen
    '--------------------------------------------------------------------------
    '+ Ex:KDIP_fuelleWinktab
    Public Sub KDIP_fuelleWinktab(ByRef piAnz As Short, ByRef ptWinktab() As winkeleingabe, _
                                  ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                  ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017070

        Dim i As Short
        Dim winkeleingabesize As Integer
        Dim sText As String = String.Empty
        Dim _winkeleingabe(0) As UMwinkeleingabe
        Utility.Initialize(_winkeleingabe)
        winkeleingabesize = _winkeleingabe(0).SizeOf()
        For i = 1 To ptDkopf.anzahl
            ReDim _winkeleingabe(0)
            Utility.Initialize(_winkeleingabe)

            Dim bytearray(winkeleingabesize) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, bytearray, 0, ptVkopf.lgtyp)
            _winkeleingabe(0).Deserialize(bytearray)

            piAnz = piAnz + 1
            ReDim Preserve ptWinktab(piAnz)
            Utility.Initialize(ptWinktab)

            ' The fields are copied in the record's order; berechtyp and sperre are single
            ' characters, the rest Short except plwink.
            ptWinktab(piAnz).bldrnr = ByteBuffer.ToInt16(_winkeleingabe(0).bldrnr.y)
            ptWinktab(piAnz).berechtyp = StringTools.Chr(_winkeleingabe(0).berechtyp)
            ptWinktab(piAnz).eax = ByteBuffer.ToInt16(_winkeleingabe(0).eax.y)
            ptWinktab(piAnz).eay = ByteBuffer.ToInt16(_winkeleingabe(0).eay.y)
            ALLG_ByteInString(sText, 0, 0, _winkeleingabe(0).eingabe.y)
            ptWinktab(piAnz).eingabe = sText
            ptWinktab(piAnz).sperre = StringTools.Chr(_winkeleingabe(0).sperre)
            ' plwink is the only Single in this record and is read with ToSingle.
            ptWinktab(piAnz).plwink = ByteBuffer.ToSingle(_winkeleingabe(0).plwink.y)
            ptWinktab(piAnz).mpx = ByteBuffer.ToInt16(_winkeleingabe(0).mpx.y)
            ptWinktab(piAnz).mpy = ByteBuffer.ToInt16(_winkeleingabe(0).mpy.y)
            ptWinktab(piAnz).awi = ByteBuffer.ToInt16(_winkeleingabe(0).awi.y)
            ptWinktab(piAnz).ewi = ByteBuffer.ToInt16(_winkeleingabe(0).ewi.y)
            ptPkopf.zeiger = CShort(ptPkopf.zeiger + ptVkopf.lgtyp)
        Next
        csFehlerzeile = iFehlerzeile
    End Sub

    '--------------------------------------------------------------------------
    ' Daten Vorbereitungen
    '--------------------------------------------------------------------------
    '+ Ex:KDIP_fuelleBogentab
    Public Sub KDIP_fuelleBogentab(ByRef piAnz As Short, ByRef ptBogentab() As bogeneingabe, _
                                   ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                   ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017072

        Dim i As Short
        Dim j As Short
        Dim bogeneingabesize As Integer
        Dim sText As String = String.Empty
        Dim _bogeneingabe(0) As UMbogeneingabe
        Utility.Initialize(_bogeneingabe)
        bogeneingabesize = _bogeneingabe(0).SizeOf()
        For i = 1 To ptDkopf.anzahl
            ReDim _bogeneingabe(0)
            Utility.Initialize(_bogeneingabe)

            Dim bytearray(bogeneingabesize) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, bytearray, 0, ptVkopf.lgtyp)
            _bogeneingabe(0).Deserialize(bytearray)

            piAnz = piAnz + 1
            ReDim Preserve ptBogentab(piAnz)
            Utility.Initialize(ptBogentab)

            ptBogentab(piAnz).bldrnr = ByteBuffer.ToInt16(_bogeneingabe(0).bldrnr.y)
            ptBogentab(piAnz).eax = ByteBuffer.ToInt16(_bogeneingabe(0).eax.y)
            ptBogentab(piAnz).eay = ByteBuffer.ToInt16(_bogeneingabe(0).eay.y)
            ' Unlike the other numeric fields, radius is not converted: its bytes go straight into
            ' the entry's radius.y byte array, so the table keeps the serialized form.
            ALLG_ByteInByte(1, 0, _bogeneingabe(0).radius.y, ptBogentab(piAnz).radius.y)
            ALLG_ByteInString(sText, 0, 0, _bogeneingabe(0).stich.y)
            ptBogentab(piAnz).stich = sText
            ' The two k3p texts come from record slots 0 and 1 and go to table slots 1 and 2.
            For j = 1 To 2
                ALLG_ByteInString(sText, 0, 0, _bogeneingabe(0).k3p(j - 1).y)
                ptBogentab(piAnz).k3p(j) = sText
            Next
            ptBogentab(piAnz).bax = ByteBuffer.ToInt16(_bogeneingabe(0).bax.y)
            ptBogentab(piAnz).bay = ByteBuffer.ToInt16(_bogeneingabe(0).bay.y)
            ptBogentab(piAnz).bex = ByteBuffer.ToInt16(_bogeneingabe(0).bex.y)
            ptBogentab(piAnz).bey = ByteBuffer.ToInt16(_bogeneingabe(0).bey.y)
            ' As in every fill routine, zeiger ends just past the last record read, ready for the
            ' next block in the buffer.
            ptPkopf.zeiger = CShort(ptPkopf.zeiger + ptVkopf.lgtyp)
        Next
        csFehlerzeile = iFehlerzeile
    End Sub

#End Region

#End Region
End Module
