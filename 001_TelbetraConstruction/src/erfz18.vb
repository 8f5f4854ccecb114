' Evaluates and checks arithmetic formulas held as strings by rewriting the text step by step.
' PruefeFormel normalises a formula in place and reports a code for unbalanced parentheses,
' doubled operators or unknown names. RechneFormel evaluates the innermost parenthesis group
' first, splices each result back into the text, then evaluates the flat remainder. Both steps
' call Formelwert, which asks Formeloperator for the next operator and replaces "operand operator
' operand" with its value until one number is left. Every procedure saves the shared
' csFehlerzeile, sets it to klModulID plus its own offset (2, 4, 6 or 8), and restores it before
' each exit.
Option Explicit On

Imports Telbetra.Construction.Text

Public Module erfz18

    '+-----------------------------------------------------------------+
    '|  Name  : erfz18.mod                                             |
    '|                                                                 |
    '|  Zweck : Modul zum Aufruf der Formabroutine                     |
    '|                                                                 |
    '+-----------------------------------------------------------------+
    '|  Prozeduren :                                                   |
    '|                                                                 |
    '|   *  Formeloperator    - Findet die naechsthoehere Rechenart    |
    '|   *  Formelwert        - Rechnet einen Ausdruck aus             |
    '|   *  PruefeFormel      - Prueft Formel auf Syntaxfehler         |
    '|   *  RechneFormel      - Rechet die Formel aus                  |
    '|                                                                 |
    '+-----------------------------------------------------------------+
    '|-----------------------------------------------------------------|
    '|  Variablen:                                                     |
    '|                                                                 |
    '|    klModul         = Modulnummer laut TELBETRA-Dokumentation       |
    '|    klModulID       = 4-stelliger Integer zur Identifizierung    |
    '|-----------------------------------------------------------------|

    Const klModul As Short = 6208
    ''' <summary>
    ''' Evaluates to 6208 * 1000 = 6208000, so Formelwert, for example, writes 6208004 into
    ''' csFehlerzeile while it runs.
    ''' </summary>
    Const klModulID As Integer = klModul * 1000     'Modul-ID


    ''' <summary>
    ''' Chooses the operator to evaluate next: the first "^", otherwise the leftmost of "*", "/" and
    ''' "\", otherwise the leftmost "+" or "-" after the first character. piOp gets 1 to 6 (6 is
    ''' "\") and piOpSitz its 1-based position; both stay 0 when no operator is found. Taking the
    ''' leftmost operator of a level makes operators of equal rank evaluate from left to right.
    ''' </summary>
    Public Sub Formeloperator(ByRef piOpSitz As Integer, _
                              ByVal psTerm As String, _
                              ByRef piOp As Integer)

        '+-----------------------------------------------------------------+
        '|  Name  : Formeloperator                                         |
        '|                                                                 |
        '|  Zweck : Findet die nächsthöhere Rechenart in einer Formel      |
        '|                                                                 |
        '|  Bemerkung  : Operatoren                                        |
        '|   Nr   Typ:   Op         Operatorenart                          |
        '|   1        :  ^   =      Exponent     - Potenz                   |
        '|   2        :  *   =      Multiplikation                          |
        '|   3        :  /   =      Division                                |
        '|   4        :  +   =      Addition                                |
        '|   5        :  -   =      Subtraktion                             |
        '|                                                                 |
        '+-----------------------------------------------------------------+
        '|-----------------------------------------------------------------|
        '|  Input  :                                                       |
        '|    psTerm: String = Der Formelterm                              |
        '|                                                                 |
        '|  Output :                                                       |
        '|   piOpSitz: Integer- Die Stelle der Rechenart im Term           |
        '|   piOp    : Integer- Nummer der Rechenart laut Tabelle          |
        '|-----------------------------------------------------------------|

        '---------------------------------------------------------------
        'Deklarationen
        Dim liTop1 As Integer   'Operatorensitz
        Dim liTop2 As Integer   'Operatorensitz
        Dim liTop3 As Integer   'Operatorensitz
        Dim liOld As Integer
        '---------------------------------------------------------------

        liOld = csFehlerzeile
        ' The caller's value is put back on both exits, so nested calls from Formelwert leave
        ' csFehlerzeile as Formelwert set it.
        csFehlerzeile = CInt(klModulID + 2)

        piOp = 0

        '*** Exponent „H“  hat höchste Priorität ***
        piOpSitz = InStr(psTerm, "^") 'Suche Rechenzeichen
        ' Exponents take priority over all other operators, and the first "^" is used, so "2^3^2"
        ' is evaluated as (2^3)^2 = 64.
        If piOpSitz > 0 Then
            piOp = 1
            csFehlerzeile = liOld
            Exit Sub
        End If

        '*** Suche Multiplikation(2), Division(3), Integerdivision(6) ***
        liTop1 = InStr(1, psTerm, "*") 'Suche Rechenzeichen
        liTop2 = InStr(1, psTerm, "/") 'Suche Rechenzeichen
        liTop3 = InStr(1, psTerm, "\") 'Suche Rechenzeichen
        ' Each branch covers one combination of present operators and keeps the smallest position.
        ' For "8/4*2" the "/" at 2 comes before the "*" at 4, so piOp = 3 and the term becomes
        ' "2*2".
        If liTop1 > 0 And liTop2 > 0 And liTop3 > 0 Then
            If liTop1 < liTop2 Then
                If liTop1 < liTop3 Then
                    piOp = 2
                    piOpSitz = liTop1
                Else
                    piOp = 6
                    piOpSitz = liTop3
                End If
            Else
                If liTop2 < liTop3 Then
                    piOp = 3
                    piOpSitz = liTop2
                Else
                    piOp = 6
                    piOpSitz = liTop3
                End If
            End If
        ElseIf liTop1 > 0 And liTop2 > 0 Then
            If liTop1 < liTop2 Then
                piOp = 2
                piOpSitz = liTop1
            Else
                piOp = 3
                piOpSitz = liTop2
            End If
        ElseIf liTop1 > 0 And liTop3 > 0 Then
            If liTop1 < liTop3 Then
                piOp = 2
                piOpSitz = liTop1
            Else
                piOp = 6
                piOpSitz = liTop3
            End If
        ElseIf liTop2 > 0 And liTop3 > 0 Then
            If liTop2 < liTop3 Then
                piOp = 3
                piOpSitz = liTop2
            Else
                piOp = 6
                piOpSitz = liTop3
            End If
        ElseIf liTop1 > 0 Then
            piOp = 2
            piOpSitz = liTop1
        ElseIf liTop2 > 0 Then
            piOp = 3
            piOpSitz = liTop2
        ElseIf liTop3 > 0 Then
            piOp = 6
            piOpSitz = liTop3
        Else
            '*** Suche Addition(4), Subtraktion(5) ***
            liTop1 = InStr(2, psTerm, "+") 'Suche Rechenzeichen
            liTop2 = InStr(2, psTerm, "-") 'Suche Rechenzeichen
            ' The search starts at position 2 so that a sign at the start is not taken as an
            ' operator: in "-3+4" the "+" at 3 is found. If neither sign is found, piOp stays 0
            ' and piOpSitz keeps the 0 left by the "^" search.
            If liTop1 > 0 And liTop2 > 0 Then
                If liTop1 < liTop2 Then
                    piOp = 4
                    piOpSitz = liTop1
                Else
                    piOp = 5
                    piOpSitz = liTop2
                End If
            ElseIf liTop1 > 0 Then
                piOp = 4
                piOpSitz = liTop1
            ElseIf liTop2 > 0 Then
                piOp = 5
                piOpSitz = liTop2
            End If
        End If

        csFehlerzeile = liOld
        Exit Sub
    End Sub

    ''' <summary>
    ''' Resolves a term without parentheses. Each pass takes the operator Formeloperator picks,
    ''' reads the numbers on both sides of it, computes the value and writes it back in place of
    ''' those three parts. The term is returned as the text of a single number. Example: "5-2^2"
    ''' becomes "5-4", then "1".
    ''' </summary>
    Public Sub Formelwert(ByRef psTerm As String)

        '+-----------------------------------------------------------------+
        '|  Name  : Formelwert                                             |
        '|                                                                 |
        '|  Zweck : Rechenterm mit 2 Zahlen und einer Rechenart           |
        '|          auflösen. Ergebnis in psTerm (Eingabeparameter)        |
        '|          Rechenart wird automatisch ermittelt                   |
        '+-----------------------------------------------------------------+
        '|-----------------------------------------------------------------|
        '|  Input  :                                                       |
        '|    psTerm  String = Rechenterm                                  |
        '|                                                                 |
        '|  Output :                                                       |
        '|    psTerm: String = Ergebnis                                    |
        '|-----------------------------------------------------------------|

        '---------------------------------------------------------------
        'Deklarationen
        Dim liPos1 As Integer      '1. Operatorposition
        Dim ldOP1 As Double        '1. Operator (Double)
        Dim ldOP2 As Double        '2. Operator (Double)
        Dim llOp As Integer        'Operatortyp
        Dim liOld As Integer
        Dim liPos2 As Integer
        Dim liOP2 As Integer

        Dim lsTermAfter As String
        Dim lsTermBefore As String
        Dim lsEnd As String
        Dim lsHelp As String
        '---------------------------------------------------------------

        lsTermAfter = String.Empty
        lsTermBefore = String.Empty
        lsEnd = String.Empty
        lsHelp = String.Empty

        liOld = csFehlerzeile
        csFehlerzeile = CInt(klModulID + 4)

        ' Signs inside exponent notation such as "1E-05" are masked so Formeloperator does not see
        ' them as operators. Each replacement keeps the length, so positions found in lsHelp are
        ' valid in psTerm.
        lsHelp = Replace(Replace(Replace(Replace(psTerm, "E+", "E?"), "E-", "E?"), "D+", "D?"), "D-", "D?")
        Call Formeloperator(liPos2, lsHelp, llOp)
        ' Val reads the leading number of the term, and Str adds a leading blank for non-negative
        ' values, which LTrim removes.
        lsEnd = LTrim(Str(Val(psTerm)))

        ' Stops when no operator is left or when the term already reads the same as its own
        ' numeric value.
        Do While llOp <> 0 And psTerm <> lsEnd

            ' Operanden 1 bis zum naechst-
            ' hoeherprioren Operator ermitteln
            For liPos1 = liPos2 - 1 To 1 Step -1
                ' Scans left over digits and dots. If the number starts the term, the For loop
                ' runs out and liPos1 ends at 0.
                If InStr("1234567890.", Mid(psTerm, liPos1, 1)) = 0 Then Exit For
            Next liPos1

            ' A minus just before the left number is taken into the operand. In "5-2*3" the
            ' operand becomes -2 and the text before it "5", so the result is written as "5-6" and
            ' then evaluated to -1.
            If liPos1 > 0 Then
                ' Zahl oder Kommaposition gefunden
                If Mid(psTerm, liPos1, 1) = "-" Then liPos1 = liPos1 - 1
                If liPos1 > 0 Then
                    ' An E or D before that minus means exponent notation such as "1E-2". The scan
                    ' then continues over the mantissa and takes in a minus in front of it.
                    If InStr("ED", Mid(psTerm, liPos1, 1)) > 0 Then
                        '-Exponent (1E-2)
                        liPos1 = liPos1 - 1
                        ' Weitersuchen nach Minus
                        For liPos1 = liPos1 To 1 Step -1
                            If InStr("1234567890.", Mid(psTerm, liPos1, 1)) = 0 Then Exit For
                        Next
                        If liPos1 > 0 Then
                            If Mid(psTerm, liPos1, 1) = "-" Then liPos1 = liPos1 - 1
                        End If
                    End If
                End If
            End If
            ' The operand is the text between liPos1 and the operator. lsTermBefore keeps
            ' everything up to liPos1 so the result can be put back there.
            ldOP1 = Val(Mid(psTerm, liPos1 + 1, liPos2 - liPos1 - 1))
            lsTermBefore = Left(psTerm, liPos1)

            ' Operanden 2 ab dem naechst-
            ' hoeherprioren Operator ermitteln
            liPos1 = liPos2 + 1
            ' A minus right after the operator belongs to the right operand: in "5--1" ldOP2 is -1
            ' and the result is 6.
            If Mid(psTerm, liPos1, 1) = "-" Then liPos1 = liPos1 + 1
            liOP2 = Len(psTerm)
            ' At the end of the term Mid returns "", and InStr finds an empty string at position
            ' 1. The liPos1 <= liOP2 test is what stops the loop there.
            Do While InStr("1234567890.E", Mid(psTerm, liPos1, 1)) > 0 And _
            liPos1 <= liOP2
                liPos1 = liPos1 + 1
                If liPos1 + 2 <= liOP2 Then
                    ' Skips the exponent letter and its sign when at least two characters follow.
                    ' In "2*1E-3" liPos1 jumps from 4 to 6, so ldOP2 = Val("1E-3") = 0.001.
                    If InStr("ED", Mid(psTerm, liPos1, 1)) > 0 Then liPos1 = liPos1 + 2
                End If
            Loop
            ' Operator 2
            ldOP2 = Val(Mid(psTerm, liPos2 + 1, liPos1 - liPos2 - 1))
            ' Rest-Term nach Operator 2
            lsTermAfter = Mid(psTerm, liPos1)
            ' Rechnung aufloesen
            Select Case llOp
                ' Example "5-2^2": ldOP1 is -2 and lsTermBefore is "5", which ends in a digit, so
                ' the result is -(2^2) = -4 and the term becomes "5-4". At the start of a term,
                ' "-2^2" gives 4.
                Case 1
                    ' A minus taken from a subtraction ("5-2^2") is not part of the base.
                    If ldOP1 < 0 AndAlso Len(lsTermBefore) > 0 AndAlso _
                        InStr("1234567890.", Right(lsTermBefore, 1)) > 0 Then
                        ldOP1 = -((-ldOP1) ^ ldOP2)
                    Else
                        ldOP1 = ldOP1 ^ ldOP2
                    End If
                Case 2
                    ldOP1 = (ldOP1 * ldOP2)
                Case 3
                    ' Division by zero yields 0 instead of an error.
                    If ldOP2 = 0 Then ' Division durch Null verhindern
                        ldOP1 = 0
                    Else
                        ldOP1 = (ldOP1 / ldOP2)
                    End If
                Case 4
                    ldOP1 = (ldOP1 + ldOP2)
                Case 5
                    ldOP1 = (ldOP1 - ldOP2)
                Case 6
                    ' Integer division by zero also yields 0.
                    If ldOP2 = 0 Then
                        ' Division durch Null verhindern
                        ldOP1 = 0
                    Else
                        ' Negative divisors are below 0.51 too, so they also take this branch,
                        ' where the quotient is computed first and then passed to KINTS.
                        If ldOP2 < 0.51 Then
                            ' Wenn Divisor < 1
                            ldOP1 = KINTS(CSng(ldOP1 / ldOP2))
                        Else
                            ' Bit 0 of the character code that Asc_C returns for
                            ' CSaftmerk.merkmal1 chooses whether the dividend goes through Int or
                            ' through KINTS before the "\" division.
                            If (Asc_C(CSaftmerk.merkmal1) And 1) = 1 Then
                                ldOP1 = Int(ldOP1) \ KINTS(CSng(ldOP2))
                            Else
                                ldOP1 = KINTS(CSng(ldOP1)) \ KINTS(CSng(ldOP2))
                            End If

                        End If
                    End If
            End Select
            ' Formelinhalt baden
            If ldOP1 > 0 AndAlso Len(lsTermBefore) > 0 AndAlso _
                InStr("1234567890.", Right(lsTermBefore, 1)) > 0 Then
                ' A positive result after a number needs an explicit "+", or the two numbers would
                ' run together. In "5-2*-3" the product 6 follows "5" and is written "5+6".
                psTerm = lsTermBefore & "+" & LTrim(Str(ldOP1)) & lsTermAfter
            ElseIf ldOP1 <> 0 Then
                psTerm = lsTermBefore & LTrim(Str(ldOP1)) & _
                    lsTermAfter
            Else
                ' A zero result is written "-0" so it stays a separate operand: "5-2*0" becomes
                ' "5-0", not "50".
                psTerm = lsTermBefore & "-0" & lsTermAfter
            End If
            'Prüfen ob neuer Term von formeloperator unterstützt wird
            lsHelp = psTerm
            ' The new term is masked again, because Str renders small or large values in E
            ' notation, for example "1E-05".
            lsHelp = Replace(lsHelp, "E+", "E?", , -1)
            lsHelp = Replace(lsHelp, "E-", "E?", , -1)
            lsHelp = Replace(lsHelp, "D+", "D?", , -1)
            lsHelp = Replace(lsHelp, "D-", "D?", , -1)
            ' lsEnd is refreshed before the loop test so that the final value is the one returned.
            lsEnd = LTrim(Str(Val(psTerm))) 'Neues Ergebnis
            Call Formeloperator(liPos2, lsHelp, llOp)

        Loop
        ' The returned text is the number Val reads from the start of the final term.
        psTerm = lsEnd
        csFehlerzeile = liOld
        Exit Sub
    End Sub

    ''' <summary>
    ''' Normalises psFormel in place: uppercase, outer blanks trimmed, operators at the ends cut,
    ''' then a table of text replacements applied. It then checks a copy of the result. piFehler is
    ''' 1 for unmatched parentheses, 2 for two operators in a row, 4 for a name not listed in
    ''' psVariablen and 0 when all checks pass.
    ''' </summary>
    Public Sub PruefeFormel(ByRef psFormel As String, ByRef psVariablen As String, ByRef piFehler As Short)

        '+-----------------------------------------------------------------+
        '|  Name  : PruefeFormel                                           |
        '|                                                                 |
        '|  Zweck : Prueft eine Rechenformel / Formel muß durch             |
        '|          Formelkonvertierung (Datei: csAllgemein.mod)           |
        '|          formatiert worden sein:                                |
        '|          Aus "((4-2)*(3-5))^Hoch(2)" wird " ( (4-2) * (3-5) )^2"|
        '|          Konstanten werden durch Eingabeparameter (psVariablen)|
        '|          erkannt.                                               |
        '+-----------------------------------------------------------------+
        '|-----------------------------------------------------------------|
        '|  Input  : psFormel  = Formel                                    |
        '|           psVariablen = Werte                                   |
        '|  Output : piFehler= Fehlervariable                              |
        '+-----------------------------------------------------------------+

        Dim liLDummy As Integer     '     Hilfszähler
        Dim liLMax As Integer       '     Hilfszähler
        Dim liPos As Integer        '         Dummyvariable
        Dim llFehler As Boolean     '     Fehlerstatus
        Dim lsDummy As String = String.Empty ' Hilvariable Stringverarbeitung
        Dim liOld As Integer

        Dim lsNeu As String = String.Empty         'Neuer Term
        Dim lsAlt As String = String.Empty         'Alter Term
        Dim lsTKonst As String = String.Empty      'Term Konstante

        liOld = csFehlerzeile
        csFehlerzeile = CInt(klModulID + 6)

        '-------------------------------------------------------------------
        ' Formel in Funktionsparameter übergeben
        psFormel = UCase(Trim(psFormel))
        ' Länge der Formel berechnen
        liPos = Len(psFormel)
        ' Wenn keine Formel übergeben
        If liPos = 0 Then
            ' An empty formula returns without assigning piFehler.
            csFehlerzeile = liOld
            Exit Sub
        End If
        ' Wenn nur ein Zeichen übergeben
        If liPos = 1 And InStr("+-*/\^.,", psFormel) Then
            ' A single operator, dot or comma becomes "0", again without assigning piFehler.
            psFormel = "0" 'Auf Null testen
            csFehlerzeile = liOld
            Exit Sub
        End If
        ' Cuts trailing operators, dots and commas: "A+B*." becomes "A+B". A formula made only of
        ' such characters becomes empty.
        Do While liPos > 0 AndAlso InStr("+-*/\^.,", Mid(psFormel, liPos, 1)) > 0
            liPos = liPos - 1
        Loop
        psFormel = Left(psFormel, liPos)
        '
        'Erstes Rechenzeichen suchen um ggf. ein
        'Minus-Zeichen in die Formel zu bekommen
        'psFormel "-a*b" -> "0-a*b"
        '-------------------------------------------
        liPos = 1
        liLMax = Len(psFormel)
        ' Drops leading operators, keeping a single "-" if any of them was a minus: "+-*A" becomes
        ' "-A", and "*A" becomes "A".
        Do While InStr("+-*/\^", Mid(psFormel, liPos, 1)) <> 0 And liPos < liLMax
            liPos = liPos + 1
        Loop
        If InStr(Left(psFormel, liPos), "-") Then
            psFormel = "-" & Mid(psFormel, liPos)
        Else
            psFormel = Mid(psFormel, liPos)
        End If
        '
        '
        'Formelzeichen in diskunktive Form
        '(Begin Formel)Alt%@Neu%@(Ende Formel)
        '-------------------------------------
        lsTKonst = " @()@,@++@--@**@//@\\@^^@..@+.@-.@*.@/.@\.@^.@.+@.-@.*@./@.\" _
            & "@.^@+0+@+0-@-0+@-0-@*1+@*1-@*1*@*1/@*1\@/1+@/1-@/1*@/1/@/1\@(*@(+@(/" _
            & "@+)@-)@*)@/)@^)@\)@)(@1(@2(@3(@4(@5(@6(@7(@8(@9(@0(@"
        ' lsTKonst and lsNeu are parallel lists split at "@". The n-th entry of one is replaced by
        ' the n-th entry of the other, in list order. Blanks are removed first, then "()", and
        ' doubled operators are collapsed. A leading zero is added after an operator and dot ("+."
        ' becomes "+0."), and a "*" is inserted before "(" after a digit or ")".
        lsNeu = "@@.@+@-@*@/@\@^@.@+0.@-0.@*0.@/0.@\0.@^0.@+@-@*@/@\@^@+@-@+@-@+" _
            & "@-@*@/@\@+@-@*@/@\@(@(@(@)@)@)@)@)@)@)*(@1*(@2*(@3*(@4*(@5*(@6*(@7*(@8" _
            & "*(@9*(@0*(@"
        'Replikation von psFormel
        Do
            ' Alten Wert aus Konstantenstring lösen
            liPos = InStr(lsTKonst, "@")
            ' Each pass takes the next pair off the front of both lists. lsTKonst ends with "@",
            ' so it is empty after the last pair and the loop stops.
            lsAlt = Left(lsTKonst, liPos - 1)
            lsTKonst = Mid(lsTKonst, liPos + 1)
            ' Neuen Wert aus formastring lösen
            liPos = InStr(lsNeu, "@")
            lsDummy = Left(lsNeu, liPos - 1)
            lsNeu = Mid(lsNeu, liPos + 1)
            liLDummy = Len(lsAlt)
            ' Alten Wert aus Formel lösen
            liPos = InStr(psFormel, lsAlt)
            Do While liPos
                psFormel = Left(psFormel, liPos - 1) & lsDummy _
                    & Mid(psFormel, liPos + liLDummy)
                ' Searching resumes where the replacement was made, so overlapping runs collapse
                ' fully: "1+++2" becomes "1+2" and "1+0+0+2" becomes "1+2".
                liPos = InStr(liPos, psFormel, lsAlt)
            Loop
        Loop While Len(lsTKonst)

        ' psFormel keeps this normalised form for the caller, while the checks below blank
        ' characters in the copy lsAlt.
        If Left(psFormel, 1) = "." Then psFormel = "0" & psFormel
        lsAlt = psFormel
        '  Erste schliessende Klammer suchen
        '  ---------------------------------
        liPos = InStr(lsAlt, ")")
        ' For each ")" the nearest "(" to its left is its partner. Both are blanked so they are
        ' not matched again. A ")" with no "(" before it gives error 1.
        Do While liPos
            llFehler = True
            For liLDummy = liPos - 1 To 1 Step -1

                ' Passende Klammer zu dieser schliessenden suchen
                ' Fehlerfreie Klammerbearbeitung
                ' -------------------------------------
                If Mid(lsAlt, liLDummy, 1) = "(" Then
                    llFehler = False
                    Mid(lsAlt, liPos, 1) = " "
                    Mid(lsAlt, liLDummy, 1) = " "
                    Exit For
                End If
            Next
            If llFehler Then
                piFehler = 1
                csFehlerzeile = liOld
                Exit Sub
            End If
            liPos = InStr(liPos, lsAlt, ")")
        Loop
        ' Any "(" still present has no closing partner.
        If InStr(lsAlt, "(") Then
            piFehler = 1
            csFehlerzeile = liOld
            Exit Sub
        End If
        '
        '  Zwei Operatoren hintereinander    ?
        '------------------------------
        liLMax = Len(lsAlt)

        ' Each operator is blanked so that lsAlt becomes operands separated by blanks. The
        ' character after an operator is checked and skipped, so "2*-3" gives error 2 while "-A*B"
        ' passes.
        For liPos = 1 To liLMax
            If InStr("+-*/\^", Mid(lsAlt, liPos, 1)) Then
                Mid(lsAlt, liPos, 1) = " "
                liPos = liPos + 1
                If InStr("+-*/\^", Mid(lsAlt, liPos, 1)) Then
                    piFehler = 2
                    csFehlerzeile = liOld
                    Exit Sub
                End If
            End If
        Next
        '
        '
        '  Formelname mit AufrufParameter (psVariablen) vergleichen
        '  Zeichenkette in psVariablen analysieren
        psVariablen = UCase(psVariablen)
        ' The trailing blank ends the last token. LTrim after each token makes every token start
        ' with a non-blank character.
        lsAlt = LTrim(lsAlt) & " "
        Do While Len(lsAlt)
            liPos = InStr(lsAlt, " ")
            lsNeu = Left(lsAlt, liPos - 1)
            liLMax = Len(lsNeu)
            For liLDummy = 1 To liLMax
                If InStr("0123456789.", Mid(lsNeu, liLDummy, 1)) Then
                Else
                    ' A token with any character other than digits and dots must appear in
                    ' psVariablen as a whole word with a blank after it. A name at the very end of
                    ' psVariablen therefore needs a trailing blank.
                    If InStr(" " & psVariablen, " " & lsNeu & " ") Then
                    Else
                        piFehler = 4
                        csFehlerzeile = liOld
                        Exit Sub
                    End If
                End If
            Next liLDummy
            lsAlt = LTrim(Mid(lsAlt, liPos + 1))
        Loop
        piFehler = 0
        csFehlerzeile = liOld
        Exit Sub
    End Sub

    ''' <summary>
    ''' Evaluates a formula to the text of its value: blanks are removed, the innermost parenthesis
    ''' groups are replaced one by one with their values, and the rest is then evaluated. Example:
    ''' "(4-2)*(3-5)" becomes "2*(3-5)", then "2*-2", then "-4".
    ''' </summary>
    Public Sub RechneFormel(ByRef psFormel As String)

        '+-----------------------------------------------------------------+
        '|  Name  : RechneFormel                                           |
        '|                                                                 |
        '|  Zweck : Formel auswerten und Zahlenwerte ermitteln             |
        '+-----------------------------------------------------------------+
        '|-----------------------------------------------------------------|
        '|  Input  : psFormel  = Die Formel                                |
        '|  Output : psFormel  = Der Formelwert                       |
        '+-----------------------------------------------------------------+

        '---------------------------------------------------------------
        'Deklarationen
        Dim liLDummy As Integer '     Hilfszähler
        Dim liLMax As Integer   '     Hilfszähler
        Dim liPos As Short      '         Dummyvariable
        Dim lsHelp As String = String.Empty    '       Hilfsbuffer
        Dim lsDummy As String = String.Empty   '       Hilfsbuffer
        '---------------------------------------------------------------

        Dim liOld As Integer
        liOld = csFehlerzeile
        csFehlerzeile = CInt(klModulID + 8)

        ' Blank entfernen
        liLMax = Len(psFormel)
        ' Every blank is dropped, not just those at the ends, because Formelwert expects numbers
        ' and operators side by side.
        For liLDummy = 1 To liLMax
            If Mid(psFormel, liLDummy, 1) <> " " Then _
                lsHelp = lsHelp & Mid(psFormel, liLDummy, 1)
        Next
        psFormel = lsHelp

        ' Erste schließende Klammer suchen
        liPos = CShort(InStr(psFormel, ")"))

        ' The first ")" always closes an innermost group, because the nearest "(" to its left
        ' cannot hold another closed group. The backward scan expects every ")" to have a "("
        ' before it, as PruefeFormel checks.
        Do While liPos > 0

            ' Passende öffnende Klammer suchen
            liLDummy = liPos - 1
            Do While Mid(psFormel, liLDummy, 1) <> "("
                liLDummy = CShort(liLDummy - 1)
            Loop

            ' Inhalt der Klammer als neuen (unter-) Term übernehmen
            lsDummy = Mid(psFormel, liLDummy + 1, liPos - liLDummy - 1)

            ' Formelwert auslösen
            Call Formelwert(lsDummy)

            ' Formelwert wieder einbauen
            psFormel = Left(psFormel, liLDummy - 1) & _
                    lsDummy & Mid(psFormel, liPos + 1)

            ' Nächste
            liPos = CShort(InStr(psFormel, ")"))
        Loop

        ' Ohne Klammer weiter
        Call Formelwert(psFormel)

        ' Erstes Zeichen immer eine Ziffer
        If Left(psFormel, 1) = "." Then psFormel = "0" & psFormel
        ' Str renders fractions between -1 and 1 without a leading zero, such as ".5" or "-.5".
        ' This line and the one before it add the zero back.
        If Left(psFormel, 2) = "-." Then psFormel = "-0" & Mid(psFormel, 2)
        csFehlerzeile = liOld
        Exit Sub
    End Sub

End Module
