' Edits entries of a frame update table and builds 1-based index lists from module-level field and
' insert data. The table is the Trahmenupdate array BS0bldupd, whose BS0z.rahmupd entries are
' keyed by a record letter and up to three identifiers. L and M updates either clear matching L
' entries under a bit mask or hand a template with the new allowance and number to
' Rahmenaenderungupdate. Q deletion resets only the first matching entry. Every routine swaps
' csFehlerzeile for its own marker and puts the caller's value back before a normal return.
Imports System.Math

Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

Partial Public Module erfz27
    '''******************************************************************
    ''' <summary>Werte in L-Satz aendern</summary>
    ''' <param name="piWas">0=ganzen Satz aendern</param>
    ''' <param name="piIdLg">neue Leistungsnummer</param>
    Public Sub L_SatzUpdaten(ByRef piWas As Short, ByRef piIdLg As Short, ByRef peZugabeMass As Single, ByRef piPnr As Short,
                             ByRef piTeilNr As Short, ByRef piEckNr As Short, ByRef BS0z As Tzaehler,
                             ByRef BS0bldupd() As Trahmenupdate)
        ' Keep the caller's error marker so it can be restored at the end; it is not restored if
        ' an exception escapes.
        Dim iAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6217056

        Dim z As Short
        Dim sRahmName As String = String.Empty
        Dim tDatenausbl, tDatenausbl0 As New Datenausbldupdate

        ' A positive piWas is a bit mask that clears matching entries; zero rewrites the whole
        ' record through Rahmenaenderungupdate.
        If piWas > 0 Then
            ' piEckNr is used as a character code, so the third key is the single character
            ' Chr(piEckNr).
            sRahmName = Chr(piEckNr)

            For z = 1 To BS0z.rahmupd
                ' The second and third identifiers are stored as characters, so the numeric part
                ' and corner arguments are compared after Chr conversion.
                If BS0bldupd(z).typ = "L" And BS0bldupd(z).idnr1 = piPnr And
                   BS0bldupd(z).idnr2 = Chr(piTeilNr) And BS0bldupd(z).idnr3 = sRahmName Then
                    ' An entry is cleared when its first pointer shares a bit with the mask: with
                    ' piWas 2, a pointer of 3 gives 2 and is cleared, while a pointer of 1 gives 0
                    ' and is kept.
                    If (BS0bldupd(z).ptr(1) And piWas) > 0 Then
                        BS0bldupd(z).breite = 0
                        BS0bldupd(z).ptr(1) = 0
                    End If
                End If
            Next z
        Else
            ' The filled template carries the new allowance and number, and the empty tDatenausbl
            ' is passed as its counterpart.
            tDatenausbl0.breite = peZugabeMass
            tDatenausbl0.ptr(1) = piIdLg
            Call Rahmenaenderungupdate(tDatenausbl, tDatenausbl0, 7, 3, "L", piPnr,
                                       Chr(piTeilNr), Chr(piEckNr), BS0z.rahmupd, BS0bldupd, 0)
        End If

        csFehlerzeile = iAlteFehlerzeile
    End Sub

    '''******************************************************************
    ''' <summary>Werte in M-Satz aendern</summary>
    Public Sub M_SatzUpdaten(ByRef piZwNr As Short, ByRef piSchicht As Short, ByRef piLage As Short,
                             ByRef piIdLg As Short, ByRef peZugabeMass As Single, ByRef BS0z As Tzaehler,
                             ByRef BS0bldupd() As Trahmenupdate)
        Dim iAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6217058

        Dim tDatenausbl, tDatenausbl0 As New Datenausbldupdate

        tDatenausbl0.breite = peZugabeMass
        tDatenausbl0.ptr(1) = piIdLg
        Call Rahmenaenderungupdate(tDatenausbl, tDatenausbl0, 7, 3, "M", piZwNr,
                                   Chr(piSchicht), Chr(piLage), BS0z.rahmupd, BS0bldupd, 0)

        csFehlerzeile = iAlteFehlerzeile
    End Sub


    '''******************************************************************
    ''' <summary>Profilsatz 'Q' loeschen</summary>
    Public Sub Q_SatzProfilLoeschen(ByRef piPnr As Short, ByRef BS0z As Tzaehler,
                                    ByRef BS0bldupd() As Trahmenupdate)
        Dim iAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6217060

        Dim z As Short

        For z = 1 To BS0z.rahmupd
            ' Only the first Q entry with this number is reset; the loop exits after it.
            If BS0bldupd(z).typ = "Q" And BS0bldupd(z).idnr1 = piPnr Then
                BS0bldupd(z).ptr(1) = 0
                Call ALLG_SetzeBit(BS0bldupd(z).chbyte, 2, 0)
                Exit For
            End If
        Next z

        csFehlerzeile = iAlteFehlerzeile
    End Sub

    '''******************************************************************
    ''' <summary>Anzahl der Flügel mit der ein bel. Beschlag (geprueft) uebberbaut ist</summary>
    Public Sub ZUS_IndexFelderBelegen(ByRef piAnz As Short, ByRef piFlgIndex() As Short,
                                      Optional ByRef pbBeschlagPruefen As Boolean = False)
        Dim iAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6217062

        Dim z As Short

        ' Callers must use piAnz, not UBound, because the array keeps slot 1 even when nothing
        ' matches, and slot 0 is never used.
        piAnz = 0
        ReDim piFlgIndex(1)

        For z = 1 To BSz.feldueb
            ' And binds tighter than Or, so without the check every field counts. With the check
            ' and bptr values 0, 5, 0, 2, the result is piAnz 2 with indices 2 and 4.
            If pbBeschlagPruefen And BSfeldupd(z).bptr > 0 Or Not pbBeschlagPruefen Then
                piAnz = piAnz + 1
                ReDim Preserve piFlgIndex(piAnz)
                piFlgIndex(piAnz) = z
            End If
        Next z

        csFehlerzeile = iAlteFehlerzeile
    End Sub

    '''******************************************************************
    ''' <summary>Einleger in einlegenummer: piNrEr </summary>
    ''' <param name="piNrEr">Einleger-Nummer</param>
    ''' <param name="piAnz">Anzahl Felder in ER</param>
    ''' <param name="ptEinlER">die Ausbaufelder des Flügels</param>
    Public Sub DatenEinlegerER(ByRef piNrEr As Short, ByRef piAnz As Short,
                               ByRef ptEinlER() As DatenEckigRundEinleger)
        Dim iAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6217063

        Dim z, y, e As Short

        ' sFeld holds two characters per field number, so a length of 6 gives three fields.
        piAnz = Len(BSeinlER(piNrEr).sFeld) / 2
        ReDim ptEinlER(piAnz)
        Call Utility.Initialize(ptEinlER)

        For z = 1 To piAnz
            ptEinlER(z).iFeld = GetInt16(Mid(BSeinlER(piNrEr).sFeld, 1 + (z - 1) * 2, 2))

            ' fptr(1) is the start of a circular successor chain in BS1felds; a zero leaves the
            ' entry at its initialized values.
            y = BSfeldueb(ptEinlER(z).iFeld).fptr(1)
            If y > 0 Then
                e = y
                ' Walk the chain until the first entry with kurs "3" or until the walk returns to
                ' the start, in which case iProfil keeps its initial value.
                Do
                    If BS1felds(e).kurs = "3" Then
                        ptEinlER(z).iProfil = e
                        Exit Do
                    Else
                        e = Nachfolgerflg(e, 4, BS1felds, False)
                    End If
                    If e = y Then
                        Exit Do
                    End If
                Loop

                ' The found field and profile are passed on, and the returned value is stored less
                ' 5000.
                ptEinlER(z).iIdx = ALLG_EINL_ObersterEinleger(False, ptEinlER(z).iFeld, ptEinlER(z).iProfil, 0,
                                                              BS1fz.einlf + 1, BS1bld, BS1felds, BS1einlf, BS1einl,
                                                              True, False, 0) - 5000
            End If
        Next z

        csFehlerzeile = iAlteFehlerzeile
    End Sub

End Module
