Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Model
Imports System.Math
Imports System.Xml.Serialization
Imports Telbetra.Construction.Data
Imports Telbetra.Construction.Text.StringTools
Imports Telbetra.Construction.IO
Imports Telbetra.Framework.Interop
Imports Telbetra.Framework.Interop.Win32

Partial Public Module erf110n
    ''' <summary>
    ''' Loads the list behind the fixed selectors below. For every "F1zeile" record it grows ptSys
    ''' by one slot and hands the record body to STDK_F1RolladenSysteme_F1zeile. piAnzS is not
    ''' reset, so new rows append after those already present: starting at 0, the first record lands
    ''' in ptSys(1), and the upper bound of ptSys ends equal to the final count.
    ''' </summary>
    Public Sub STDK_F1RolladenSysteme(ByRef piAnzS As Int16, ByRef ptSys() As Types.F1KunstDaten)
        '---------------------------------------------------------------------------------------
        ' Datum : 21.09.2005
        '---------------------------------------------------------------------------------------
        Const CsBezug As Int32 = 36
        Const CsIndex As Int32 = 258
        Const CsOffset As Int32 = 0

        Dim psSNummer As String
        Dim pbSperre As Int16
        Dim piWert As Int16
        Dim pePosNr As String
        Dim csSatzArt As String
        Dim sTmp As String

        Dim psWert1 As String
        Dim psWert2 As String


        ' The caller's error-line marker is saved here and put back both on the early return after
        ' a failed open and at the normal end, so the caller gets its own marker back.
        Dim csSave As Int32 : csSave = csFehlerzeile
        csFehlerzeile = 6023076

        psSNummer = String.Empty
        csSatzArt = String.Empty
        pePosNr = String.Empty
        sTmp = String.Empty

        Dim psTmpKey(1) As String
        Initialize(psTmpKey, String.Empty)

        ' No key parameters are added, so the open depends only on the fixed selectors. psSNummer
        ' receives the value later passed to STDK_Service_Close, and pbSperre receives the status
        ' checked next.
        STDK_Service_Open(CsBezug, CsIndex, String.Empty, piWert, psTmpKey, psSNummer, pbSperre, CsOffset, "", "")

        ' On a non-zero status the error is logged with that status. When xiProgramm is 1 and
        ' xbLesenPos is set, a second entry with first argument 4 is logged as well. Nothing is
        ' read, and piAnzS and ptSys stay unchanged.
        If pbSperre <> 0 Then
            ALLG_FEHL_aufnehmen(2, 1009, 12, String.Empty, pbSperre, False)
            If xiProgramm = 1 And xbLesenPos Then ALLG_FEHL_aufnehmen(4, 1009, 12, String.Empty, pbSperre, False)
            csFehlerzeile = csSave
            Exit Sub
        End If

        ' Lines other than "F1zeile" openers are skipped. The row reader consumes everything up to
        ' its "/F1zeile" closer from the same input, so this loop resumes at the next top-level
        ' line.
        Do Until EOF_C()
            pePosNr = Input_C()
            STDK_HoleDaten(pePosNr, csSatzArt, sTmp)

            If csSatzArt = "F1zeile" Then
                piAnzS = piAnzS + 1
                ' ReDim Preserve keeps the existing rows, and the called reader fills the new slot
                ' through piAnzS.
                ReDim Preserve ptSys(piAnzS)
                Initialize(ptSys)
                STDK_F1RolladenSysteme_F1zeile(piAnzS, ptSys)
            End If
        Loop

        STDK_Service_Close(psSNummer)
        csFehlerzeile = csSave
    End Sub

    ''' <summary>
    ''' Fills sKbez and sBez of row piAnzS from the "Kbez" and "Bez" keys until "/F1zeile". A
    ''' repeated key overwrites the earlier value. If the input ends before the closer, the row
    ''' keeps whatever was read so far.
    ''' </summary>
    Public Sub STDK_F1RolladenSysteme_F1zeile(ByRef piAnzS As Int16, ByRef ptSys() As Types.F1KunstDaten)
        '---------------------------------------------------------------------------------------
        ' Datum : 21.09.2005
        '---------------------------------------------------------------------------------------

        Dim csSatzArt As String
        Dim sTmp As String
        Dim pePosNr As String

        Dim csSave As Int32 : csSave = csFehlerzeile
        csFehlerzeile = 6023078

        csSatzArt = String.Empty
        sTmp = String.Empty
        pePosNr = String.Empty
        Do Until EOF_C()
            sTmp = Input_C()

            ' Here the raw line is in sTmp and the value comes back in pePosNr, the reverse of how
            ' the outer loop uses these names.
            STDK_HoleDaten(sTmp, csSatzArt, pePosNr)

            If csSatzArt = "Kbez" Then
                ptSys(piAnzS).sKbez = pePosNr
            ElseIf csSatzArt = "Bez" Then
                ptSys(piAnzS).sBez = pePosNr
            ElseIf csSatzArt = "/F1zeile" Then
                Exit Do
            End If
        Loop
        csFehlerzeile = csSave
    End Sub

    ''' <summary>
    ''' Follows the same pattern as STDK_F1RolladenSysteme, but psLage is forwarded to the service
    ''' open. Each row may also add entries to the shared psAktiv list, whose count piAnzA carries
    ''' over across calls just as piAnzS does.
    ''' </summary>
    Public Sub STDK_F1SprossenVarianten(ByRef psLage As String, ByRef piAnzS As Int16, ByRef ptDaten() As Types.F1KunstDaten, ByRef piAnzA As Int16, ByRef psAktiv() As String)
        '---------------------------------------------------------------------------------------
        ' Datum : 19.08.2005
        '---------------------------------------------------------------------------------------

        Const CsBezug As Int32 = 33
        Const CsIndex As Int32 = 2050
        Const CsOffset As Int32 = 0

        Dim psSNummer As String
        Dim pbSperre As Int16
        Dim piWert As Int16
        Dim pePosNr As String
        Dim csSatzArt As String
        Dim sTmp As String

        Dim psWert1 As String
        Dim psWert2 As String

        Dim csSave As Int32 : csSave = csFehlerzeile
        csFehlerzeile = 6023080

        psSNummer = String.Empty
        csSatzArt = String.Empty
        pePosNr = String.Empty
        sTmp = String.Empty

        Dim psTmpKey(1) As String
        Initialize(psTmpKey, String.Empty)

        STDK_Service_Open(CsBezug, CsIndex, String.Empty, piWert, psTmpKey, psSNummer, pbSperre, CsOffset, psLage, "")

        ' The failure path logs with its own error number and returns before any input is read,
        ' leaving all four ByRef outputs untouched.
        If pbSperre <> 0 Then
            ALLG_FEHL_aufnehmen(2, 1003, 12, String.Empty, pbSperre, False)
            If xiProgramm = 1 And xbLesenPos Then ALLG_FEHL_aufnehmen(4, 1003, 12, String.Empty, pbSperre, False)
            csFehlerzeile = csSave
            Exit Sub
        End If

        Do Until EOF_C()
            pePosNr = Input_C()
            STDK_HoleDaten(pePosNr, csSatzArt, sTmp)

            If csSatzArt = "F1zeile" Then
                piAnzS = piAnzS + 1
                ReDim Preserve ptDaten(piAnzS)
                Initialize(ptDaten)
                STDK_F1SprossenVarianten_F1zeile(piAnzS, ptDaten, piAnzA, psAktiv)
            End If
        Loop

        STDK_Service_Close(psSNummer)
        csFehlerzeile = csSave
    End Sub
    Public Sub STDK_F1SprossenVarianten_F1zeile(ByRef piAnzS As Int16,
                                                    ByRef ptDaten() As Types.F1KunstDaten,
                                                    ByRef piAnzA As Int16,
                                                    ByRef psAktiv() As String)
        '---------------------------------------------------------------------------------------
        ' Datum : 19.08.2005
        '---------------------------------------------------------------------------------------

        Dim csSatzArt As String
        Dim sTmp As String
        Dim pePosNr As String

        Dim csSave As Int32 : csSave = csFehlerzeile
        csFehlerzeile = 6023082

        csSatzArt = String.Empty
        sTmp = String.Empty
        pePosNr = String.Empty
        Do Until EOF_C()
            sTmp = Input_C()

            STDK_HoleDaten(sTmp, csSatzArt, pePosNr)

            ' Keys not listed here are ignored.
            Select Case csSatzArt
                Case "VarNr"
                    ptDaten(piAnzS).sKbez = pePosNr
                ' Only one of "Bez" and "Drucktext" fills sBez, chosen by
                ' gtBenutzer.bDrucktexteF1, so the result does not depend on which of the two keys
                ' comes first in the record.
                Case "Bez"
                    If gtBenutzer.bDrucktexteF1 = False Then ptDaten(piAnzS).sBez = pePosNr
                Case "Drucktext"
                    If gtBenutzer.bDrucktexteF1 Then ptDaten(piAnzS).sBez = pePosNr
                Case "Typ"
                    ptDaten(piAnzS).sSonder = pePosNr
                Case "Lage"
                    ' Maps the value as 3 minus Val: "1" gives 2, "3" gives 0, and non-numeric
                    ' text gives Val 0 and so 3. A value of 4 or more makes the result negative,
                    ' which CByte rejects with an OverflowException.
                    ptDaten(piAnzS).yLageVerw = CByte(3 - Val(pePosNr))
                Case "ListeAktiv"
                    ' Records where this row's entries will start in psAktiv before the list
                    ' reader appends them. With piAnzA at 4 and three "zul" lines, iPtr becomes 5
                    ' and iAnz 3, the entries occupy psAktiv(5) to psAktiv(7), and piAnzA ends at
                    ' 7.
                    ptDaten(piAnzS).iAnz = 0
                    ptDaten(piAnzS).iPtr = piAnzA + 1
                    STDK_F1zeile_ListeAktiv(piAnzS, ptDaten, piAnzA, psAktiv)
                Case "/F1zeile"
                    Exit Do
            End Select
        Loop
        csFehlerzeile = csSave
    End Sub

    ''' <summary>
    ''' Loads rows behind its own fixed selectors, appending one ptDaten slot per "F1zeile" record
    ''' as the other list loaders do. Its rows get no psAktiv entries.
    ''' </summary>
    Public Sub STDK_F1StulpVariante(ByRef piAnzS As Int16, ByRef ptDaten() As Types.F1KunstDaten)
        '---------------------------------------------------------------------------------------
        ' Datum : 23.08.2005
        '---------------------------------------------------------------------------------------

        Const CsBezug As Int32 = 37
        Const CsIndex As Int32 = 2
        Const CsOffset As Int32 = 0

        Dim psSNummer As String
        Dim pbSperre As Int16
        Dim piWert As Int16
        Dim pePosNr As String
        Dim csSatzArt As String
        Dim sTmp As String

        Dim psWert1 As String
        Dim psWert2 As String

        Dim csSave As Int32 : csSave = csFehlerzeile
        csFehlerzeile = 6023084

        psSNummer = String.Empty
        csSatzArt = String.Empty
        pePosNr = String.Empty
        sTmp = String.Empty

        Dim psTmpKey(1) As String
        Initialize(psTmpKey, String.Empty)

        STDK_Service_Open(CsBezug, CsIndex, String.Empty, piWert, psTmpKey, psSNummer, pbSperre, CsOffset, "", "")

        ' On failure it logs with its own error number and returns without reading.
        If pbSperre <> 0 Then
            ALLG_FEHL_aufnehmen(2, 2002, 12, String.Empty, pbSperre, False)
            If xiProgramm = 1 And xbLesenPos Then ALLG_FEHL_aufnehmen(4, 2002, 12, String.Empty, pbSperre, False)
            csFehlerzeile = csSave
            Exit Sub
        End If

        Do Until EOF_C()
            pePosNr = Input_C()
            STDK_HoleDaten(pePosNr, csSatzArt, sTmp)

            If csSatzArt = "F1zeile" Then
                piAnzS = piAnzS + 1
                ReDim Preserve ptDaten(piAnzS)
                Initialize(ptDaten)
                STDK_F1StulpVariante_F1zeile(piAnzS, ptDaten)
            End If
        Loop

        STDK_Service_Close(psSNummer)
        csFehlerzeile = csSave
    End Sub
    Public Sub STDK_F1StulpVariante_F1zeile(ByRef piAnzS As Int16, ByRef ptDaten() As Types.F1KunstDaten)
        '---------------------------------------------------------------------------------------
        ' Datum : 23.08.2005
        '---------------------------------------------------------------------------------------

        Dim csSatzArt As String
        Dim sTmp As String
        Dim pePosNr As String

        Dim csSave As Int32 : csSave = csFehlerzeile
        csFehlerzeile = 6023086

        csSatzArt = String.Empty
        sTmp = String.Empty
        pePosNr = String.Empty

        Do Until EOF_C()
            sTmp = Input_C()
            STDK_HoleDaten(sTmp, csSatzArt, pePosNr)

            ' FlgSystem goes to sSonder, VarNr to sKbez and StulpBez to sBez. A later duplicate
            ' overwrites the earlier value.
            Select Case csSatzArt
                Case "FlgSystem"
                    ptDaten(piAnzS).sSonder = pePosNr
                Case "VarNr"
                    ptDaten(piAnzS).sKbez = pePosNr
                Case "StulpBez"
                    ptDaten(piAnzS).sBez = pePosNr
                Case "/F1zeile"
                    Exit Do
            End Select
        Loop
        csFehlerzeile = csSave
    End Sub
    ''' <summary>
    ''' Appends every "zul" value of the current ListeAktiv block to the shared psAktiv array and
    ''' counts it in iAnz of row piAnzS, stopping at "/ListeAktiv". The caller must reset iAnz and
    ''' set iPtr first, because this routine only increments iAnz and never touches iPtr. An empty
    ''' block leaves iAnz at 0 and piAnzA unchanged.
    ''' </summary>
    Public Sub STDK_F1zeile_ListeAktiv(ByRef piAnzS As Int16, ByRef ptDaten() As Types.F1KunstDaten, ByRef piAnzA As Int16, ByRef psAktiv() As String)
        '---------------------------------------------------------------------------------------
        ' Datum : 19.08.2005
        '---------------------------------------------------------------------------------------

        Dim csSatzArt As String
        Dim sTmp As String
        Dim pePosNr As String

        Dim csSave As Int32 : csSave = csFehlerzeile
        csFehlerzeile = 6023088

        csSatzArt = String.Empty
        sTmp = String.Empty
        pePosNr = String.Empty
        Do Until EOF_C()
            sTmp = Input_C()

            STDK_HoleDaten(sTmp, csSatzArt, pePosNr)

            If csSatzArt = "zul" Then ' besonderer Satzteil für F1 - wegen Datenhaltung etwas anders als normale Sätze
                ptDaten(piAnzS).iAnz = ptDaten(piAnzS).iAnz + 1
                piAnzA = piAnzA + 1
                ' psAktiv grows by one slot per value, so its upper bound equals piAnzA once this
                ' value is stored.
                ReDim Preserve psAktiv(piAnzA)
                Initialize(psAktiv, String.Empty)
                psAktiv(piAnzA) = pePosNr
            ElseIf csSatzArt = "/ListeAktiv" Then
                Exit Do
            End If
        Loop
        csFehlerzeile = csSave
    End Sub

    ''' <summary>
    ''' Unlike the other loaders, this routine does not grow ptDaten itself. It only numbers the
    ''' "F1zeile" records with piOrdner, while the row reader adds one row per "Kbez" line, so one
    ''' record can produce several rows. psProfArt is forwarded as the last argument of the open.
    ''' </summary>
    Public Sub STDK_F1Zusatzprofil(ByRef psProfArt As String, ByRef piAnzS As Int16, ByRef ptDaten() As Types.F1KunstDaten, ByRef piAnzA As Int16, ByRef psAktiv() As String)
        '---------------------------------------------------------------------------------------
        ' Datum : 23.08.2005
        '---------------------------------------------------------------------------------------

        Const CsBezug As Int32 = 35
        Const CsIndex As Int32 = 34
        Const CsOffset As Int32 = 0

        Dim psSNummer As String
        Dim pbSperre As Int16
        Dim piWert As Int16
        Dim pePosNr As String
        Dim csSatzArt As String
        Dim sTmp As String

        Dim psWert1 As String
        Dim psWert2 As String

        Dim piOrdner As Int16

        Dim csSave As Int32 : csSave = csFehlerzeile
        csFehlerzeile = 6023090

        psSNummer = String.Empty
        csSatzArt = String.Empty
        pePosNr = String.Empty
        sTmp = String.Empty

        Dim psTmpKey(1) As String
        Initialize(psTmpKey, String.Empty)

        STDK_Service_Open(CsBezug, CsIndex, String.Empty, piWert, psTmpKey, psSNummer, pbSperre, CsOffset, "", psProfArt)

        If pbSperre <> 0 Then
            ALLG_FEHL_aufnehmen(2, 7001, 12, String.Empty, pbSperre, False)
            If xiProgramm = 1 And xbLesenPos Then ALLG_FEHL_aufnehmen(4, 7001, 12, String.Empty, pbSperre, False)
            csFehlerzeile = csSave
            Exit Sub
        End If

        Do Until EOF_C()
            pePosNr = Input_C()
            STDK_HoleDaten(pePosNr, csSatzArt, sTmp)

            If csSatzArt = "F1zeile" Then
                ' piOrdner is local and starts at 0, so the first record of each call is number 1.
                ' The numbering does not continue across calls, even though piAnzS does.
                piOrdner = piOrdner + 1
                STDK_F1Zusatzprofil_F1zeile(piAnzS, ptDaten, piAnzA, psAktiv, piOrdner)
            End If
        Loop

        STDK_Service_Close(psSNummer)
        csFehlerzeile = csSave
    End Sub
    ''' <summary>
    ''' Builds a two-level structure inside one record. A "Kbez" outside a Variante block starts a
    ''' parent row, and each "Kbez" inside a block adds a child row. Bez, Drucktext, Kennung,
    ''' Verwendung and ListeAktiv apply to the most recently added row piAnzS. A "Kbez" must come
    ''' before the first "Variante", since piVater is 0 until then.
    ''' </summary>
    Public Sub STDK_F1Zusatzprofil_F1zeile(ByRef piAnzS As Int16,
                                               ByRef ptDaten() As Types.F1KunstDaten,
                                               ByRef piAnzA As Int16,
                                               ByRef psAktiv() As String,
                                               piOrdner As Int16)
        '---------------------------------------------------------------------------------------
        ' Datum : 29.08.2005
        '---------------------------------------------------------------------------------------

        Dim csSatzArt As String
        Dim sTmp As String
        Dim pePosNr As String

        Dim csSave As Int32 : csSave = csFehlerzeile
        csFehlerzeile = 6023092

        ' pbFlgVar is true between "Variante" and "/Variante". pbList is true while the current
        ' parent has not yet opened any variant block.
        Dim pbFlgVar As Boolean
        Dim pbList As Boolean = True

        Dim piWas As Int16
        Dim piVater As Int16

        sTmp = String.Empty
        csSatzArt = String.Empty
        pePosNr = String.Empty
        Do Until EOF_C()
            pePosNr = Input_C()

            STDK_HoleDaten(pePosNr, csSatzArt, sTmp)


            If csSatzArt = "Kbez" Then
                piAnzS = piAnzS + 1
                ReDim Preserve ptDaten(piAnzS)
                Initialize(ptDaten)
                ' A child row gets the record number in iOrdner and iWas 1, which was set at
                ' "Variante". A parent row gets iWas 0 and becomes the target of the later
                ' variant-range updates.
                If pbFlgVar Then
                    ptDaten(piAnzS).iOrdner = piOrdner
                Else
                    piWas = CShort(0)
                    piVater = piAnzS
                    pbList = True
                End If
                ptDaten(piAnzS).iWas = piWas
                ptDaten(piAnzS).sKbez = sTmp

            ElseIf csSatzArt = "Variante" Then
                ' Only the first block under a parent sets iVon, so after several blocks iVon
                ' still marks the first child. Example: a parent at row 5, then Variante, Kbez
                ' lines at rows 6 and 7, and /Variante give row 5 iVon 6 and iBis 7, while rows 6
                ' and 7 have iWas 1.
                If pbList Then
                    ptDaten(piVater).iVon = piAnzS + 1
                    ptDaten(piVater).iWas = 0
                    ptDaten(piVater).iOrdner = piOrdner
                    ptDaten(piVater).bOffen = True
                    pbList = False
                End If
                pbFlgVar = True
                piWas = CShort(1)

            ElseIf csSatzArt = "/Variante" Then
                ' iBis is rewritten at each block end, so it points at the last child added so
                ' far. A block with no Kbez leaves iBis one below iVon, for example iVon 6 and
                ' iBis 5.
                ptDaten(piVater).iBis = piAnzS
                pbFlgVar = False

            ElseIf csSatzArt = "Bez" Then
                If gtBenutzer.bDrucktexteF1 = False Then ptDaten(piAnzS).sBez = sTmp

            ElseIf csSatzArt = "Drucktext" Then
                If gtBenutzer.bDrucktexteF1 Then ptDaten(piAnzS).sBez = sTmp

            ElseIf csSatzArt = "Kennung" Then
                ptDaten(piAnzS).sSonder = sTmp

            ElseIf csSatzArt = "Verwendung" Then
                ' The flags are ORed into the row's yLageVerw using the bits 2, 4 and 8 of
                ' STDK_F1Zusatzprofil_F1zeile_Verwendung. The same field and bit values carry
                ' different keys in the main-profile reader.
                STDK_F1Zusatzprofil_F1zeile_Verwendung(piAnzS, ptDaten)


            ElseIf csSatzArt = "ListeAktiv" Then
                ptDaten(piAnzS).iAnz = 0
                ptDaten(piAnzS).iPtr = piAnzA + 1
                STDK_F1zeile_ListeAktiv(piAnzS, ptDaten, piAnzA, psAktiv)

            ElseIf csSatzArt = "/F1zeile" Then
                Exit Do
            End If
        Loop
        csFehlerzeile = csSave
    End Sub
    ''' <summary>
    ''' ORs bits into yLageVerw of row piAnzS until "/Verwendung": FlgSystem sets 2, VbFlgSystem 4
    ''' and FibSystem 8. Bits are never cleared, so FlgSystem followed by FibSystem gives 10, and a
    ''' repeated key changes nothing.
    ''' </summary>
    Public Sub STDK_F1Zusatzprofil_F1zeile_Verwendung(ByRef piAnzS As Int16, ByRef ptDaten() As Types.F1KunstDaten)
        '---------------------------------------------------------------------------------------
        ' Datum : 30.08.2005
        '---------------------------------------------------------------------------------------

        Dim csSatzArt As String
        Dim sTmp As String
        Dim pePosNr As String

        Dim piWert1 As Int16
        Dim piWert2 As Int16
        Dim piWert3 As Int16

        Dim csSave As Int32 : csSave = csFehlerzeile
        csFehlerzeile = 6023094

        sTmp = String.Empty
        csSatzArt = String.Empty
        pePosNr = String.Empty
        Do Until EOF_C()
            pePosNr = Input_C()

            STDK_HoleDaten(pePosNr, csSatzArt, sTmp)

            If csSatzArt = "FlgSystem" Then
                ptDaten(piAnzS).yLageVerw = ptDaten(piAnzS).yLageVerw Or 2
            ElseIf csSatzArt = "VbFlgSystem" Then
                ptDaten(piAnzS).yLageVerw = ptDaten(piAnzS).yLageVerw Or 4
            ElseIf csSatzArt = "FibSystem" Then
                ptDaten(piAnzS).yLageVerw = ptDaten(piAnzS).yLageVerw Or 8
            ElseIf csSatzArt = "/Verwendung" Then
                Exit Do
            End If
        Loop
        csFehlerzeile = csSave
    End Sub

    ''' <summary>
    ''' Returns the index of the SSKhpfakz entry whose sKbez equals psFalzKz, reading a new entry
    ''' from the input when none matches yet. The search covers indices 1 to SSKz.iHpFalz, so index
    ''' 0 is never matched. The result stays 0 when the record reports the entry as absent or
    ''' contains no "Exist" line.
    ''' </summary>
    Public Function STDK_FalzKz(ByRef psFalzKz As String) As Int16
        '---------------------------------------------------------------------------------------
        ' Datum : 26.09.2005
        '---------------------------------------------------------------------------------------

        Dim csSatzArt As String
        Dim pePosNr As String
        Dim sTmp As String

        Dim pbSatzVorh As Boolean

        Dim piCount As Int16

        Dim csSave As Int32 : csSave = csFehlerzeile
        csFehlerzeile = 6023096

        sTmp = String.Empty
        pePosNr = String.Empty
        csSatzArt = String.Empty

        Dim piFalzKz As Int16 = 0

        For piCount = 1 To SSKz.iHpFalz
            If SSKhpfakz(piCount).sKbez = psFalzKz Then
                piFalzKz = piCount
                pbSatzVorh = True
                Exit For
            End If
        Next piCount

        ' Every line up to "/Falzkennzeichen" is consumed in both modes, so the caller resumes
        ' after this record even when the entry was already present.
        Do Until EOF_C()
            csSatzArt = Input_C()
            ' Here the raw line is read into csSatzArt, the key comes back in pePosNr and the
            ' value in sTmp.
            STDK_HoleDaten(csSatzArt, pePosNr, sTmp)

            If pbSatzVorh = False Then

                ' The section readers write into SSKhpfakz(SSKz.iHpFalz), the last entry, so the
                ' "Exist" line must come before them. Sections read earlier would fill the
                ' previously last entry instead.
                Select Case pePosNr
                    Case "Allg"
                        STDK_FalzKz_Allg()

                    Case "BldInnen"
                        STDK_FalzKz_BldInnen()

                    Case "FlgAussen"
                        STDK_FalzKz_FlgAussen()

                    Case "Verglasung"
                        STDK_FalzKz_Verglasung()

                    Case "Kopplung"
                        STDK_FalzKz_Kopplung()

                    Case "Sonstiges"
                        STDK_FalzKz_Sonstiges()

                    Case "Exist"
                        ' A value of "0" logs the error with psFalzKz and switches pbSatzVorh to
                        ' skip mode, so the remaining sections are consumed without being stored
                        ' and piFalzKz stays 0.
                        If sTmp = "0" Then
                            ALLG_FEHL_aufnehmen(2, 7022, 12, psFalzKz, 104, False)
                            ' The second log entry is added only when xiProgramm is 1 and either
                            ' xbLesenPos is set or csanzeige is non-empty.
                            If xiProgramm = 1 And (xbLesenPos Or csanzeige > String.Empty) Then ALLG_FEHL_aufnehmen(4, 7022, 12, psFalzKz, 104, False)
                            pbSatzVorh = True
                        Else
                            ' Any value other than "0" appends a new slot. With two entries
                            ' already present it becomes index 3, which is also the value
                            ' returned.
                            SSKz.iHpFalz = SSKz.iHpFalz + 1
                            ReDim Preserve SSKhpfakz(SSKz.iHpFalz)
                            Initialize(SSKhpfakz)
                            piFalzKz = SSKz.iHpFalz

                        End If

                    Case "/Falzkennzeichen"
                        Exit Do
                End Select
            Else
                If pePosNr = "/Falzkennzeichen" Then
                    Exit Do
                End If
            End If
        Loop

        csFehlerzeile = csSave

        Return piFalzKz
    End Function

    ''' <summary>
    ''' Copies Kbez, Bez and Online into the last SSKhpfakz entry until "/Allg". It relies on
    ''' STDK_FalzKz having appended that entry first.
    ''' </summary>
    Public Sub STDK_FalzKz_Allg()
        '---------------------------------------------------------------------------------------
        ' Datum : 27.09.2005
        '---------------------------------------------------------------------------------------

        Dim csSatzArt As String
        Dim pePosNr As String
        Dim sTmp As String

        Dim piWert1 As Int16
        Dim piWert As Int16

        Dim piWertNr As Int16
        Dim psWert As String

        Dim csSave As Int32 : csSave = csFehlerzeile
        csFehlerzeile = 6023098

        sTmp = String.Empty
        pePosNr = String.Empty
        csSatzArt = String.Empty

        Do Until EOF_C()
            pePosNr = Input_C()

            STDK_HoleDaten(pePosNr, csSatzArt, sTmp)

            If csSatzArt = "Aktiv" Then
                If sTmp = "0" Then
                    If xiProgramm = 1 And (Asc_C(CSaftmerk.gstatus) And 1) = 0 Then

                        ' kommt auch von ALLG_OUT_AufnehmenFremdschl/ und dort sind, wenn in Stammdaten geöffnet nur die aktiven definiert und der
                        ' selektierte nicht aktiv, kann er also übersprungen werden (IF xipos = xicount_NEXT then)
                    End If
                End If

            ElseIf csSatzArt = "Kbez" Then
                SSKhpfakz(SSKz.iHpFalz).sKbez = sTmp
            ElseIf csSatzArt = "Bez" Then
                SSKhpfakz(SSKz.iHpFalz).sBez = sTmp
            ElseIf csSatzArt = "Online" Then
                SSKhpfakz(SSKz.iHpFalz).sOnline = sTmp

            ElseIf csSatzArt = "/Allg" Then
                Exit Do
            End If
        Loop
        csFehlerzeile = csSave
    End Sub

    ''' <summary>
    ''' Reads the BldInnen section into the last SSKhpfakz entry until "/BldInnen". The numeric
    ''' fields go through Val, which takes the leading number with "." as the decimal separator
    ''' whatever the culture: "12.5" gives 12.5, and text without a leading number gives 0.
    ''' </summary>
    Public Sub STDK_FalzKz_BldInnen()
        '---------------------------------------------------------------------------------------
        ' Datum : 28.09.2005
        '---------------------------------------------------------------------------------------

        Dim csSatzArt As String
        Dim pePosNr As String
        Dim sTmp As String

        Dim piWert1 As Int16
        Dim piWert As Int16

        Dim piWertNr As Int16
        Dim psWert As String

        Dim psEuronut As String

        Dim csSave As Int32 : csSave = csFehlerzeile
        csFehlerzeile = 6023100

        sTmp = String.Empty
        pePosNr = String.Empty
        csSatzArt = String.Empty

        Dim piDichtZeile As Int16
        Do Until EOF_C()
            pePosNr = Input_C()

            STDK_HoleDaten(pePosNr, csSatzArt, sTmp)

            If csSatzArt = "FalzBld" Then
                SSKhpfakz(SSKz.iHpFalz).eBiFalz = Val(sTmp)

            ElseIf csSatzArt = "FalzFormel" Then
                SSKhpfakz(SSKz.iHpFalz).eBiFalzFormel = Val(sTmp)

            ElseIf csSatzArt = "FalzEinFlg" Then
                SSKhpfakz(SSKz.iHpFalz).eBiFalzFlg = Val(sTmp)

            ElseIf csSatzArt = "FalzTiefe" Then
                SSKhpfakz(SSKz.iHpFalz).eBiFalzTiefe = Val(sTmp)

            ElseIf csSatzArt = "Euronut" Then
                SSKhpfakz(SSKz.iHpFalz).eBiLageEuronut = Val(sTmp)

            ElseIf csSatzArt = "Online" Then
                SSKhpfakz(SSKz.iHpFalz).sBiOnline = sTmp

            ElseIf csSatzArt = "Dichtungzeile" Then
                ' piDichtZeile is local, so each BldInnen section numbers its Dichtungzeile
                ' records from 1 and passes that number on.
                piDichtZeile = piDichtZeile + 1
                STDK_FalzKz_BldInnen_Dichtungzeile(piDichtZeile)

            ElseIf csSatzArt = "/BldInnen" Then
                Exit Do
            End If

        Loop
        csFehlerzeile = csSave
    End Sub


End Module
