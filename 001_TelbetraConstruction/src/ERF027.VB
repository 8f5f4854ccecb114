Imports System.Math
Imports Telbetra.Construction.Types

Public Module erf027

    Const klModul As Int16 = 6012
    Const klModulID As Int32 = 6012000

#Region "Glas-Routinen"

    '********************************************************************************************
    ' Glas modellierung
    '********************************************************************************************

    Public Sub GLAS_MODELL_Daten(ByRef pbGefunden As Boolean, _
                                 ByRef psMuster As String, _
                                 ByRef piAnzSeite As Short, _
                                 ByRef ptMS() As modellseite, _
                                 ByRef piIndex() As Short, _
                                 ByRef ptModell() As Modelltyp)

        Dim lErrZeile As Int32 = csFehlerzeile

        csFehlerzeile = 6012002

        Select Case piAnzSeite

            Case 2
                GLAS_MODELL_Daten_2(psMuster, piAnzSeite, ptMS, piIndex, ptModell)

            Case 3
                GLAS_MODELL_Daten_3(pbGefunden, psMuster, piAnzSeite, ptMS, piIndex, ptModell)

            Case 4
                GLAS_MODELL_Daten_4(pbGefunden, psMuster, piAnzSeite, ptMS, piIndex, ptModell)

            Case 5
                GLAS_MODELL_Daten_5(psMuster, piAnzSeite, ptMS, piIndex, ptModell)

            Case 6
                GLAS_MODELL_Daten_6(pbGefunden, psMuster, piAnzSeite, ptMS, piIndex, ptModell)

            Case Else
                GLAS_MODELL_Daten_Rest(pbGefunden, psMuster, piAnzSeite, ptMS, piIndex, ptModell)

        End Select

        csFehlerzeile = lErrZeile

    End Sub

    Public Sub GLAS_MODELL_Daten_2(ByRef psMuster As String, _
                                   ByRef piAnzSeite As Short, _
                                   ByRef ptMS() As modellseite, _
                                   ByRef piIndex() As Short, _
                                   ByRef ptModell() As Modelltyp)

        Dim lErrZeile As Int32 = csFehlerzeile
        Dim eStich As Single
        '********************************************************************************************

        csFehlerzeile = 6012004

        '2 Seiten
        ' Drehen
        GLAS_MODELL_Drehen(piIndex(1), piAnzSeite, ptMS, ptModell(1).tOnline.eDrehwinkel)

        Select Case psMuster
            Case "AD1", "AD2"
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                GLAS_MODELL_Daten_Stich(piIndex(2), ptMS, eStich)
                ptModell(1).tOnline.eRadius(0) = ptMS(piIndex(2)).radius
                ptModell(1).tOnline.eStich(0) = eStich
                ptModell(1).tOnline.eHoehe(0) = eStich
        End Select

        csFehlerzeile = lErrZeile

    End Sub

    Public Sub GLAS_MODELL_Daten_3(ByRef pbGefunden As Boolean, _
                                   ByRef psMuster As String, _
                                   ByRef piAnzSeite As Short, _
                                   ByRef ptMS() As modellseite, _
                                   ByRef piIndex() As Short, _
                                   ByRef ptModell() As Modelltyp)

        Dim lErrZeile As Int32 = csFehlerzeile
        Dim eStich As Single
        Dim eTestStich As Single
        '********************************************************************************************

        csFehlerzeile = 6012006

        '3 Seiten
        Select Case psMuster

            Case "BAA2"
                ' Drehen: liegender Bogen
                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(1)).ay - ptMS(piIndex(1)).ey)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(2)).ex)

            Case "ADA3"

                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(1)).ay - ptMS(piIndex(1)).ey)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(3)).ax - ptMS(piIndex(3)).ex)

                ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(2)).ex)
                GLAS_MODELL_Daten_Stich(piIndex(2), ptMS, eStich)
                ptModell(1).tOnline.eRadius(0) = ptMS(piIndex(2)).radius
                ptModell(1).tOnline.eStich(0) = eStich

                eTestStich = Sqrt(ptModell(1).tOnline.eBreite(1) * ptModell(1).tOnline.eBreite(1) + _
                                  ptModell(1).tOnline.eHoehe(0) * ptModell(1).tOnline.eHoehe(0)) / 2

                If ptModell(1).tOnline.eStich(0) > eTestStich Or _
                   ptModell(1).tOnline.eRadius(0) < eTestStich Then

                    pbGefunden = False
                End If

                If Minimum(ptMS(piIndex(2)).ax, ptMS(piIndex(2)).ex) < ptMS(piIndex(2)).mpx And _
                    ptMS(piIndex(2)).mpx < Maximum(ptMS(piIndex(2)).ax, ptMS(piIndex(2)).ex) Then

                    pbGefunden = False
                End If

                If Minimum(ptMS(piIndex(2)).ay, ptMS(piIndex(2)).ey) < ptMS(piIndex(2)).mpy And _
                    ptMS(piIndex(2)).mpy < Maximum(ptMS(piIndex(2)).ay, ptMS(piIndex(2)).ey) Then

                    pbGefunden = False
                End If

            Case Else
                ' Drehen
                GLAS_MODELL_Drehen(piIndex(1), piAnzSeite, ptMS, ptModell(1).tOnline.eDrehwinkel)

                Select Case psMuster

                    Case "BAA1"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)

                    Case "AAA1"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                        ptModell(1).tOnline.eDrehwinkel = ALLG_MOD(ptModell(1).tOnline.eDrehwinkel, 60)

                    Case "AAA2", "ACA2"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                        ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(2)).ex)

                    Case "ADA1", "ADB1"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(3)).ay - ptMS(piIndex(3)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                        GLAS_MODELL_Daten_Stich(piIndex(2), ptMS, eStich)
                        ptModell(1).tOnline.eRadius(0) = ptMS(piIndex(2)).radius
                        ptModell(1).tOnline.eStich(0) = eStich

                    Case "ADA2", "ADB2", "AEA", "AEB", "AFA", "AFB"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(3)).ay - ptMS(piIndex(3)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                        ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(2)).ex)
                        GLAS_MODELL_Daten_Stich(piIndex(2), ptMS, eStich)
                        ptModell(1).tOnline.eRadius(0) = ptMS(piIndex(2)).radius
                        ptModell(1).tOnline.eStich(0) = eStich

                        eTestStich = Sqrt(ptModell(1).tOnline.eBreite(1) * ptModell(1).tOnline.eBreite(1) + _
                                          ptModell(1).tOnline.eHoehe(0) * ptModell(1).tOnline.eHoehe(0)) / 2

                        If ptModell(1).tOnline.eStich(0) > eTestStich Or _
                           ptModell(1).tOnline.eRadius(0) < eTestStich Then

                            pbGefunden = False
                        End If

                        If Minimum(ptMS(piIndex(2)).ax, ptMS(piIndex(2)).ex) < ptMS(piIndex(2)).mpx And _
                            ptMS(piIndex(2)).mpx < Maximum(ptMS(piIndex(2)).ax, ptMS(piIndex(2)).ex) Then

                            pbGefunden = False
                        End If

                        If Minimum(ptMS(piIndex(2)).ay, ptMS(piIndex(2)).ey) < ptMS(piIndex(2)).mpy And _
                            ptMS(piIndex(2)).mpy < Maximum(ptMS(piIndex(2)).ay, ptMS(piIndex(2)).ey) Then

                            pbGefunden = False
                        End If

                    Case "ABD", "ABD1", "ACD"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                        ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(3)).ax - ptMS(piIndex(3)).ex)
                        GLAS_MODELL_Daten_Stich(piIndex(3), ptMS, eStich)
                        ptModell(1).tOnline.eRadius(0) = ptMS(piIndex(3)).radius
                        ptModell(1).tOnline.eStich(0) = eStich

                        eTestStich = Sqrt(ptModell(1).tOnline.eBreite(1) * ptModell(1).tOnline.eBreite(1) + _
                                          ptModell(1).tOnline.eHoehe(0) * ptModell(1).tOnline.eHoehe(0)) / 2

                        If ptModell(1).tOnline.eStich(0) > eTestStich Or _
                           ptModell(1).tOnline.eRadius(0) < eTestStich Then

                            pbGefunden = False
                        End If

                        If Minimum(ptMS(piIndex(3)).ax, ptMS(piIndex(3)).ex) < ptMS(piIndex(3)).mpx And _
                            ptMS(piIndex(3)).mpx < Maximum(ptMS(piIndex(3)).ax, ptMS(piIndex(3)).ex) Then

                            pbGefunden = False
                        End If

                        If Minimum(ptMS(piIndex(3)).ay, ptMS(piIndex(3)).ey) < ptMS(piIndex(3)).mpy And _
                            ptMS(piIndex(3)).mpy < Maximum(ptMS(piIndex(3)).ay, ptMS(piIndex(3)).ey) Then

                            pbGefunden = False
                        End If

                End Select

        End Select

        csFehlerzeile = lErrZeile
        Exit Sub

    End Sub

    Public Sub GLAS_MODELL_Daten_4(ByRef pbGefunden As Boolean, _
                                   ByRef psMuster As String, _
                                   ByRef piAnzSeite As Short, _
                                   ByRef ptMS() As modellseite, _
                                   ByRef piIndex() As Short, _
                                   ByRef ptModell() As Modelltyp)

        Dim lErrZeile As Int32 = csFehlerzeile
        Dim eStich As Single
        Dim eTestStich As Single
        '********************************************************************************************

        csFehlerzeile = 6012008

        Select Case psMuster
            Case "AACAX", "ACACX", "ACCAX", "ACCC"
                GLAS_MODELL_Daten4Vierecke(pbGefunden, psMuster, piAnzSeite, ptMS, piIndex, ptModell)
        End Select

        Select Case psMuster

            Case "BACA2"
                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(1)).ey - ptMS(piIndex(1)).ay)
                ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(3)).ay - ptMS(piIndex(3)).ey)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(2)).ex)
                ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(4)).ax - ptMS(piIndex(4)).ex)

            Case "BCAC2"
                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(3)).ay - ptMS(piIndex(3)).ey)
                ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(1)).ay - ptMS(piIndex(1)).ey)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(4)).ax - ptMS(piIndex(4)).ex)
                ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(2)).ex)

            Case "AACA1"
                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(4)).ay - ptMS(piIndex(4)).ey)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(2)).ex)
                ptModell(1).tOnline.eBreite(2) = Abs(ptMS(piIndex(1)).ex - ptMS(piIndex(3)).ex)

            Case "AACA2"
                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(1)).ay - ptMS(piIndex(1)).ey)
                ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(3)).ay - ptMS(piIndex(3)).ey)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(2)).ex)
                ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                ptModell(1).tOnline.eBreite(2) = Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(3)).ex)

            Case "AACA3"
                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(1)).ay - ptMS(piIndex(1)).ey)
                ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(3)).ay - ptMS(piIndex(3)).ey)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(2)).ex)
                ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                ptModell(1).tOnline.eBreite(2) = Abs(ptMS(piIndex(4)).ax - ptMS(piIndex(4)).ex)

            Case "AACA4"
                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(4)).ay - ptMS(piIndex(4)).ey)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(2)).ex)
                ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(2)).ex)
                ptModell(1).tOnline.eBreite(2) = Abs(ptMS(piIndex(3)).ax - ptMS(piIndex(3)).ex)

            Case "ACAC5"
                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(4)).ay - ptMS(piIndex(4)).ey)
                ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ex - ptMS(piIndex(3)).ex)
                ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(2)).ex)
                ptModell(1).tOnline.eBreite(2) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)

            Case "ACAC6"
                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(3)).ay - ptMS(piIndex(3)).ey)
                ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(1)).ay - ptMS(piIndex(1)).ey)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(3)).ex)
                ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                ptModell(1).tOnline.eBreite(2) = Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(2)).ex)

            Case "ACCA3"
                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(4)).ay - ptMS(piIndex(4)).ey)
                ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(4)).ax - ptMS(piIndex(4)).ex)
                ptModell(1).tOnline.eBreite(2) = Abs(ptMS(piIndex(3)).ax - ptMS(piIndex(4)).ex)

            Case "ACCA4"
                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(4)).ay - ptMS(piIndex(4)).ey)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(2)).ex)
                ptModell(1).tOnline.eBreite(2) = Abs(ptMS(piIndex(1)).ex - ptMS(piIndex(3)).ex)

            Case Else

                ' Drehen
                GLAS_MODELL_Drehen(piIndex(1), piAnzSeite, ptMS, ptModell(1).tOnline.eDrehwinkel)


                Select Case psMuster

                    Case "BBBB"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)

                    Case "BACB"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                        ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(4)).ay - ptMS(piIndex(4)).ey)

                    Case "BCAB"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(4)).ay - ptMS(piIndex(4)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                        ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)

                    Case "BACA1"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(4)).ay - ptMS(piIndex(4)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                        ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(3)).ax - ptMS(piIndex(3)).ex)

                    Case "BCAA", "BCBA", "BCCA"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(4)).ay - ptMS(piIndex(4)).ey)
                        ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                        ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(3)).ax - ptMS(piIndex(3)).ex)

                    Case "AACB", "ABCB", "ACCB"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(4)).ay - ptMS(piIndex(4)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                        ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(3)).ax - ptMS(piIndex(3)).ex)

                    Case "BCAC1"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(4)).ay - ptMS(piIndex(4)).ey)
                        ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(3)).ax - ptMS(piIndex(3)).ex)
                        ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)

                    Case "ACAC1"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        If ptMS(piIndex(2)).kurs = 2 Or _
                           ptMS(piIndex(2)).kurs = 6 Then
                            ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ex - ptMS(piIndex(3)).ex)
                        Else
                            psMuster = "ACAC2"
                            ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(3)).ax)
                        End If
                        ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(2)).ex)

                    Case "ACAC3"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ex - ptMS(piIndex(3)).ex)
                        ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(2)).ex)
                        ptModell(1).tOnline.eBreite(2) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)

                    Case "ACAC4"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(3)).ax)
                        ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(4)).ax - ptMS(piIndex(4)).ex)
                        ptModell(1).tOnline.eBreite(2) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)

                    Case "ACCA1"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                        ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(2)).ex)
                        ptModell(1).tOnline.eBreite(2) = Abs(ptMS(piIndex(1)).ex - ptMS(piIndex(3)).ex)

                    Case "ADAI", "ADBI", "ADCI"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ex - ptMS(piIndex(3)).ex)
                        ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(1)).ex - ptMS(piIndex(1)).ax)

                        GLAS_MODELL_Daten_Stich(piIndex(2), ptMS, eStich)
                        ptModell(1).tOnline.eRadius(0) = ptMS(piIndex(2)).radius
                        ptModell(1).tOnline.eStich(0) = eStich
                        GLAS_MODELL_Daten_Stich(piIndex(4), ptMS, eStich)
                        ptModell(1).tOnline.eRadius(1) = ptMS(piIndex(4)).radius
                        ptModell(1).tOnline.eStich(1) = eStich

                    Case "BBEB1"
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                        ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        GLAS_MODELL_Daten_Stich(piIndex(3), ptMS, eStich)
                        ptModell(1).tOnline.eRadius(0) = ptMS(piIndex(3)).radius
                        ptModell(1).tOnline.eStich(0) = eStich
                        ptModell(1).tOnline.eHoehe(0) = ptModell(1).tOnline.eHoehe(1) + eStich

                    Case "BAFB"

                        If ptMS(piIndex(3)).mpx > ptMS(piIndex(1)).ex And _
                           ptMS(piIndex(3)).mpx < ptMS(piIndex(1)).ax Then
                            psMuster = psMuster + "P"
                            csFehlerzeile = lErrZeile
                            Exit Sub
                        End If

                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(4)).ay - ptMS(piIndex(4)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                        GLAS_MODELL_Daten_Stich(piIndex(3), ptMS, eStich)
                        ptModell(1).tOnline.eRadius(0) = ptMS(piIndex(3)).radius
                        ptModell(1).tOnline.eStich(0) = eStich

                        eTestStich = Sqrt(ptModell(1).tOnline.eBreite(0) * ptModell(1).tOnline.eBreite(0) + _
                                          (ptModell(1).tOnline.eHoehe(0) - ptModell(1).tOnline.eHoehe(1)) * _
                                          (ptModell(1).tOnline.eHoehe(0) - ptModell(1).tOnline.eHoehe(1))) / 2

                        If ptModell(1).tOnline.eRadius(0) < eTestStich Or _
                           ptModell(1).tOnline.eStich(0) > eTestStich Then

                            pbGefunden = False
                        End If

                    Case "BCDB"

                        If ptMS(piIndex(3)).mpx > ptMS(piIndex(1)).ex And _
                           ptMS(piIndex(3)).mpx < ptMS(piIndex(1)).ax Then
                            psMuster = psMuster + "P"
                            csFehlerzeile = lErrZeile
                            Exit Sub
                        End If


                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(4)).ay - ptMS(piIndex(4)).ey)
                        ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                        GLAS_MODELL_Daten_Stich(piIndex(3), ptMS, eStich)
                        ptModell(1).tOnline.eRadius(0) = ptMS(piIndex(3)).radius
                        ptModell(1).tOnline.eStich(0) = eStich

                        eTestStich = Sqrt(ptModell(1).tOnline.eBreite(0) * ptModell(1).tOnline.eBreite(0) + _
                                          (ptModell(1).tOnline.eHoehe(0) - ptModell(1).tOnline.eHoehe(1)) * _
                                          (ptModell(1).tOnline.eHoehe(0) - ptModell(1).tOnline.eHoehe(1))) / 2

                        If ptModell(1).tOnline.eRadius(0) < eTestStich Or _
                           ptModell(1).tOnline.eStich(0) > eTestStich Then

                            pbGefunden = False
                        End If

                    Case "BBEB2"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey) + _
                                                        ptMS(piIndex(3)).radius
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                        ptModell(1).tOnline.eRadius(0) = ptMS(piIndex(3)).radius
                        ptModell(1).tOnline.eStich(0) = ptModell(1).tOnline.eRadius(0)

                End Select

        End Select

        csFehlerzeile = lErrZeile
        Exit Sub

    End Sub

    Public Sub GLAS_MODELL_Daten_5(ByRef psMuster As String, _
                                   ByRef piAnzSeite As Short, _
                                   ByRef ptMS() As modellseite, _
                                   ByRef piIndex() As Short, _
                                   ByRef ptModell() As Modelltyp)

        Dim lErrZeile As Int32 = csFehlerzeile
        '********************************************************************************************

        csFehlerzeile = 6012010

        ' Daten auswerten
        Select Case psMuster

            Case "BBCCB2"
                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(1)).ay - ptMS(piIndex(1)).ey)
                ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(3)).ay - ptMS(piIndex(3)).ey)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(2)).ex)
                ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(5)).ax - ptMS(piIndex(5)).ex)

            Case "CAAAC1", "CABAC1", "CACAC1", "CBABC1", "CBCBC1", "CCACC1", "CCCCC1"
                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(1)).ay - ptMS(piIndex(3)).ey)
                ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(3)).ax - ptMS(piIndex(5)).ax)
                ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)

            Case Else
                ' Drehen
                GLAS_MODELL_Drehen(piIndex(1), piAnzSeite, ptMS, ptModell(1).tOnline.eDrehwinkel)

                Select Case psMuster

                    Case "BBCCB1"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(5)).ay - ptMS(piIndex(5)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                        ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(3)).ax - ptMS(piIndex(3)).ex)

                    Case "BACCB"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(5)).ay - ptMS(piIndex(5)).ey)
                        ptModell(1).tOnline.eHoehe(2) = Abs(ptMS(piIndex(1)).ay - ptMS(piIndex(3)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                        ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(3)).ax - ptMS(piIndex(3)).ex)

                    Case "BCCAB"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(5)).ay - ptMS(piIndex(5)).ey)
                        ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eHoehe(2) = Abs(ptMS(piIndex(1)).ay - ptMS(piIndex(3)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                        ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(4)).ax - ptMS(piIndex(4)).ex)

                    Case "BCACB1", "BCBCB1", "BCCCB1"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(1)).ay - ptMS(piIndex(3)).ey)
                        ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eHoehe(2) = Abs(ptMS(piIndex(5)).ay - ptMS(piIndex(5)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                        ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(3)).ax - ptMS(piIndex(3)).ex)

                    Case "BCCCA1"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(5)).ay - ptMS(piIndex(5)).ey)
                        ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                        ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(3)).ax - ptMS(piIndex(3)).ex)
                        ptModell(1).tOnline.eBreite(2) = Abs(ptMS(piIndex(1)).ex - ptMS(piIndex(4)).ex)

                    Case "ACCCB1"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(5)).ay - ptMS(piIndex(5)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                        ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(4)).ax - ptMS(piIndex(4)).ex)
                        ptModell(1).tOnline.eBreite(2) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(3)).ax)

                    Case "BCCAC1"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(5)).ay - ptMS(piIndex(5)).ey)
                        ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ex - ptMS(piIndex(4)).ex)
                        ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(3)).ax - ptMS(piIndex(3)).ex)
                        ptModell(1).tOnline.eBreite(2) = Abs(ptMS(piIndex(1)).ex - ptMS(piIndex(1)).ax)

                    Case "CACCB1"
                        ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                        ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(5)).ay - ptMS(piIndex(5)).ey)
                        ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(2)).ex)
                        ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(4)).ax - ptMS(piIndex(4)).ex)
                        ptModell(1).tOnline.eBreite(2) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)


                End Select

        End Select

        csFehlerzeile = lErrZeile
        Exit Sub

    End Sub


    Public Sub GLAS_MODELL_Daten_6(ByRef pbGefunden As Boolean, _
                                   ByRef psMuster As String, _
                                   ByRef piAnzSeite As Short, _
                                   ByRef ptMS() As modellseite, _
                                   ByRef piIndex() As Short, _
                                   ByRef ptModell() As Modelltyp)

        Dim lErrZeile As Int32 = csFehlerzeile
        Dim eStich As Single
        '********************************************************************************************

        csFehlerzeile = 6012012

        ' Drehen, wenn noetig
        If psMuster <> "BCCBCC2" Then
            GLAS_MODELL_Drehen(piIndex(1), piAnzSeite, ptMS, ptModell(1).tOnline.eDrehwinkel)
        End If

        ' Daten auswerten
        Select Case psMuster

            Case "BCCCCB1"
                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(1)).ay - ptMS(piIndex(3)).ey)
                ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                ptModell(1).tOnline.eHoehe(2) = Abs(ptMS(piIndex(6)).ay - ptMS(piIndex(6)).ey)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(3)).ax - ptMS(piIndex(3)).ex)
                ptModell(1).tOnline.eBreite(2) = Abs(ptMS(piIndex(1)).ex - ptMS(piIndex(4)).ex)

            Case "BCCBCC1"
                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(1)).ay - ptMS(piIndex(3)).ey)
                ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                ptModell(1).tOnline.eHoehe(2) = Abs(ptMS(piIndex(6)).ay - ptMS(piIndex(6)).ey)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ex - ptMS(piIndex(6)).ax)
                ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(3)).ax - ptMS(piIndex(3)).ex)
                ptModell(1).tOnline.eBreite(2) = Abs(ptMS(piIndex(1)).ex - ptMS(piIndex(1)).ax)

            Case "BCCBCC2"
                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(4)).ey)
                ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(1)).ay - ptMS(piIndex(1)).ey)
                ptModell(1).tOnline.eHoehe(2) = Abs(ptMS(piIndex(3)).ay - ptMS(piIndex(3)).ey)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(3)).ex)
                ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(6)).ax - ptMS(piIndex(6)).ex)
                ptModell(1).tOnline.eBreite(2) = Abs(ptMS(piIndex(2)).ax - ptMS(piIndex(2)).ex)

            Case "CACCAC1", "BCCBCC3", "CCCCCC1"
                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(1)).ay - ptMS(piIndex(3)).ey)
                ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(2)).ex - ptMS(piIndex(6)).ax)
                ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)

            Case "BCFCFB1"
                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(4)).ay)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                GLAS_MODELL_Daten_Stich(piIndex(3), ptMS, eStich)
                ptModell(1).tOnline.eRadius(0) = ptMS(piIndex(3)).radius
                ptModell(1).tOnline.eStich(0) = eStich
                GLAS_MODELL_Daten_Stich(piIndex(5), ptMS, eStich)
                ptModell(1).tOnline.eRadius(1) = ptMS(piIndex(5)).radius
                ptModell(1).tOnline.eStich(1) = eStich

                If ptModell(1).tOnline.eBreite(0) < ptModell(1).tOnline.eRadius(0) + ptModell(1).tOnline.eRadius(1) Then
                    pbGefunden = False
                End If

            Case "BCFCFB2"
                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(4)).ay)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(1)).ax - ptMS(piIndex(1)).ex)
                GLAS_MODELL_Daten_Stich(piIndex(5), ptMS, eStich)
                ptModell(1).tOnline.eRadius(0) = ptMS(piIndex(5)).radius
                ptModell(1).tOnline.eStich(0) = eStich
                GLAS_MODELL_Daten_Stich(piIndex(3), ptMS, eStich)
                ptModell(1).tOnline.eRadius(1) = ptMS(piIndex(3)).radius
                ptModell(1).tOnline.eStich(1) = eStich

                If ptModell(1).tOnline.eBreite(0) < ptModell(1).tOnline.eRadius(0) + ptModell(1).tOnline.eRadius(1) Then
                    pbGefunden = False
                End If

        End Select

        csFehlerzeile = lErrZeile
        Exit Sub

    End Sub

    Public Sub GLAS_MODELL_Daten_Rest(ByRef pbGefunden As Boolean, _
                                      ByRef psMuster As String, _
                                      ByRef piAnzSeite As Short, _
                                      ByRef ptMS() As modellseite, _
                                      ByRef piIndex() As Short, _
                                      ByRef ptModell() As Modelltyp)

        Dim lErrZeile As Int32 = csFehlerzeile
        Dim eStich As Single
        '********************************************************************************************

        csFehlerzeile = 6012014

        ' Daten auswerten
        Select Case psMuster

            Case "CFCFCFCF1"
                ' Drehen
                GLAS_MODELL_Drehen(piIndex(1), piAnzSeite, ptMS, ptModell(1).tOnline.eDrehwinkel)

                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(1)).ay - ptMS(piIndex(5)).ay)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(3)).ax - ptMS(piIndex(7)).ex)
                GLAS_MODELL_Daten_Stich(piIndex(4), ptMS, eStich)
                ptModell(1).tOnline.eRadius(0) = ptMS(piIndex(4)).radius
                ptModell(1).tOnline.eStich(0) = eStich
                GLAS_MODELL_Daten_Stich(piIndex(6), ptMS, eStich)
                ptModell(1).tOnline.eRadius(1) = ptMS(piIndex(6)).radius
                ptModell(1).tOnline.eStich(1) = eStich
                GLAS_MODELL_Daten_Stich(piIndex(8), ptMS, eStich)
                ptModell(1).tOnline.eRadius(2) = ptMS(piIndex(8)).radius
                ptModell(1).tOnline.eStich(2) = eStich
                GLAS_MODELL_Daten_Stich(piIndex(2), ptMS, eStich)
                ptModell(1).tOnline.eRadius(3) = ptMS(piIndex(2)).radius
                ptModell(1).tOnline.eStich(3) = eStich

                If ptModell(1).tOnline.eBreite(0) < ptModell(1).tOnline.eRadius(0) + ptModell(1).tOnline.eRadius(1) _
                    Or _
                   ptModell(1).tOnline.eBreite(0) < ptModell(1).tOnline.eRadius(2) + ptModell(1).tOnline.eRadius(3) Then

                    pbGefunden = False
                    csFehlerzeile = lErrZeile
                    Exit Sub

                End If

                If ptModell(1).tOnline.eHoehe(0) < ptModell(1).tOnline.eRadius(0) + ptModell(1).tOnline.eRadius(3) _
                    Or _
                   ptModell(1).tOnline.eHoehe(0) < ptModell(1).tOnline.eRadius(1) + ptModell(1).tOnline.eRadius(2) Then

                    pbGefunden = False
                    csFehlerzeile = lErrZeile
                    Exit Sub

                End If

            Case "CCCCCCCC1"
                ptModell(1).tOnline.eHoehe(0) = Abs(ptMS(piIndex(1)).ay - ptMS(piIndex(5)).ay)
                ptModell(1).tOnline.eHoehe(1) = Abs(ptMS(piIndex(1)).ay - ptMS(piIndex(3)).ey)
                ptModell(1).tOnline.eHoehe(2) = Abs(ptMS(piIndex(2)).ay - ptMS(piIndex(2)).ey)
                ptModell(1).tOnline.eBreite(0) = Abs(ptMS(piIndex(2)).ex - ptMS(piIndex(8)).ax)
                ptModell(1).tOnline.eBreite(1) = Abs(ptMS(piIndex(1)).ex - ptMS(piIndex(1)).ax)

        End Select

        csFehlerzeile = lErrZeile
        Exit Sub

    End Sub

    Public Sub GLAS_MODELL_Daten_Stich(ByRef piSeite As Short, _
                                       ByRef ptMS() As modellseite, _
                                       ByRef peStich As Single)

        Dim lErrZeile As Int32 = csFehlerzeile
        Dim eAxAyEx As Single
        Dim eyPlus As Single
        Dim ey_ As Single
        Dim h As Single
        Dim ax As Single
        Dim ex As Single
        Dim ay As Single
        Dim ey As Single
        Dim mpx As Single
        Dim mpy As Single
        Dim radius As Single
        Dim typ As Char
        Dim ptypS As String = String.Empty
        '********************************************************************************************

        csFehlerzeile = 6012016

        ax = ptMS(piSeite).ax
        ex = ptMS(piSeite).ex
        ay = ptMS(piSeite).ay
        ey = ptMS(piSeite).ey
        mpx = ptMS(piSeite).mpx
        mpy = ptMS(piSeite).mpy
        radius = ptMS(piSeite).radius
        typ = ptMS(piSeite).typ
        ptypS = typ.ToString

        ' Stich ermitteln
        eAxAyEx = (ax - ex) * (ax - ex) + (ay - ey) * (ay - ey)
        h = radius * radius - eAxAyEx / 4

        If h + 0.001 < 0 Then
            peStich = 0
            csFehlerzeile = lErrZeile
            Exit Sub
        Else
            ' Rundungsfehler beheben:
            If h < 0 Then h = 0
        End If

        ey_ = radius - Sqrt(h)
        eyPlus = radius + Sqrt(h)

        Select Case Vonrechtsoderlinks("O", 0, ax, ay, ex, ey, mpx, mpy)

            Case 1 ' der Bogen liegt unten
                If ptypS = "a" Then peStich = eyPlus Else peStich = ey_

            Case -1 ' der Bogen liegt oben
                If ptypS = "a" Then peStich = ey_ Else peStich = eyPlus

            Case Else ' nur Sehen
                peStich = ey_

        End Select

        csFehlerzeile = lErrZeile
        Exit Sub

    End Sub

    Public Sub GLAS_MODELL_Daten4Vierecke(ByRef pbGefunden As Boolean, _
                                          ByRef psMuster As String, _
                                          ByRef piAnzSeite As Short, _
                                          ByRef ptMS() As modellseite, _
                                          ByRef piIndex() As Short, _
                                          ByRef ptModell() As Modelltyp)

        '********************************************************************************************
        '
        ' 1. richtige Überckseite suchen
        ' 2. nach rechts drehen
        ' 3. Muster neu suchen
        '
        '********************************************************************************************

        Dim iAnzahl As Short

        Dim lErrZeile As Int32 = csFehlerzeile

        Dim iLaufIndex As Short
        Dim iIndex As Short
        Dim iDrehseite As Short
        Dim iIndexzahl As Int32
        Dim piegeljIndex(3) As Short
        Dim pssubmuster As String = String.Empty
        Dim i As Int32
        Dim j As Int32
        Dim k As Int32
        '********************************************************************************************

        csFehlerzeile = 6012018

        iIndex = piIndex(1)

        For iAnzahl = 1 To piAnzSeite
            If ptMS(piIndex(iAnzahl)).kurs = 7 Then
                iIndex = piIndex(iAnzahl)
                Exit For
            End If
        Next

        ' Drehen
        GLAS_MODELL_Drehen(iIndex, piAnzSeite, ptMS, ptModell(1).tOnline.eDrehwinkel)

        For iAnzahl = 1 To 3
            piegeljIndex(iAnzahl) = (iIndex + iAnzahl) Mod 4
            If piegeljIndex(iAnzahl) = 0 Then piegeljIndex(iAnzahl) = 4
        Next

        ' Muster suchen
        i = Math.Abs(-(ptMS(piegeljIndex(1)).ax < ptMS(piegeljIndex(1)).ex))
        j = Math.Abs(-(ptMS(piegeljIndex(2)).ay < ptMS(piegeljIndex(2)).ey))
        k = Math.Abs(-(ptMS(piegeljIndex(3)).ax < ptMS(piegeljIndex(3)).ex))
        pssubmuster = i & j & k

        Select Case pssubmuster
            Case "101"
                psMuster = "AACA1"
                iDrehseite = iIndex - piIndex(1)

            Case "111"
                psMuster = "AACA2"
                iDrehseite = iIndex - piIndex(2)

            Case "100"
                psMuster = "AACA3"
                iDrehseite = iIndex - piIndex(4)

            Case "011"
                psMuster = "AACA4"
                iDrehseite = iIndex - piIndex(3)

            Case "110"
                psMuster = "ACAC5"
                iDrehseite = iIndex - piIndex(1)

            Case "001"
                psMuster = "ACAC6"
                iDrehseite = iIndex - piIndex(2)

            Case "000"
                psMuster = "ACCA3"
                iDrehseite = iIndex - piIndex(3)

            Case "010"
                psMuster = "ACCA4"
                iDrehseite = iIndex - piIndex(3)
            Case Else
                pbGefunden = False
                psMuster = String.Empty
        End Select

        If iDrehseite < 0 Then
            iDrehseite = iDrehseite + piAnzSeite
        End If

        If iDrehseite > 0 Then
            GLAS_MODELL_RotiereIndex(iDrehseite, piAnzSeite, piIndex)
        End If

        csFehlerzeile = lErrZeile

    End Sub

    Public Sub GLAS_MODELL_Drehen(ByVal piDrehseite As Int32, _
                                  ByVal piAnzSeite As Int32, _
                                  ByRef ptMS() As modellseite, _
                                  ByRef peDrehwinkel As Single)

        '********************************************************************************************
        '
        '       Seiten so drehen, dass BAB nach oben. Beim Drehen wird eDrehwinkel übergeben,
        '       da man den später wieder braucht (fürs Modell in der DB).
        '
        '********************************************************************************************

        Dim lErrZeile As Int32 = csFehlerzeile
        Dim iZaehlerDrehen As Int32
        Dim iFolgeseite As Int32
        Dim eDrehpunktX As Double
        Dim eDrehpunktY As Double
        Dim eAlpha As Double
        Dim eNeuX As Double
        Dim eNeuY As Double
        '********************************************************************************************

        csFehlerzeile = 6012020

        ' Richtung des Anfangspunktes bestimmen
        Select Case ptMS(piDrehseite).kurs

            Case 0, 2 ' blank oder Kreis von unten nach obtn
                ' An allen Eck- und ggf. Mittelpunkten sine/cosinus anbringen und drehen
                eAlpha = ALLG_Winkel(" *", ptMS(piDrehseite).ax, ptMS(piDrehseite).ay, ptMS(piDrehseite).ax + 100, _
                                                            ptMS(piDrehseite).ay, _
                                                            ptMS(piDrehseite).ex, _
                                                            ptMS(piDrehseite).ey, _
                                                            3.141593)
                ' PI enspricht 180
                eAlpha = eAlpha - 180

            Case 1 ' von links nach rechts
                eAlpha = -90

            Case 3 ' von oben nach unten
                eAlpha = -180

            Case 4, 6 ' Kreis von oben nach unten
                ' An allen Eck- und ggf. Mittelpunkten sine/cosinus anbringen und drehen
                eAlpha = ALLG_Winkel(" *", ptMS(piDrehseite).ax, ptMS(piDrehseite).ay, ptMS(piDrehseite).ax + 100, _
                                                            ptMS(piDrehseite).ay, _
                                                            ptMS(piDrehseite).ex, _
                                                            ptMS(piDrehseite).ey, _
                                                            3.141593)
                ' PI enspricht 180
                eAlpha = 180 - eAlpha

            Case 5 ' von rechts nach links
                eAlpha = 90

            Case 7 ' von links nach rechts
                eAlpha = 0

        End Select

        ' Drehwinkel übergeben
        peDrehwinkel = eAlpha

        ' Drehpunkt bestimmen, bei blank nimm AX/AY
        Select Case ptMS(piDrehseite).kurs

            Case 0 To 3
                eDrehpunktX = ptMS(piDrehseite).ax
                eDrehpunktY = ptMS(piDrehseite).ay

            Case 4 To 6
                eDrehpunktX = ptMS(piDrehseite).ex
                eDrehpunktY = ptMS(piDrehseite).ey

        End Select


        ' Alpha noetig??
        If Abs(eAlpha) > 0 Then
            eAlpha = eAlpha / 180 * 3.141593
            For iZaehlerDrehen = 1 To piAnzSeite

                eNeuX = eDrehpunktX + (ptMS(iZaehlerDrehen).ex - eDrehpunktX) * Cos(eAlpha) + _
                        (ptMS(iZaehlerDrehen).ey - eDrehpunktY) * Sin(eAlpha)
                eNeuY = eDrehpunktY - (ptMS(iZaehlerDrehen).ex - eDrehpunktX) * Sin(eAlpha) + _
                        (ptMS(iZaehlerDrehen).ey - eDrehpunktY) * Cos(eAlpha)

                ' Neue Koordinaten der End-Kante (Startpunkt der naechsten Seite)
                ptMS(iZaehlerDrehen).ex = CType(eNeuX, Single)
                ptMS(iZaehlerDrehen).ey = CType(eNeuY, Single)

                ' Startpunkt der Folgeseite mitdrehen:

                ' Folgeseite bestimmen
                iFolgeseite = iZaehlerDrehen + 1

                If iFolgeseite > piAnzSeite Then
                    iFolgeseite = 1
                End If

                ' Neue Koordinaten des Startpunktes der Folgeseite
                ptMS(iFolgeseite).ax = CType(eNeuX, Single)
                ptMS(iFolgeseite).ay = CType(eNeuY, Single)

                ' Für alle Seiten (ausser Linien) Mittelpunkt mitdrehen
                If ptMS(iZaehlerDrehen).typ <> "l" Then
                    eNeuX = eDrehpunktX + (ptMS(iZaehlerDrehen).mpx - eDrehpunktX) * Cos(eAlpha) + _
                            (ptMS(iZaehlerDrehen).mpy - eDrehpunktY) * Sin(eAlpha)
                    eNeuY = eDrehpunktY - (ptMS(iZaehlerDrehen).mpx - eDrehpunktX) * Sin(eAlpha) + _
                            (ptMS(iZaehlerDrehen).mpy - eDrehpunktY) * Cos(eAlpha)

                    ptMS(iZaehlerDrehen).mpx = CType(eNeuX, Single)
                    ptMS(iZaehlerDrehen).mpy = CType(eNeuY, Single)
                End If
            Next

        End If

        ' Richtungen aller Kanten neu überpruefen
        For iZaehlerDrehen = 1 To piAnzSeite

            ptMS(iZaehlerDrehen).kurs = CType(Richtung(ptMS(iZaehlerDrehen).ax, ptMS(iZaehlerDrehen).ay, _
                                                       ptMS(iZaehlerDrehen).ex, ptMS(iZaehlerDrehen).ey, _
                                                       0), Short)
        Next

        csFehlerzeile = lErrZeile

    End Sub

#End Region

End Module
