' Resolves fly screen and jalousie option short terms to 1-based indices in module-level tables.
' It covers system designs, operating types, colours and jalousie systems, and fetches each
' unknown term once from an outgoing service, then appends it. Every function first scans its
' table from 1 up to its counter field in SSFz or SSJz and returns the first matching index. Only
' on a miss does it call the service, raise the counter, grow the array with ReDim Preserve and
' copy the result field by field. A return of 0 means the term was not cached and the service
' raised an ExchangeException, which is then recorded through ALLG_FEHL_aufnehmen. Each function
' swaps its own value into the shared csFehlerzeile and puts the previous value back before it
' returns.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Services
Imports Telbetra.Construction.Types
Imports Telbetra.Framework.Exchange

Partial Public Module erf115

    ''' <summary>
    ''' Looks up psSystemAusf in SSFsysausf and loads it with AdditionalUnit.FlyScreen on the first
    ''' call only; a second call with the same term is answered from the loop without a service
    ''' call. The ByRef parameter is only read.
    ''' </summary>
    Public Function STDF_SystemAusf(ByRef psSystemAusf As String) As Short
        '********************************************************************************************
        'Beschreibung:  Übertragung der Systemausführungs- Standards für die Fliegengitter
        'Parameter   :  psSystemausf        (Eingabeparameter)
        'Link        :      ->  Page_Change
        'Return-Code :  index der Systemausführung
        '********************************************************************************************
        Dim idx As Integer
        ' satz stays 0 unless the service call and the copy both complete, which makes 0 the
        ' failure result for callers.
        Dim satz As Short

        ' The previous value is kept so that both exits, the early return on a hit and the normal
        ' end, can put it back.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6259042             '*** DebugHilfe ***

        '----- suchen in der bereits erfassten Tabelle -----
        For idx = 1 To SSFz.iSysAusf
            ' Index 0 is never searched because entries start at 1. An empty table (counter 0)
            ' makes the loop run zero times, and with duplicate short terms the first one wins.
            If SSFsysausf(idx).sKbez = psSystemAusf Then
                csFehlerzeile = iFehlerzeileAlt

                STDF_SystemAusf = CShort(idx)

                Exit Function
            End If
        Next

        satz = 0

        Try
            ' The service is called before the counter is raised, so an ExchangeException leaves
            ' SSFz.iSysAusf and SSFsysausf unchanged and the next call with this term asks the
            ' service again.
            Dim additionalUnitSystemDesign = Services.Outgoing.GetAdditionalUnitSystemDesignService.Execute(AdditionalUnit.FlyScreen, psSystemAusf)

            '----- aufnehmen in die Tabelle -----
            '---Nummer und functions reinsetzen
            SSFz.iSysAusf += 1
            ' ReDim Preserve keeps the earlier entries and sets the upper bound to the new
            ' counter. For example, with 3 entries the counter becomes 4, the array gets bounds 0
            ' to 4 and the new entry sits at index 4.
            ReDim Preserve SSFsysausf(SSFz.iSysAusf)
            ' This runs on the whole array after it has grown and before any field of the new
            ' entry, including the sBez elements, is assigned.
            Utility.Initialize(SSFsysausf)


            '---Übertragen----
            SSFsysausf(SSFz.iSysAusf).sKbez = additionalUnitSystemDesign.ShortTerm
            ' The stored short term comes from the service result, not from psSystemAusf, so later
            ' lookups only hit if the service returns exactly the requested text.
            SSFsysausf(SSFz.iSysAusf).sBez(0) = additionalUnitSystemDesign.Description1
            SSFsysausf(SSFz.iSysAusf).sBez(1) = additionalUnitSystemDesign.Description2
            SSFsysausf(SSFz.iSysAusf).sPreisFormel = additionalUnitSystemDesign.PriceFormula
            SSFsysausf(SSFz.iSysAusf).iVermBasis = additionalUnitSystemDesign.DimensioningBasis
            ' Index 0 of eBrGrz and eHoGrz holds the minimum and index 1 the maximum.
            SSFsysausf(SSFz.iSysAusf).eBrGrz(0) = CSng(additionalUnitSystemDesign.MinimumWidth.Value)
            SSFsysausf(SSFz.iSysAusf).eBrGrz(1) = CSng(additionalUnitSystemDesign.MaximumWidth.Value)
            SSFsysausf(SSFz.iSysAusf).eHoGrz(0) = CSng(additionalUnitSystemDesign.MinimumHeight.Value)
            SSFsysausf(SSFz.iSysAusf).eHoGrz(1) = CSng(additionalUnitSystemDesign.MaximumHeight.Value)
            SSFsysausf(SSFz.iSysAusf).eQmMax = CSng(additionalUnitSystemDesign.MaximumArea.Value)
            ' eKorrMass takes top, bottom, left and right at indices 0 to 3, while the handle-side
            ' correction goes to eDiffGriff.
            SSFsysausf(SSFz.iSysAusf).eKorrMass(0) = CSng(additionalUnitSystemDesign.CorrectionDimensionTop.Value)
            SSFsysausf(SSFz.iSysAusf).eKorrMass(1) = CSng(additionalUnitSystemDesign.CorrectionDimensionBottom.Value)
            SSFsysausf(SSFz.iSysAusf).eKorrMass(2) = CSng(additionalUnitSystemDesign.CorrectionDimensionLeft.Value)
            SSFsysausf(SSFz.iSysAusf).eKorrMass(3) = CSng(additionalUnitSystemDesign.CorrectionDimensionRight.Value)
            SSFsysausf(SSFz.iSysAusf).eDiffGriff = CSng(additionalUnitSystemDesign.CorrectionDimensionHandleSide.Value)
            SSFsysausf(SSFz.iSysAusf).iSchraffur = additionalUnitSystemDesign.Hatching
            SSFsysausf(SSFz.iSysAusf).sSkizze = additionalUnitSystemDesign.Sketch
            ' The group is stored one higher than the service delivers it, so group 0 becomes
            ' iSystemGrp 1.
            SSFsysausf(SSFz.iSysAusf).iSystemGrp = additionalUnitSystemDesign.Group + 1
            SSFsysausf(SSFz.iSysAusf).sArtNr = additionalUnitSystemDesign.ArticleNumber
            SSFsysausf(SSFz.iSysAusf).sArtNrFormel = additionalUnitSystemDesign.Formula


            '----Nummer setzen
            satz = SSFz.iSysAusf
        Catch ex As ExchangeException
            ' Each function passes its own number here (1021 for this one). A second entry with 4
            ' as the first argument is added when xiProgramm is 1 and xbLesenPos is set.
            Call ALLG_FEHL_aufnehmen(2, 1021, 12, ex.Message, 104, False)
            If xiProgramm = 1 And xbLesenPos Then
                Call ALLG_FEHL_aufnehmen(4, 1021, 12, ex.Message, 104, False)
            End If
        End Try


        ' Only reached after a miss, since the hit path restores csFehlerzeile inside the loop.
        csFehlerzeile = iFehlerzeileAlt     '*** DebugHilfe ***

        STDF_SystemAusf = satz
    End Function

    ''' <summary>
    ''' Follows the same search-then-load pattern as STDF_SystemAusf for operating types, using
    ''' SSFbed, the counter SSFz.iBedArt and the appliance service with AdditionalUnit.FlyScreen.
    ''' </summary>
    Public Function STDF_BedienArt(ByRef psBedArt As String) As Short
        '********************************************************************************************
        'Beschreibung:  Übertragung der Bedienart- Standards für die Fliegengitter
        'Parameter   :  psBedArt        (Eingabeparameter)
        'Link        :      ->  Page_Change
        'Return-Code :  index der BedienArt
        '********************************************************************************************
        Dim idx As Integer
        Dim satz As Short

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6259044             '*** DebugHilfe ***

        '----- suchen in der bereits erfassten Tabelle -----
        For idx = 1 To SSFz.iBedArt
            If SSFbed(idx).sKbez = psBedArt Then
                csFehlerzeile = iFehlerzeileAlt

                STDF_BedienArt = CShort(idx)

                Exit Function
            End If
        Next

        satz = 0

        Try
            ' As above, a failure here happens before SSFz.iBedArt is raised, so the table stays
            ' as it was.
            Dim additionalUnitAppliance = Services.Outgoing.GetAdditionalUnitApplianceService.Execute(AdditionalUnit.FlyScreen, psBedArt)

            '----- aufnehmen in die Tabelle -----
            '---Nummer und functions reinsetzen
            SSFz.iBedArt += 1
            ' The new entry ends up at index SSFz.iBedArt, one past the previous last entry.
            ReDim Preserve SSFbed(SSFz.iBedArt)
            Utility.Initialize(SSFbed)


            With additionalUnitAppliance
                '---Übertragen----
                SSFbed(SSFz.iBedArt).sKbez = .ShortTerm
                SSFbed(SSFz.iBedArt).sBez(0) = .Description1
                SSFbed(SSFz.iBedArt).sBez(1) = .Description2
                SSFbed(SSFz.iBedArt).sPreisFormel = .PriceFormula
                ' The maximum sizes and the correction dimension are converted directly with CSng
                ' here, without the .Value access used for the system design limits.
                SSFbed(SSFz.iBedArt).eBrMax = CSng(.MaximumWidth)
                SSFbed(SSFz.iBedArt).eHoMax = CSng(.MaximumHeight)
                SSFbed(SSFz.iBedArt).eQmMax = CSng(.MaximumArea)
                SSFbed(SSFz.iBedArt).eKorrMassBedienSeite = CSng(.CorrectionDimension)
                SSFbed(SSFz.iBedArt).sSkizze = .Sketch
                ' CShort raises an OverflowException for sketch sizes outside the Short range, and
                ' the ExchangeException handler does not catch it.
                SSFbed(SSFz.iBedArt).iBreiteSkizze = CShort(.SketchWidth)
                SSFbed(SSFz.iBedArt).iHoeheSkizze = CShort(.SketchHeight)
                SSFbed(SSFz.iBedArt).iLageSkizze = .SketchPosition
                ' Stored one higher than delivered, so group 2 becomes iBedienGrp 3.
                SSFbed(SSFz.iBedArt).iBedienGrp = .Group + 1
                SSFbed(SSFz.iBedArt).sArtNr = .ArticleNumber
                SSFbed(SSFz.iBedArt).sArtNrFormel = .Formula

                '----Nummer setzen
                satz = SSFz.iBedArt
            End With
        Catch ex As ExchangeException
            ' 1023 marks a failed fly screen operating type lookup.
            Call ALLG_FEHL_aufnehmen(2, 1023, 12, ex.Message, 104, False)
            If xiProgramm = 1 And xbLesenPos Then
                Call ALLG_FEHL_aufnehmen(4, 1023, 12, ex.Message, 104, False)
            End If
        End Try


        csFehlerzeile = iFehlerzeileAlt     '*** DebugHilfe ***

        STDF_BedienArt = satz
    End Function

    ''' <summary>
    ''' Looks up colours in SSFfarbe with the counter SSFz.iFarbe. psFarbe is passed ByVal here,
    ''' unlike the ByRef key of the other fly screen functions.
    ''' </summary>
    Public Function STDF_Farbe(ByVal psFarbe As String) As Short
        '********************************************************************************************
        'Beschreibung:  Übertragung der Farbe- Standards für die Fliegengitter
        'Parameter   :  psFarbe        (Eingabeparameter)
        'Link        :      ->  Page_Change
        'Return-Code :  index der Farbe
        '********************************************************************************************
        Dim idx As Integer
        Dim satz As Short

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6259046             '*** DebugHilfe ***

        '----- suchen in der bereits erfassten Tabelle -----
        For idx = 1 To SSFz.iFarbe
            If SSFfarbe(idx).sKbez = psFarbe Then
                csFehlerzeile = iFehlerzeileAlt

                STDF_Farbe = CShort(idx)

                Exit Function
            End If
        Next

        satz = 0

        Try
            ' The colour service is called with AdditionalUnit.FlyScreen, and nothing is appended
            ' when it throws.
            Dim additionalUnitColor = Services.Outgoing.GetAdditionalUnitColorService.Execute(AdditionalUnit.FlyScreen, psFarbe)
            '----- aufnehmen in die Tabelle -----
            '---Nummer und functions reinsetzen
            SSFz.iFarbe += 1
            ReDim Preserve SSFfarbe(SSFz.iFarbe)
            Utility.Initialize(SSFfarbe)


            '---Übertragen----
            SSFfarbe(SSFz.iFarbe).sKbez = additionalUnitColor.ShortTerm
            SSFfarbe(SSFz.iFarbe).sBez(0) = additionalUnitColor.Description1
            SSFfarbe(SSFz.iFarbe).sBez(1) = additionalUnitColor.Description2
            SSFfarbe(SSFz.iFarbe).sPreisFormel = additionalUnitColor.PriceFormula
            ' sRalNr takes the colour number as a string, separate from the numeric RGB components
            ' below.
            SSFfarbe(SSFz.iFarbe).sRalNr = additionalUnitColor.ColorNumber
            ' iRGB holds red, green and blue at indices 0, 1 and 2. GetValueOrDefault turns a
            ' missing component into 0, so a colour without RGB data is stored as 0, 0, 0.
            SSFfarbe(SSFz.iFarbe).iRGB(0) = CShort(additionalUnitColor.Red.GetValueOrDefault())
            SSFfarbe(SSFz.iFarbe).iRGB(1) = CShort(additionalUnitColor.Green.GetValueOrDefault())
            SSFfarbe(SSFz.iFarbe).iRGB(2) = CShort(additionalUnitColor.Blue.GetValueOrDefault())
            ' ColorGroup is shifted by one like the other group fields, so 0 becomes 1.
            SSFfarbe(SSFz.iFarbe).iFarbGrp = additionalUnitColor.ColorGroup + 1
            SSFfarbe(SSFz.iFarbe).sArtNr = additionalUnitColor.ArticleNumber
            SSFfarbe(SSFz.iFarbe).sArtNrFormel = additionalUnitColor.Formula


            '----Nummer setzen
            satz = SSFz.iFarbe
        Catch ex As ExchangeException
            ' 1025 marks a failed colour lookup.
            Call ALLG_FEHL_aufnehmen(2, 1025, 12, ex.Message, 104, False)
            If xiProgramm = 1 And xbLesenPos Then
                Call ALLG_FEHL_aufnehmen(4, 1025, 12, ex.Message, 104, False)
            End If
        End Try


        csFehlerzeile = iFehlerzeileAlt     '*** DebugHilfe ***

        STDF_Farbe = satz

    End Function

    ''' <summary>
    ''' Resolves jalousie systems into SSJsys with the counter SSJz.iSys. Unlike the other functions
    ''' it copies no limits or prices, only the short term, the descriptions, the default value and
    ''' the display flags.
    ''' </summary>
    Public Function STDJ_System(ByVal psSystem As String) As Short
        '********************************************************************************************
        'Beschreibung:  Übertragung der System- Standards für die Jalousien
        'Parameter   :  psSystem        (Eingabeparameter)
        'Link        :      ->  Page_Change
        'Return-Code :  index des Systems
        '********************************************************************************************
        Dim idx As Integer
        Dim satz As Short

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6259048             '*** DebugHilfe ***

        '----- suchen in der bereits erfassten Tabelle -----
        For idx = 1 To SSJz.iSys
            If SSJsys(idx).sKbez = psSystem Then
                csFehlerzeile = iFehlerzeileAlt

                STDJ_System = CShort(idx)

                Exit Function
            End If
        Next

        satz = 0

        Try
            ' Uses the system service rather than the system design service, with
            ' AdditionalUnit.Jalousie.
            Dim additionalUnitSystem = Services.Outgoing.GetAdditionalUnitSystemService.Execute(AdditionalUnit.Jalousie, psSystem)

            '----- aufnehmen in die Tabelle -----
            '---Nummer und functions reinsetzen
            SSJz.iSys += 1
            ReDim Preserve SSJsys(SSJz.iSys)
            Utility.Initialize(SSJsys)


            '---Übertragen----
            SSJsys(SSJz.iSys).sKbez = additionalUnitSystem.ShortTerm
            SSJsys(SSJz.iSys).sBez(0) = additionalUnitSystem.Description1
            SSJsys(SSJz.iSys).sBez(1) = additionalUnitSystem.Description2
            ' iDefault is copied as delivered, without the +1 shift applied to group fields.
            SSJsys(SSJz.iSys).iDefault = additionalUnitSystem.Default
            ' iDarstellung collects four boolean options as bit flags: 1 hatching position table,
            ' 2 hatching list, 4 appliance sketch position table and 8 appliance sketch list. For
            ' example, only HatchingList and ApplianceSketchList true gives 2 Or 8 = 10. The bits
            ' are ORed onto whatever value the new entry already holds.
            If additionalUnitSystem.HatchingPositionTable Then
                SSJsys(SSJz.iSys).iDarstellung = SSJsys(SSJz.iSys).iDarstellung Or 1
            End If
            If additionalUnitSystem.HatchingList Then
                SSJsys(SSJz.iSys).iDarstellung = SSJsys(SSJz.iSys).iDarstellung Or 2
            End If
            If additionalUnitSystem.ApplianceSketchPositionTable Then
                SSJsys(SSJz.iSys).iDarstellung = SSJsys(SSJz.iSys).iDarstellung Or 4
            End If
            If additionalUnitSystem.ApplianceSketchList Then
                SSJsys(SSJz.iSys).iDarstellung = SSJsys(SSJz.iSys).iDarstellung Or 8
            End If


            '----Nummer setzen
            satz = SSJz.iSys
        Catch ex As ExchangeException
            ' 1018 marks a failed jalousie system lookup.
            Call ALLG_FEHL_aufnehmen(2, 1018, 12, ex.Message, 104, False)
            If xiProgramm = 1 And xbLesenPos Then
                Call ALLG_FEHL_aufnehmen(4, 1018, 12, ex.Message, 104, False)
            End If
        End Try


        csFehlerzeile = iFehlerzeileAlt     '*** DebugHilfe ***

        STDJ_System = satz
    End Function


    ''' <summary>
    ''' Mirrors STDF_SystemAusf field by field but uses AdditionalUnit.Jalousie, SSJsysausf and
    ''' SSJz.iSysAusf. Because the fly screen and jalousie tables are separate, the same short term
    ''' can be cached once in each with different indices.
    ''' </summary>
    Public Function STDJ_SystemAusf(ByRef psSystemAusf As String) As Short
        '********************************************************************************************
        'Beschreibung:  Übertragung der Systemausführungs- Standards für die Jalousien
        'Parameter   :  psSystemausf    (Eingabeparameter)
        'Link        :      ->  Page_Change
        'Return-Code :  index der Systemausführung
        '********************************************************************************************
        Dim idx As Integer
        Dim satz As Short

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6259050             '*** DebugHilfe ***

        '----- suchen in der bereits erfassten Tabelle -----
        For idx = 1 To SSJz.iSysAusf
            If SSJsysausf(idx).sKbez = psSystemAusf Then
                csFehlerzeile = iFehlerzeileAlt

                STDJ_SystemAusf = CShort(idx)

                Exit Function
            End If
        Next

        satz = 0

        Try
            ' The request differs from the fly screen version only in the AdditionalUnit value
            ' passed.
            Dim additionalUnitSystemDesign = Services.Outgoing.GetAdditionalUnitSystemDesignService.Execute(AdditionalUnit.Jalousie, psSystemAusf)

            '----- aufnehmen in die Tabelle -----
            '---Nummer und functions reinsetzen
            SSJz.iSysAusf += 1
            ' Grows SSJsysausf so that its upper bound equals the raised counter, keeping the
            ' existing entries.
            ReDim Preserve SSJsysausf(SSJz.iSysAusf)
            Utility.Initialize(SSJsysausf)


            '---Übertragen----
            SSJsysausf(SSJz.iSysAusf).sKbez = additionalUnitSystemDesign.ShortTerm
            SSJsysausf(SSJz.iSysAusf).sBez(0) = additionalUnitSystemDesign.Description1
            SSJsysausf(SSJz.iSysAusf).sBez(1) = additionalUnitSystemDesign.Description2
            SSJsysausf(SSJz.iSysAusf).sPreisFormel = additionalUnitSystemDesign.PriceFormula
            SSJsysausf(SSJz.iSysAusf).iVermBasis = additionalUnitSystemDesign.DimensioningBasis
            SSJsysausf(SSJz.iSysAusf).eBrGrz(0) = CSng(additionalUnitSystemDesign.MinimumWidth.Value)
            SSJsysausf(SSJz.iSysAusf).eBrGrz(1) = CSng(additionalUnitSystemDesign.MaximumWidth.Value)
            SSJsysausf(SSJz.iSysAusf).eHoGrz(0) = CSng(additionalUnitSystemDesign.MinimumHeight.Value)
            SSJsysausf(SSJz.iSysAusf).eHoGrz(1) = CSng(additionalUnitSystemDesign.MaximumHeight.Value)
            SSJsysausf(SSJz.iSysAusf).eQmMax = CSng(additionalUnitSystemDesign.MaximumArea.Value)
            ' Same layout as the fly screen table: top, bottom, left and right at indices 0 to 3.
            SSJsysausf(SSJz.iSysAusf).eKorrMass(0) = CSng(additionalUnitSystemDesign.CorrectionDimensionTop.Value)
            SSJsysausf(SSJz.iSysAusf).eKorrMass(1) = CSng(additionalUnitSystemDesign.CorrectionDimensionBottom.Value)
            SSJsysausf(SSJz.iSysAusf).eKorrMass(2) = CSng(additionalUnitSystemDesign.CorrectionDimensionLeft.Value)
            SSJsysausf(SSJz.iSysAusf).eKorrMass(3) = CSng(additionalUnitSystemDesign.CorrectionDimensionRight.Value)
            SSJsysausf(SSJz.iSysAusf).eDiffGriff = CSng(additionalUnitSystemDesign.CorrectionDimensionHandleSide.Value)
            SSJsysausf(SSJz.iSysAusf).iSchraffur = additionalUnitSystemDesign.Hatching
            SSJsysausf(SSJz.iSysAusf).sSkizze = additionalUnitSystemDesign.Sketch
            ' Group 0 from the service is stored as 1.
            SSJsysausf(SSJz.iSysAusf).iSystemGrp = additionalUnitSystemDesign.Group + 1
            SSJsysausf(SSJz.iSysAusf).sArtNr = additionalUnitSystemDesign.ArticleNumber
            SSJsysausf(SSJz.iSysAusf).sArtNrFormel = additionalUnitSystemDesign.Formula


            '----Nummer setzen
            satz = SSJz.iSysAusf
        Catch ex As ExchangeException
            ' 1020 marks a failed jalousie system design lookup.
            Call ALLG_FEHL_aufnehmen(2, 1020, 12, ex.Message, 104, False)
            If xiProgramm = 1 And xbLesenPos Then
                Call ALLG_FEHL_aufnehmen(4, 1020, 12, ex.Message, 104, False)
            End If
        End Try


        csFehlerzeile = iFehlerzeileAlt     '*** DebugHilfe ***

        STDJ_SystemAusf = satz
    End Function

    ''' <summary>
    ''' Resolves jalousie operating types into SSJbed with the counter SSJz.iBedArt, using the same
    ''' field mapping as STDF_BedienArt.
    ''' </summary>
    Public Function STDJ_BedienArt(ByRef psBedArt As String) As Short
        '********************************************************************************************
        'Beschreibung:  Übertragung der Bedienart- Standards für die Jalousien
        'Parameter   :  psBedArt        (Eingabeparameter)
        'Link        :      ->  Page_Change
        'Return-Code :  index der BedienArt
        '********************************************************************************************

        Dim idx As Integer
        Dim satz As Short

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6259052             '*** DebugHilfe ***

        '----- suchen in der bereits erfassten Tabelle -----
        For idx = 1 To SSJz.iBedArt
            If SSJbed(idx).sKbez = psBedArt Then
                csFehlerzeile = iFehlerzeileAlt

                STDJ_BedienArt = CShort(idx)

                Exit Function
            End If
        Next

        satz = 0

        Try
            ' A miss with an ExchangeException leaves SSJbed and its counter untouched.
            Dim additionalUnitAppliance = Services.Outgoing.GetAdditionalUnitApplianceService.Execute(AdditionalUnit.Jalousie, psBedArt)

            '----- aufnehmen in die Tabelle -----
            '---Nummer und functions reinsetzen
            SSJz.iBedArt += 1
            ReDim Preserve SSJbed(SSJz.iBedArt)
            Utility.Initialize(SSJbed)


            With additionalUnitAppliance
                '---Übertragen----
                SSJbed(SSJz.iBedArt).sKbez = .ShortTerm
                SSJbed(SSJz.iBedArt).sBez(0) = .Description1
                SSJbed(SSJz.iBedArt).sBez(1) = .Description2
                SSJbed(SSJz.iBedArt).sPreisFormel = .PriceFormula
                SSJbed(SSJz.iBedArt).eBrMax = CSng(.MaximumWidth)
                SSJbed(SSJz.iBedArt).eHoMax = CSng(.MaximumHeight)
                SSJbed(SSJz.iBedArt).eQmMax = CSng(.MaximumArea)
                SSJbed(SSJz.iBedArt).eKorrMassBedienSeite = CSng(.CorrectionDimension)
                SSJbed(SSJz.iBedArt).sSkizze = .Sketch
                ' An OverflowException from CShort on an out-of-range sketch size passes through
                ' the ExchangeException handler.
                SSJbed(SSJz.iBedArt).iBreiteSkizze = CShort(.SketchWidth)
                SSJbed(SSJz.iBedArt).iHoeheSkizze = CShort(.SketchHeight)
                SSJbed(SSJz.iBedArt).iLageSkizze = .SketchPosition
                ' Stored one higher than delivered, as in the fly screen table.
                SSJbed(SSJz.iBedArt).iBedienGrp = .Group + 1
                SSJbed(SSJz.iBedArt).sArtNr = .ArticleNumber
                SSJbed(SSJz.iBedArt).sArtNrFormel = .Formula

                '----Nummer setzen
                satz = SSJz.iBedArt
            End With
        Catch ex As ExchangeException
            ' 1022 marks a failed jalousie operating type lookup.
            Call ALLG_FEHL_aufnehmen(2, 1022, 12, ex.Message, 104, False)
            If xiProgramm = 1 And xbLesenPos Then
                Call ALLG_FEHL_aufnehmen(4, 1022, 12, ex.Message, 104, False)
            End If

        End Try

        csFehlerzeile = iFehlerzeileAlt     '*** DebugHilfe ***

        ' Returns 0 after a logged failure, otherwise the index of the newly appended entry.
        STDJ_BedienArt = satz
    End Function

End Module
