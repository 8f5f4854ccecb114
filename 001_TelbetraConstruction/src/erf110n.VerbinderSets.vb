' Reads nested tagged blocks from the sequential input served by EOF_C and Input_C into
' module-level tables and caller-supplied arrays. STDK_HoleDaten splits each input line into a tag
' and a value, and each reader loops until its closing tag or the end of input. Connector sets
' hold no children directly. The nested readers append connectors and additional profiles to
' shared flat arrays, and the current set record keeps the first index and the count of its
' entries. Every reader saves csFehlerzeile, sets its own code and restores the saved value when
' it leaves.
Imports Telbetra.Construction.Text.StringTools

Partial Public Module erf110n

    Public Sub STDK_VerbinderSets_Set()
        Dim iAltzeile As Int32

        iAltzeile = csFehlerzeile
        csFehlerzeile = 6023426

        Dim sTDat As String = String.Empty
        Dim sTDat1 As String = String.Empty
        Dim sTDat2 As String = String.Empty

        ' The new set takes the next slot, and the nested readers attach their entries to it
        ' through SSAz.iVbSet, so this step has to come before any nested block is read.
        SSAz.iVbSet = SSAz.iVbSet + 1
        ReDim Preserve SSAverbset(SSAz.iVbSet)
        Initialize(SSAverbset)

        While (EOF_C() = False)
            sTDat1 = Input_C()

            STDK_HoleDaten(sTDat1, sTDat, sTDat2)

            Select Case sTDat
                Case "Kurzbez"
                    SSAverbset(SSAz.iVbSet).sKbez = sTDat2
                Case "Bezeichnung"
                    SSAverbset(SSAz.iVbSet).sBez = sTDat2
                Case "Preis"
                    SSAverbset(SSAz.iVbSet).ePreis = Val(sTDat2)
                Case "Rabattgruppe"
                    SSAverbset(SSAz.iVbSet).sRabattGrp = sTDat2
                Case "Rabatt"
                    SSAverbset(SSAz.iVbSet).eRabatt = Val(sTDat2)
                Case "Bestellnummer"
                    SSAverbset(SSAz.iVbSet).sBestellNr = sTDat2
                Case "Drucktext1"
                    SSAverbset(SSAz.iVbSet).sDruckText(0) = sTDat2
                Case "Drucktext2"
                    SSAverbset(SSAz.iVbSet).sDruckText(1) = sTDat2
                Case "Verbinder"
                    ' Nested blocks run their own loops, which consume input up to their closing
                    ' tags before this loop continues.
                    STDK_VerbinderSets_Set_Verbinder()
                Case "Zusatzprofil"
                    STDK_VerbinderSets_Set_Zusatzprofile()
                Case "/VerbinderSet"
                    Exit While
            End Select

        End While

        csFehlerzeile = iAltzeile

    End Sub
    Public Sub STDK_VerbinderSets_Set_Verbinder()
        Dim iAltzeile As Int32

        iAltzeile = csFehlerzeile
        csFehlerzeile = 6023428

        Dim sTDat As String = String.Empty
        Dim sTDat1 As String = String.Empty
        Dim sTDat2 As String = String.Empty

        While (EOF_C() = False)
            sTDat1 = Input_C()

            STDK_HoleDaten(sTDat1, sTDat, sTDat2)

            Select Case sTDat
                Case "Kurzbez"
                    ' Each Kurzbez starts a new connector entry. Anzahl applies to the entry
                    ' appended last, so it has to follow its Kurzbez.
                    SSAz.iVbSetVerb = SSAz.iVbSetVerb + 1
                    ReDim Preserve SSAverbsetVerb(SSAz.iVbSetVerb)
                    Initialize(SSAverbsetVerb)

                    SSAverbsetVerb(SSAz.iVbSetVerb).sKbez = sTDat2

                    ' A pointer of 0 counts as unset, so only the first connector of the set
                    ' stores its index. With iVanz the set then covers iVptr to iVptr + iVanz - 1.
                    ' Entries 7 and 8, for example, give iVptr 7 and iVanz 2.
                    If SSAverbset(SSAz.iVbSet).iVptr = Nothing Then SSAverbset(SSAz.iVbSet).iVptr = SSAz.iVbSetVerb
                    SSAverbset(SSAz.iVbSet).iVanz = SSAverbset(SSAz.iVbSet).iVanz + 1
                Case "Anzahl"
                    SSAverbsetVerb(SSAz.iVbSetVerb).iAnz = Val(sTDat2)
                Case "/Verbinder"
                    Exit While
            End Select

        End While

        csFehlerzeile = iAltzeile

    End Sub
    Public Sub STDK_VerbinderSets_Set_Zusatzprofile()
        Dim iAltzeile As Int32

        iAltzeile = csFehlerzeile
        csFehlerzeile = 6023430

        Dim sTDat As String = String.Empty
        Dim sTDat1 As String = String.Empty
        Dim sTDat2 As String = String.Empty

        While (EOF_C() = False)
            sTDat1 = Input_C()

            STDK_HoleDaten(sTDat1, sTDat, sTDat2)

            Select Case sTDat
                Case "Kurzbez"
                    SSAz.iVbSetZus = SSAz.iVbSetZus + 1
                    ReDim Preserve SSAverbsetZus(SSAz.iVbSetZus)
                    Initialize(SSAverbsetZus)

                    SSAverbsetZus(SSAz.iVbSetZus).sKbez = sTDat2

                    ' Additional profiles use the same first-index and count scheme as connectors,
                    ' kept in iZptr and iZanz.
                    If SSAverbset(SSAz.iVbSet).iZptr = Nothing Then SSAverbset(SSAz.iVbSet).iZptr = SSAz.iVbSetZus
                    SSAverbset(SSAz.iVbSet).iZanz = SSAverbset(SSAz.iVbSet).iZanz + 1
                Case "Anzahl"
                    SSAverbsetZus(SSAz.iVbSetZus).iAnz = Val(sTDat2)
                Case "/Zusatzprofil"
                    Exit While
            End Select

        End While

        csFehlerzeile = iAltzeile

    End Sub

    Public Sub STDK_F1Hauptprofil_F1zeile_BgrpProfil(ByRef piAnzS As Short, ByRef ptDaten() As F1KunstDaten, ByRef piAnzStzW As Int32, ByRef ptStzW() As F1Stuetzweiten, ByRef piAnzBgrpProf As Int32, ByRef ptBgrpProf() As F1Baugruppenprofil)
        Dim iAltzeile As Int32
        Dim sStzW As String = String.Empty
        Dim sIxWerte As String = String.Empty
        Dim sTDat As String = String.Empty
        Dim sTDat1 As String = String.Empty
        Dim sTDat2 As String = String.Empty
        Dim iAnzStzW As Int16
        Dim iAnzStzW1 As Int16
        Dim i As Int16
        Dim iStzW() As String
        Dim iIxWerte() As String
        Dim bStuetzweitenKz As Boolean

        iAltzeile = csFehlerzeile
        csFehlerzeile = 6023432

        While (EOF_C() = False)
            sTDat1 = Input_C()
            STDK_HoleDaten(sTDat1, sTDat, sTDat2)

            Select Case sTDat
                Case "Kbez"
                    ' Each Kbez appends a group profile and counts it on the current profile
                    ' record ptDaten(piAnzS). Support widths read later attach only to the group
                    ' profile appended last.
                    piAnzBgrpProf = piAnzBgrpProf + 1
                    ReDim Preserve ptBgrpProf(piAnzBgrpProf)
                    Initialize(ptBgrpProf)

                    ptBgrpProf(piAnzBgrpProf).sKbez = sTDat2

                    ptDaten(piAnzS).iAnzBgrp = ptDaten(piAnzS).iAnzBgrp + 1
                Case "Stuetzweiten"
                    bStuetzweitenKz = True
                    sStzW = sTDat2
                Case "IxWerte"
                    sIxWerte = sTDat2
                Case "/Hauptprofil"
                    ' Without a Stuetzweiten tag the block ends with no width entries.
                    If Not bStuetzweitenKz Then Exit While

                    iStzW = Split(sStzW, "|")
                    ' The lists carry a delimiter at both ends, so the first and last pieces are
                    ' empty. For example, "|1000|2000|" splits into 4 pieces with UBound 3, which
                    ' gives a count of 2 and puts the values at indices 1 and 2.
                    iAnzStzW = UBound(iStzW) - 1

                    iIxWerte = Split(sIxWerte, "|")
                    iAnzStzW1 = UBound(iIxWerte) - 1

                    ' Both lists must have the same nonzero count. Otherwise nothing is appended
                    ' and the block ends.
                    If Not ((iAnzStzW > 0) AndAlso (iAnzStzW = iAnzStzW1)) Then Exit While

                    ' This group profile's widths are appended to the shared ptStzW array,
                    ' starting one past its current end. With 5 entries already present and 2 new
                    ' ones, iPtrStzW is 6 and piAnzStzW becomes 7.
                    ptBgrpProf(piAnzBgrpProf).iPtrStzW = piAnzStzW + 1
                    ptBgrpProf(piAnzBgrpProf).iAnzStzW = iAnzStzW
                    piAnzStzW = piAnzStzW + iAnzStzW

                    ReDim Preserve ptStzW(piAnzStzW)
                    Initialize(ptStzW)

                    For i = 1 To iAnzStzW
                        ' Pieces at the same position pair up as a length and its Ix value. Val
                        ' yields 0 for text that does not start with a number.
                        ptStzW(ptBgrpProf(piAnzBgrpProf).iPtrStzW + i - 1).iLg = Val(iStzW(i))
                        ptStzW(ptBgrpProf(piAnzBgrpProf).iPtrStzW + i - 1).eIx = Val(iIxWerte(i))
                    Next i

                    ' The closing tag ends the block whether or not widths were added.
                    Exit While
            End Select

        End While

        csFehlerzeile = iAltzeile

    End Sub

    Public Sub STDK_FalzKz_FlgAussen_Korrektur(ByVal piIdx As Int16)

        Dim iAltzeile As Int32

        iAltzeile = csFehlerzeile
        csFehlerzeile = 6023434

        Dim sTDat As String = String.Empty
        Dim sTDat1 As String = String.Empty
        Dim sTDat2 As String = String.Empty

        While (EOF_C() = False)
            sTDat1 = Input_C()

            STDK_HoleDaten(sTDat1, sTDat, sTDat2)

            Select Case sTDat
                Case "BisFeldMass"
                    ' Both values go into slot piIdx of the record selected by SSKz.iHpFalz, so
                    ' the caller picks the slot and that record has to exist already.
                    SSKhpfakz(SSKz.iHpFalz).eFaKorrBis(piIdx) = Val(sTDat2)
                Case "KorrekturMass"
                    SSKhpfakz(SSKz.iHpFalz).eFaKorr(piIdx) = Val(sTDat2)
                Case "/EinstandKorrektur"
                    Exit While
            End Select

        End While

        csFehlerzeile = iAltzeile

    End Sub

End Module
