' Looks up and caches processing data for an order in the shared Public50 tables, each a 1-based
' array grown by ReDim Preserve and counted by a field of SSAz. AUFT_BearbeitungsSysteme gathers
' the distinct system codes from the 15 slots of CSaftmerk.sBearbSysteme and queries the AluPlus
' service once for those not yet loaded. It then appends the returned systems and their filters,
' together with their markings and macros, which are deduplicated by trimmed short code. Each slot
' is linked to its system through iPtrBearbSys. Two further lookups find an SSentwdueb entry by
' code within one of two index ranges, and reuse or append a block of the current properties.
Partial Public Module erf10ag

    ''' <summary>
    ''' Returns the first index in SSentwdueb whose sKbez equals psKbez, or 0 if there is none. psKz
    ''' "E" searches iEwVon to iEwBis, and any other value searches iDbVon to iDbBis.
    ''' </summary>
    Public Function HoleIndexEntwDuebSystem(ByVal psKz As String, ByVal psKbez As String) As Short

        Const CSFEHLERZEILE As String = "6401060"


        HoleIndexEntwDuebSystem = 0

        Dim iIdx As Short

        If psKz = "E" Then
            For iIdx = Public50.SSewdbz.iEwVon To Public50.SSewdbz.iEwBis
                If Public50.SSentwdueb(iIdx).sKbez = psKbez Then
                    HoleIndexEntwDuebSystem = iIdx
                    Exit For
                End If
            Next iIdx
        Else
            For iIdx = Public50.SSewdbz.iDbVon To Public50.SSewdbz.iDbBis
                If Public50.SSentwdueb(iIdx).sKbez = psKbez Then
                    HoleIndexEntwDuebSystem = iIdx
                    Exit For
                End If
            Next iIdx
        End If

    End Function

    ''' <summary>
    ''' Returns the index of the block in SSAeigenblock that holds the current properties SSAeigen(1
    ''' to iEigen), appending a new block when none matches. It returns 0 when there are no current
    ''' properties.
    ''' </summary>
    Public Function SetzeAktuellenEigenschaftenBlock() As Short

        Const CSFEHLERZEILE As String = "6401062"


        SetzeAktuellenEigenschaftenBlock = 0

        If Public50.SSAz.iEigen > 0 Then

            Dim iBlock, iItem, iEig, iTreffer As Short
            Dim iGefunden As Short = 0
            Dim iAltAnz As Short

            For iBlock = 1 To Public50.SSAz.iEgBl
                ' Only blocks of the same size are compared. A block matches when each of its
                ' items equals some current property in both sKey and sBez.
                If Public50.SSAeigenblock(iBlock).iAnz = Public50.SSAz.iEigen Then
                    iTreffer = 0
                    For iItem = Public50.SSAeigenblock(iBlock).iPtr To Public50.SSAeigenblock(iBlock).iPtr + Public50.SSAeigenblock(iBlock).iAnz - 1
                        For iEig = 1 To Public50.SSAz.iEigen
                            If Public50.SSAeigen(iEig).sKey = Public50.SSAeigenitem(iItem).sKey AndAlso Public50.SSAeigen(iEig).sBez = Public50.SSAeigenitem(iItem).sBez Then
                                iTreffer = iTreffer + 1
                                Exit For
                            End If
                        Next iEig
                    Next iItem

                    If iTreffer = Public50.SSAz.iEigen Then
                        iGefunden = iBlock
                        Exit For
                    End If
                End If
            Next iBlock

            If iGefunden > 0 Then
                SetzeAktuellenEigenschaftenBlock = iGefunden
            Else
                ' A new block points just past the used items. For example, with iEgIt 10 and 3
                ' properties it gets iPtr 11 and items 11 to 13, and iEgIt becomes 13.
                Public50.SSAz.iEgBl = Public50.SSAz.iEgBl + 1
                ReDim Preserve Public50.SSAeigenblock(Public50.SSAz.iEgBl)
                Utility.Initialize(Public50.SSAeigenblock)
                Public50.SSAeigenblock(Public50.SSAz.iEgBl).iAnz = Public50.SSAz.iEigen
                Public50.SSAeigenblock(Public50.SSAz.iEgBl).iPtr = Public50.SSAz.iEgIt + 1

                SetzeAktuellenEigenschaftenBlock = Public50.SSAz.iEgBl

                iAltAnz = Public50.SSAz.iEgIt
                Public50.SSAz.iEgIt = Public50.SSAz.iEgIt + Public50.SSAz.iEigen
                ReDim Preserve Public50.SSAeigenitem(Public50.SSAz.iEgIt)

                For iBlock = 1 To Public50.SSAz.iEigen
                    ' The new items are filled, in order, from clones of the current properties.
                    Public50.SSAeigenitem(iAltAnz + iBlock) = Public50.SSAeigen(iBlock).Clone()
                Next iBlock
            End If
        End If

    End Function

    ''' <summary>
    ''' Sucht im Auftrag die Bearbeitungssysteme über AluPlus-Service
    ''' </summary>
    Public Sub AUFT_BearbeitungsSysteme()

        Const CSFEHLERZEILE As String = "6401062"


        ' asBearbsys is used from index 1; element 0 stays unused and iAnzSys holds the count.
        Dim asBearbsys(0) As String
        Dim ySystem As Telbetra.Construction.Gateways.StdAluPlus.Global.AluBearbeitungsSystemIn = Nothing
        Dim ySystemOut As Telbetra.Construction.Gateways.StdAluPlus.Global.AluBearbeitungsSystemOut()

        Using New Telbetra.Framework.Diagnostics.PerformanceStatistics.Measure("Service", "AUFT_BearbeitungsSysteme", True)

            'Anzahl Systeme zählen
            Dim iAnzSys As Short = 0
            Dim iIdx As Short = 0


            ' Slots 0 to 14 are scanned. A slot is skipped when it is empty, or when
            ' AUFT_BearbeitungsSysteme_Vorhanden finds its code already loaded, which also sets
            ' that slot's pointer.
            While iIdx <= 14

                If Public50.CSaftmerk.sBearbSysteme(iIdx) <> "" Then

                    'Filter noch nicht gesucht
                    If AUFT_BearbeitungsSysteme_Vorhanden(iIdx) = False Then

                        Dim gefunden As Boolean = False
                        Dim x As Short

                        'Für Prüfung ob in Liste schon vorhanden
                        For x = 1 To iAnzSys
                            'Nur für andere anderen Systeme beachten
                            If (asBearbsys(x) = Public50.CSaftmerk.sBearbSysteme(iIdx)) Then
                                gefunden = True
                                Exit For
                            End If
                        Next x


                        ' Each code is requested once, even if several slots name it.
                        If gefunden = False Then

                            iAnzSys = iAnzSys + 1
                            'Liste der zu suchenden Systeme vergrößern
                            ReDim Preserve asBearbsys(iAnzSys)
                            asBearbsys(iAnzSys) = Public50.CSaftmerk.sBearbSysteme(iIdx)
                        End If

                    End If
                End If

                iIdx += 1
            End While

            'Wenn keine Systeme definiert, dann auch nicht suchen
            If iAnzSys = 0 Then
                ' Leaving here still disposes the Measure of the Using block.
                Exit Sub
            End If


            Dim oSystemList As System.Collections.Generic.List(Of Telbetra.Construction.Gateways.StdAluPlus.Global.AluBearbeitungsSystemIn) = New System.Collections.Generic.List(Of Telbetra.Construction.Gateways.StdAluPlus.Global.AluBearbeitungsSystemIn)

            For x As Short = 1 To iAnzSys
                ySystem = New Telbetra.Construction.Gateways.StdAluPlus.Global.AluBearbeitungsSystemIn(asBearbsys(x))
                oSystemList.Add(ySystem)
            Next x

            'Ab hier kann es auch einen Fehler geben
            Try

                ' One service call covers all collected codes. Any exception in the call or in
                ' storing its result is caught and dropped, and entries appended before it remain.
                ySystemOut = Telbetra.Construction.Services.Outgoing.StdAluPlusGetBearbSystemeService.Execute(oSystemList.ToArray()).GetBearbSysteme

                If Not ySystemOut Is Nothing Then
                    If ySystemOut.GetLength(0) > 0 Then
                        For Each BearbSys As Telbetra.Construction.Gateways.StdAluPlus.Global.AluBearbeitungsSystemOut In ySystemOut
                            ' Only systems reported as existing are appended; slots naming any
                            ' other system keep their pointer as it was.
                            If (BearbSys.Exist) Then


                                SSAz.iBearbSys = SSAz.iBearbSys + 1
                                ReDim Preserve SSAbearbsystem(SSAz.iBearbSys)
                                Utility.Initialize(SSAbearbsystem)
                                SSAbearbsystem(SSAz.iBearbSys).sKbez = Trim(BearbSys.Kbez)

                                For iIdx = 0 To 14
                                    If Public50.CSaftmerk.iPtrBearbSys(iIdx) = 0 Then

                                        ' The stored code is trimmed, so a slot matches only the
                                        ' trimmed code. Every slot without a pointer that names
                                        ' this system is assigned, as it was requested only once.
                                        If Public50.CSaftmerk.sBearbSysteme(iIdx) = Public50.SSAbearbsystem(SSAz.iBearbSys).sKbez Then
                                            Public50.CSaftmerk.iPtrBearbSys(iIdx) = SSAz.iBearbSys
                                        End If
                                    End If
                                Next iIdx

                                SSAbearbsystem(SSAz.iBearbSys).sBez = Trim(BearbSys.Bezeichnung)
                                SSAbearbsystem(SSAz.iBearbSys).sProfilTypen = Trim(BearbSys.Profiltypen)
                                ' iPtr indexes SSAbearbkennung and reuses an existing marking with
                                ' the same trimmed code.
                                SSAbearbsystem(SSAz.iBearbSys).iPtr = AUFT_BearbeitungsSysteme_BearbeitungsKennung(BearbSys.BearbKennung)


                                Dim BearbFil() As Telbetra.Construction.Gateways.StdAluPlus.Global.AluBearbeitungsFilterOut = BearbSys.GetFilter

                                If Not BearbFil Is Nothing Then
                                    If BearbFil.GetLength(0) > 0 Then

                                        ' Filters are appended one after another, so iPtrF is the
                                        ' index of the first filter and iAnzF counts them. A
                                        ' system without filters gets neither set here.
                                        SSAbearbsystem(SSAz.iBearbSys).iPtrF = SSAz.iBearbFil + 1

                                        For Each Filter As Telbetra.Construction.Gateways.StdAluPlus.Global.AluBearbeitungsFilterOut In BearbFil

                                            SSAbearbsystem(SSAz.iBearbSys).iAnzF = SSAbearbsystem(SSAz.iBearbSys).iAnzF + 1
                                            SSAz.iBearbFil = SSAz.iBearbFil + 1
                                            ReDim Preserve SSAbearbfilter(SSAz.iBearbFil)
                                            Utility.Initialize(SSAbearbfilter)
                                            SSAbearbfilter(SSAz.iBearbFil).iAktion = Filter.Aktion.GetValueOrDefault
                                            SSAbearbfilter(SSAz.iBearbFil).sBez = Trim(Filter.Bezeichnung)
                                            ' iPtr stays 0 when the filter has no macro.
                                            SSAbearbfilter(SSAz.iBearbFil).iPtr = AUFT_BearbeitungsSysteme_BearbeitungsMakro(Filter.Makro)
                                            SSAbearbfilter(SSAz.iBearbFil).SetBedingungen(Filter.GetBedingungen)

                                        Next Filter

                                    End If
                                End If

                            End If
                        Next BearbSys
                    End If
                End If

            Catch ex As Exception
                'Fehlerroutine
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Systeme in Auftrag suchen ob vorhanden
    ''' </summary>
    Public Function AUFT_BearbeitungsSysteme_Vorhanden(ByVal piIdx As Short) As Boolean

        Const CSFEHLERZEILE As String = "6401064"


        'Funktiosinitialisierung
        AUFT_BearbeitungsSysteme_Vorhanden = False

        Dim iSys As Short

        ' Searches the loaded systems in order. On a hit, the slot's iPtrBearbSys is set as a side
        ' effect; on a miss it is left as it was.
        For iSys = 1 To SSAz.iBearbSys
            If Public50.SSAbearbsystem(iSys).sKbez = Public50.CSaftmerk.sBearbSysteme(piIdx) Then
                Public50.CSaftmerk.iPtrBearbSys(piIdx) = iSys
                AUFT_BearbeitungsSysteme_Vorhanden = True
                Exit Function
            End If
        Next iSys

    End Function

    ''' <summary>
    ''' Returns the index of the marking whose trimmed Kurzbez matches, appending a new one from
    ''' ptBearbKennung when none does, so each code is stored once.
    ''' </summary>
    Public Function AUFT_BearbeitungsSysteme_BearbeitungsKennung(ByVal ptBearbKennung As Telbetra.Construction.Gateways.StdAluPlus.Global.AluBearbeitungsKennungOut) As Short

        Const CSFEHLERZEILE As String = "6401066"


        Dim iIdx As Short

        Dim sKbez As String = Trim(ptBearbKennung.Kurzbez)

        For iIdx = 1 To SSAz.iBearbKen
            If Public50.SSAbearbkennung(iIdx).sKbez = sKbez Then
                Return iIdx
            End If
        Next iIdx

        SSAz.iBearbKen = SSAz.iBearbKen + 1
        ReDim Preserve SSAbearbkennung(SSAz.iBearbKen)
        Utility.Initialize(SSAbearbkennung)

        SSAbearbkennung(SSAz.iBearbKen).sKbez = sKbez
        SSAbearbkennung(SSAz.iBearbKen).sBez = Trim(ptBearbKennung.Bezeichnung)

        AUFT_BearbeitungsSysteme_BearbeitungsKennung = SSAz.iBearbKen

    End Function


    Public Function AUFT_BearbeitungsSysteme_BearbeitungsMakro(ByVal ptBearbMakro As Telbetra.Construction.Gateways.StdAluPlus.Global.AluBearbeitungsMakroOut) As Short

        ' A missing macro yields 0, which the filter loop stores as "no macro".
        If ptBearbMakro Is Nothing Then
            Return 0
        End If

        Const CSFEHLERZEILE As String = "6401068"


        Dim iIdx As Short

        Dim sKbez As String = Trim(ptBearbMakro.Kurzbez)

        For iIdx = 1 To SSAz.iBearbMak
            If Public50.SSAbearbmakro(iIdx).sKbez = sKbez Then
                Return iIdx
            End If
        Next iIdx

        SSAz.iBearbMak = SSAz.iBearbMak + 1
        ReDim Preserve SSAbearbmakro(SSAz.iBearbMak)
        Utility.Initialize(SSAbearbmakro)

        SSAbearbmakro(SSAz.iBearbMak).sKbez = sKbez
        SSAbearbmakro(SSAz.iBearbMak).sBez = Trim(ptBearbMakro.Bezeichnung)

        ' A new macro links its marking through the same deduplicated list that systems use. A
        ' macro found already returns before this point and does not touch the marking list.
        SSAbearbmakro(SSAz.iBearbMak).iPtr = AUFT_BearbeitungsSysteme_BearbeitungsKennung(ptBearbMakro.BearbKennung)

        AUFT_BearbeitungsSysteme_BearbeitungsMakro = SSAz.iBearbMak

    End Function


End Module
