' Writes construction records of two layouts (SKOtyp1, SKOtyp2) either into file number 70 at
' consecutive positions or, for SKOtyp1 outside mode "X", into the in-memory array gtBelegKS. It
' also patches the first angle of an SKOtyp1 record already in the file. The two buffer-filling
' routines share a trace flag that is looked up once and then cached for the module. Each routine
' saves csFehlerzeile, sets its own error line from klModulID and restores it before returning.
Imports Telbetra.Framework
Imports Telbetra.Framework.Diagnostics
Imports Telbetra.Construction.Types

Public Module erf162
    Private Const klModul As Short = 6045             '// <--- Modulnummer ( 6. & 7. Ziffer der Fehlernummer )
    Private Const klModulID As Integer = 6045000        '// <--- müssen die letzten 3 Ziffern ==000 sein.
    ''' <summary>
    ''' Trace state: -1 means the setting has not been read yet, 1 on, 0 off; once set it is never
    ''' read again, so a later change to the setting is not seen.
    ''' </summary>
    Private m_iTrace As Short = -1

    ''' <summary>
    ''' Read-modify-write of one SKOtyp1 record already in file 70: the record at the position held
    ''' in merkmass.y is read, its wink(0) is replaced by masslinie, and it is written back at the
    ''' same position, so no other field changes. Does nothing unless mode is "X" and temp file 11
    ''' is open.
    ''' </summary>
    Public Sub SKO_kzmasslinienausgeben(ByVal ptSteuerdaten As steuerhierarchie, ByVal ptPkopf As pufferheader)
    '//-----------------------------------------------------------------------------
        Dim fDummy As Single
        Dim llSatzposition As Integer            '//Satzposition
        Dim ltInifile() As Byte

        Const csSubName As String = "SKO_kzmasslinienausgeben"

        Dim iFehlerzeileAlt As Integer = csFehlerzeile      '//Retten der bisherigen Fehlerzeile
        ' Error line for this routine is 6045000 + 2 = 6045002; the 000 ending of klModulID leaves
        ' the low digits free for the routine's offset.
        csFehlerzeile = klModulID + 2

        Dim ltSKOsatz As New SKOtyp1

        With ptSteuerdaten
            If (ptPkopf.modus = "X") _
              And (gbTempOpen(11) = True) Then     '//Umfangsvariable kZmasslinien

                '//---------------------erkennen, ob Satz bereits
                '//                      vorhanden
                llSatzposition = ToInt32(.merkmass.y)
                ' The buffer must be exactly SizeOf bytes so FileGet reads one whole record and
                ' Deserialize gets the full layout.
                ReDim ltInifile(ltSKOsatz.SizeOf - 1)
                FileManager.FileGet(70, ltInifile, llSatzposition, False, False)
                '//                      Daten aus Zwischenpuffer 
                '//                      in Satzformat übertragen

                ltSKOsatz.Deserialize(ltInifile)

                '//                      Variable füllen

                fDummy = .masslinie
                ltSKOsatz.wink(0) = fDummy

                '//                      Puffer in den ltTempdb
                '//                      zurückschreiben

                FileManager.FilePut(70, ltSKOsatz.Serialize, llSatzposition, False, False)

            End If
        End With

        csFehlerzeile = iFehlerzeileAlt           '//Fehlerzeile zurücksetzen

    End Sub

    ''' <summary>
    ''' In mode "X" the serialized record is written to file 70 at adr and adr is advanced by one,
    ''' so successive calls fill consecutive positions. In other modes a clone is added to gtBelegKS
    ''' instead.
    ''' </summary>
    Public Sub SKO_pufferfuellenTyp1(ByVal ptSkosatz1 As SKOtyp1, ByVal ptPkopf As pufferheader)
    '//-----------------------------------------------------------
    Dim iFehlerzeileAlt As Integer

        Const csSubName As String = "SKO_pufferfuellenTyp1"

        iFehlerzeileAlt = csFehlerzeile
        csFehlerzeile = klModulID + 4

        ' The first call of either filling routine decides the flag for both.
        If m_iTrace = -1 Then
            If SingletonBase(Of TraceSettings, Lazy(Of TraceSettings)).Instance.GetSetting("ConstructionSKO") Then
                m_iTrace = 1
            Else
                m_iTrace = 0
            End If
        End If

        If m_iTrace = 1 Then
            Dim csMessage As String
            csMessage = "SKO1: Aktion=" & ptSkosatz1.aktion.ToString & _
                        " Element=" & ptSkosatz1.element.ToString
            Trace.Write("ConstructionSKO", csMessage)
        End If

        If (ptPkopf.modus = "X") Then
            If gbTempOpen(11) = True Then      '//Umfangsvariable kZmasslinien
                Call FileManager.FilePut(70, ptSkosatz1.Serialize, ptPkopf.adr, False, False)
                ptPkopf.adr += 1
            End If
        Else
            '//-------- Neuen Satz im gtBeleg anlegen
            giAnzBelegKS = giAnzBelegKS + 1
            ' The upper bound follows the count, so if the count starts at 0 the first record
            ' lands at index 1.
            ReDim Preserve gtBelegKS(giAnzBelegKS)
            Utility.Initialize(gtBelegKS)
            gtBelegKS(giAnzBelegKS) = ptSkosatz1.Clone()
        End If
        csFehlerzeile = iFehlerzeileAlt           '//Fehlerzeile zurücksetzen
    End Sub
    ''' <summary>
    ''' Outside mode "X", or with temp file 11 closed, nothing is stored.
    ''' </summary>
    Public Sub SKO_pufferfuellenTyp2(ByVal ptSkosatz2 As SKOtyp2, ByVal ptPkopf As pufferheader)
    '//------------------------------------------------------------------
        Dim iFehlerzeileAlt As Integer

        Const csSubName As String = "SKO_pufferfuellenTyp2"

        iFehlerzeileAlt = csFehlerzeile
        csFehlerzeile = klModulID + 6

        If m_iTrace = -1 Then
            If SingletonBase(Of TraceSettings, Lazy(Of TraceSettings)).Instance.GetSetting("ConstructionSKO") Then
                m_iTrace = 1
            Else
                m_iTrace = 0
            End If
        End If

        If m_iTrace = 1 Then
            Dim csMessage As String
            csMessage = "SKO2: Aktion=" & ptSkosatz2.aktion.ToString & _
                        " Element=" & ptSkosatz2.element.ToString
            Trace.Write("ConstructionSKO", csMessage)
        End If

        If (ptPkopf.modus = "X") _
          And (gbTempOpen(11) = True) Then      '//Umfangsvariable kZmasslinien
            Call FileManager.FilePut(70, ptSkosatz2.Serialize, ptPkopf.adr, False, False)
            ptPkopf.adr = ptPkopf.adr + 1
        End If

        csFehlerzeile = iFehlerzeileAlt           '//Fehlerzeile zurücksetzen
    End Sub
End Module
