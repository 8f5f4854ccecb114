' Reads key/value records from erfz99 until a "/Eckverbindung" record or the end of input, and
' stores them as formula entries in Public50.SSKbpf. A "VbGruppenprofil" or "VbBaugruppe" record
' appends a new entry and links it to the current Public50.SSKbp entry, selected by SSKz.iBp.
' Every later record fills one field of that newest entry, addressed as (corner, direction). The
' first index is 0 for plain keys, 1 for "SG" keys and 2 for "RD" keys; the second is 0 for "senk"
' keys and 1 for "waag" keys. A group record must come first, because field records write into
' whatever entry SSKz.iBpFormel already points at.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

Partial Public Module erf110n
    Sub STDK_Hauptprofil_Masse_BaugruppenProfil_EckVb()
        'Eckverbindung mit Formelsenkungen und Formelwaagrechten
        Dim E As Integer : E = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6023148

        ' s00 receives the record key and Wert its value from STDK_HoleDaten; both are reset on
        ' every record, and keys not listed in the Select are ignored.
        Dim s00 As String = String.Empty
        Dim Satz As String = String.Empty
        Dim Wert As String = String.Empty

        ' The loop stops either at end of input or at the closing "/Eckverbindung" record,
        ' whichever comes first.
        While Not erfz99.EOF_C()
            Satz = erfz99.Input_C()

            STDK_HoleDaten(Satz, s00, Wert)
            Select Case s00
                Case "VbGruppenprofil", "VbBaugruppe"
                    'Datenübergabe auf VB-Ebene
                    Public50.SSKz.iBpFormel = Public50.SSKz.iBpFormel + 1
                    ' Preserve keeps entries 0 through 4 from earlier groups intact while slot 5
                    ' is added.
                    ReDim Preserve Public50.SSKbpf(Public50.SSKz.iBpFormel)
                    Call Telbetra.Construction.Utility.Initialize(Public50.SSKbpf)
                    ' A pointer of 0 means no formula entry has been linked yet, so only the first
                    ' group sets it. For example, groups at indices 5 and 6 give iPtrFormel 5 and
                    ' iAnzFormel 2. iBp does not change inside this loop, so one call's entries
                    ' are contiguous from the pointer.
                    If Public50.SSKbp(Public50.SSKz.iBp).iPtrFormel = 0 Then Public50.SSKbp(Public50.SSKz.iBp).iPtrFormel = Public50.SSKz.iBpFormel
                    Public50.SSKbp(Public50.SSKz.iBp).iAnzFormel = Public50.SSKbp(Public50.SSKz.iBp).iAnzFormel + 1
                    ' The group or assembly name is stored with the entry, so the fields that
                    ' follow belong to it.
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).sVerbGP = Wert

                Case "VbProfilsenk"
                    ' Index (0, 0) means first corner, "senk" direction; the same pair is used by
                    ' the formula, correction, Anschnitt and Abschnitt keys below.
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).sVerbBp(0, 0) = Wert

                Case "Formelsenk", "VbFormelsenk"
                    ' Formula text maps to a numeric code: LM 1, LM+GF 2, LM+FF 3, LM+EP 4, LM+GP
                    ' 6, AM 7, BL 10. PIVOT also yields 1, and no text maps to 5, 8 or 9. Any
                    ' other text leaves the previous code untouched.
                    Select Case Wert
                        Case "LM" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(0, 0) = 1
                        Case "LM+GF" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(0, 0) = 2
                        Case "LM+FF" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(0, 0) = 3
                        Case "LM+EP" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(0, 0) = 4
                        Case "LM+GP" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(0, 0) = 6
                        Case "AM" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(0, 0) = 7
                        Case "BL" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(0, 0) = 10
                        Case "PIVOT" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(0, 0) = 1
                    End Select

                Case "Korrekturmasssenk"
                    ' The correction dimension is stored as a number, not as text, unlike the
                    ' Anschnitt and Abschnitt values.
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).eWert(0, 0) = StringTools.Val(Wert)

                Case "Anschnittsenk"
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).sAnschnitt(0, 0) = Wert

                Case "Abschnittsenk"
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).sAbschnitt(0, 0) = Wert

                Case "VbProfilwaag"
                    ' Column 1 holds the "waag" direction for the same first corner.
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).sVerbBp(0, 1) = Wert

                Case "Formelwaag", "VbFormelwaag"
                    Select Case Wert
                        ' The codes here are the same as for the "senk" direction, including PIVOT
                        ' as 1.
                        Case "LM" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(0, 1) = 1
                        Case "LM+GF" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(0, 1) = 2
                        Case "LM+FF" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(0, 1) = 3
                        Case "LM+EP" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(0, 1) = 4
                        Case "LM+GP" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(0, 1) = 6
                        Case "AM" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(0, 1) = 7
                        Case "BL" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(0, 1) = 10
                        Case "PIVOT" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(0, 1) = 1
                    End Select

                Case "Korrekturmasswaag"
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).eWert(0, 1) = StringTools.Val(Wert)

                Case "Anschnittwaag"
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).sAnschnitt(0, 1) = Wert

                Case "Abschnittwaag"
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).sAbschnitt(0, 1) = Wert

                    'Ecke 2
                Case "VbProfilsenkSG"
                    ' Keys ending in "SG" fill row 1, the second corner, with the same column
                    ' meaning: 0 for "senk" and 1 for "waag".
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).sVerbBp(1, 0) = Wert

                Case "FormelsenkSG", "VbFormelsenkSG"
                    ' PIVOT is not listed for this corner, so "PIVOT" here leaves yFormel(1, 0)
                    ' unchanged.
                    Select Case Wert
                        Case "LM" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(1, 0) = 1
                        Case "LM+GF" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(1, 0) = 2
                        Case "LM+FF" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(1, 0) = 3
                        Case "LM+EP" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(1, 0) = 4
                        Case "LM+GP" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(1, 0) = 6
                        Case "AM" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(1, 0) = 7
                        Case "BL" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(1, 0) = 10
                    End Select

                Case "KorrekturmasssenkSG"
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).eWert(1, 0) = StringTools.Val(Wert)

                Case "AnschnittsenkSG"
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).sAnschnitt(1, 0) = Wert

                Case "AbschnittsenkSG"
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).sAbschnitt(1, 0) = Wert

                Case "VbProfilwaagSG"
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).sVerbBp(1, 1) = Wert

                Case "FormelwaagSG", "VbFormelwaagSG"
                    ' As for "senk" on this corner, PIVOT is not mapped.
                    Select Case Wert
                        Case "LM" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(1, 1) = 1
                        Case "LM+GF" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(1, 1) = 2
                        Case "LM+FF" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(1, 1) = 3
                        Case "LM+EP" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(1, 1) = 4
                        Case "LM+GP" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(1, 1) = 6
                        Case "AM" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(1, 1) = 7
                        Case "BL" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(1, 1) = 10
                    End Select

                Case "KorrekturmasswaagSG"
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).eWert(1, 1) = StringTools.Val(Wert)

                Case "AnschnittwaagSG"
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).sAnschnitt(1, 1) = Wert

                Case "AbschnittwaagSG"
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).sAbschnitt(1, 1) = Wert

                    'Ecke 3
                Case "VbProfilsenkRD"
                    ' Keys ending in "RD" fill row 2, the third corner.
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).sVerbBp(2, 0) = Wert

                Case "FormelsenkRD", "VbFormelsenkRD"
                    ' The same code table applies without PIVOT.
                    Select Case Wert
                        Case "LM" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(2, 0) = 1
                        Case "LM+GF" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(2, 0) = 2
                        Case "LM+FF" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(2, 0) = 3
                        Case "LM+EP" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(2, 0) = 4
                        Case "LM+GP" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(2, 0) = 6
                        Case "AM" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(2, 0) = 7
                        Case "BL" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(2, 0) = 10
                    End Select

                Case "KorrekturmasssenkRD"
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).eWert(2, 0) = StringTools.Val(Wert)

                Case "AnschnittsenkRD"
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).sAnschnitt(2, 0) = Wert

                Case "AbschnittsenkRD"
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).sAbschnitt(2, 0) = Wert

                Case "VbProfilwaagRD"
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).sVerbBp(2, 1) = Wert

                Case "FormelwaagRD", "VbFormelwaagRD"
                    ' This is the last formula mapping; for example, "LM+GP" stores 6 in
                    ' yFormel(2, 1).
                    Select Case Wert
                        Case "LM" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(2, 1) = 1
                        Case "LM+GF" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(2, 1) = 2
                        Case "LM+FF" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(2, 1) = 3
                        Case "LM+EP" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(2, 1) = 4
                        Case "LM+GP" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(2, 1) = 6
                        Case "AM" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(2, 1) = 7
                        Case "BL" : Public50.SSKbpf(Public50.SSKz.iBpFormel).yFormel(2, 1) = 10
                    End Select

                Case "KorrekturmasswaagRD"
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).eWert(2, 1) = StringTools.Val(Wert)

                Case "AnschnittwaagRD"
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).sAnschnitt(2, 1) = Wert

                Case "AbschnittwaagRD"
                    Public50.SSKbpf(Public50.SSKz.iBpFormel).sAbschnitt(2, 1) = Wert

                ' The closing record ends parsing, and any records after it remain in erfz99 for
                ' whoever reads next.
                Case "/Eckverbindung"
                    Exit While

            End Select
        End While

        ' The caller's error-line value is restored only when the loop ends normally.
        Public50.csFehlerzeile = E
    End Sub

End Module
