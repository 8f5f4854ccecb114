''' <summary>
''' Die Blöcke der Nicht-Unicode-Belege (X-Typen, Texte im OEM-Zeichensatz): jeder Satz wird in
''' seinen Unicode-Zwilling umgesetzt und von KDIP_fuelle* gelesen wie im Unicode-Beleg.
''' </summary>
Partial Public Module Erf102X

    ''' <summary>
    ''' Setzt die ptDkopf.anzahl X-Sätze ab ptPkopf.zeiger (je ptVkopf.lgtyp Bytes, ein kürzerer Satz
    ''' endet mit Nullen) mit pfZwilling um und gibt die Unicode-Sätze hintereinander zurück;
    ''' ptUVkopf.lgtyp wird ihre Länge. ptPkopf.zeiger steht danach hinter den X-Sätzen.
    ''' </summary>
    Private Function KDIPX_UnicodeSaetze(Of TSatz As {ITransformable, New})(ByVal pfZwilling As Func(Of TSatz, ITransformable), _
            ByRef pyPuffer() As Byte, ByVal ptDkopf As datenheader, ByVal ptVkopf As variablenheader, _
            ByVal ptPkopf As pufferheader, ByVal ptUVkopf As variablenheader) As Byte()
        ' The converted twins are written here one after another in the order the X records
        ' appear, so record n of the result matches record n of the input.
        Dim yUnicode As New System.IO.MemoryStream()
        ' The X record size comes from a freshly built TSatz. The array ySatz(iLaenge) holds
        ' iLaenge + 1 bytes, so a stored record of up to that length fits, and BlockCopy throws if
        ' ptVkopf.lgtyp is larger.
        Dim iLaenge As Integer = New TSatz().SizeOf()
        ' With ptDkopf.anzahl at 0 the loop does not run, the stream stays empty and an empty
        ' array is returned.
        For i As Short = 1 To ptDkopf.anzahl
            ' A new zeroed array is made on every pass, so a short record cannot pick up bytes
            ' left over from the record before it.
            Dim ySatz(iLaenge) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, ySatz, 0, ptVkopf.lgtyp)
            Dim tX As New TSatz()
            tX.Deserialize(ySatz)
            ' AddressOf KDIPX_Zwilling resolves to the overload whose parameter type matches
            ' TSatz, so each fill routine below gets its own conversion.
            Dim yZwilling() As Byte = pfZwilling(tX).Serialize()
            ' This is overwritten on every pass, so after the loop it holds the length of the last
            ' twin. It stays unchanged when there are no records.
            ptUVkopf.lgtyp = CShort(yZwilling.Length)
            yUnicode.Write(yZwilling, 0, yZwilling.Length)
            ' The read position moves by the stored X length, not by the twin length. CShort
            ' throws an OverflowException once the offset passes 32767.
            ptPkopf.zeiger = CShort(ptPkopf.zeiger + ptVkopf.lgtyp)
        Next
        Return yUnicode.ToArray()
    End Function

    ''' <summary>
    ''' Der OEM-Text eines X-Felds in das doppelt so lange Feld des Zwillings, zwei Bytes je Zeichen
    ''' (Defaults.Encoding, wie ALLG_ByteInString sie liest); Null-Zeichen bleiben Null-Zeichen.
    ''' </summary>
    Private Sub KDIPX_Text(ByVal pyOem() As Byte, ByVal pyUnicode() As Byte)
        ' The OEM bytes are first turned into a string and then encoded with Defaults.Encoding,
        ' which is the form the Unicode readers expect.
        Dim yText() As Byte = Defaults.Encoding.GetBytes(OemToWideChar(pyOem, False))
        ' Math.Min keeps the copy inside both arrays: a text longer than the twin field is cut
        ' off, and a shorter one leaves the rest of the field as it was.
        Array.Copy(yText, pyUnicode, Math.Min(yText.Length, pyUnicode.Length))
    End Sub

    ''' <summary>
    ''' Numeric fields are assigned as they stand. Only the text field ken goes through KDIPX_Text
    ''' to be widened.
    ''' </summary>
    Private Function KDIPX_Zwilling(ByVal ptX As UMrasterseiteX) As UMrasterseite
        Dim tU As New UMrasterseite()
        tU.ax = ptX.ax
        tU.ay = ptX.ay
        tU.ex = ptX.ex
        tU.ey = ptX.ey
        KDIPX_Text(ptX.ken.y, tU.ken.y)
        tU.mpx = ptX.mpx
        tU.mpy = ptX.mpy
        tU.radius = ptX.radius
        tU.startwinkel = ptX.startwinkel
        tU.endwinkel = ptX.endwinkel
        tU.vorrang = ptX.vorrang
        Return tU
    End Function

    ''' <summary>sSysErw (Systemerweiterung) hat im X-Satz keinen Zwilling und bleibt leer.</summary>
    Private Function KDIPX_Zwilling(ByVal ptX As UMprssatzX) As UMprssatz
        Dim tU As New UMprssatz()
        tU.kode = ptX.kode
        tU.ax = ptX.ax
        tU.ay = ptX.ay
        tU.ex = ptX.ex
        tU.ey = ptX.ey
        tU.nr1 = ptX.nr1
        tU.nr2 = ptX.nr2
        tU.koppl = ptX.koppl
        tU.ident = ptX.ident
        ' Both kpsys text fields are converted, index 0 and 1, while every other field is a
        ' straight assignment.
        For j As Integer = 0 To 1
            KDIPX_Text(ptX.kpsys(j).y, tU.kpsys(j).y)
        Next
        Return tU
    End Function

    ''' <summary>
    ''' Only eingabe is text. All other fields of the division record are assigned unchanged.
    ''' </summary>
    Private Function KDIPX_Zwilling(ByVal ptX As UMutlgX) As UMutlg
        Dim tU As New UMutlg()
        tU.kennung = ptX.kennung
        tU.bldrnr = ptX.bldrnr
        tU.eax = ptX.eax
        tU.eay = ptX.eay
        tU.sperre = ptX.sperre
        KDIPX_Text(ptX.eingabe.y, tU.eingabe.y)
        tU.wert = ptX.wert
        tU.koord1 = ptX.koord1
        tU.koord2 = ptX.koord2
        Return tU
    End Function

    ''' <summary>
    ''' The air entry twin carries only the position and its text input.
    ''' </summary>
    Private Function KDIPX_Zwilling(ByVal ptX As UMlufteingabeX) As UMlufteingabe
        Dim tU As New UMlufteingabe()
        tU.eax = ptX.eax
        tU.eay = ptX.eay
        KDIPX_Text(ptX.eingabe.y, tU.eingabe.y)
        Return tU
    End Function

    ''' <summary>
    ''' The two ends share one layout (koord, typ, merkmal, ken, nr). Only the input text eingabe
    ''' needs conversion.
    ''' </summary>
    Private Function KDIPX_Zwilling(ByVal ptX As UMprsutlgX) As UMprsutlg
        Dim tU As New UMprsutlg()
        tU.koord1 = ptX.koord1
        tU.typ1 = ptX.typ1
        tU.merkmal1 = ptX.merkmal1
        tU.ken1 = ptX.ken1
        tU.nr1 = ptX.nr1
        tU.koord2 = ptX.koord2
        tU.typ2 = ptX.typ2
        tU.merkmal2 = ptX.merkmal2
        tU.ken2 = ptX.ken2
        tU.nr2 = ptX.nr2
        tU.teilung = ptX.teilung
        tU.eax = ptX.eax
        tU.eay = ptX.eay
        KDIPX_Text(ptX.eingabe.y, tU.eingabe.y)
        tU.sperre = ptX.sperre
        tU.wert = ptX.wert
        Return tU
    End Function

    Private Function KDIPX_Zwilling(ByVal ptX As UMschrutlgX) As UMschrutlg
        Dim tU As New UMschrutlg()
        tU.snr = ptX.snr
        ' Each of the two corners is converted field by field. erftyp and the three mass texts are
        ' widened and the rest are assigned.
        For j As Integer = 0 To 1
            Dim tEckeX As UMschreckeX = ptX.ecke(j)
            Dim tEcke As UMschrecke = tU.ecke(j)
            tEcke.enr = tEckeX.enr
            tEcke.eckax = tEckeX.eckax
            tEcke.eckay = tEckeX.eckay
            KDIPX_Text(tEckeX.erftyp.y, tEcke.erftyp.y)
            tEcke.anzein = tEckeX.anzein
            tEcke.smit = tEckeX.smit
            ' mass has three entries, indices 0 to 2, and each is widened separately.
            For x As Integer = 0 To 2
                KDIPX_Text(tEckeX.mass(x).y, tEcke.mass(x).y)
            Next
            tEcke.weax = tEckeX.weax
            tEcke.weay = tEckeX.weay
            tEcke.wsw = tEckeX.wsw
            tEcke.wew = tEckeX.wew
            tEcke.bznr = tEckeX.bznr
            tEcke.berechnung = tEckeX.berechnung
            tEcke.bezug = tEckeX.bezug
            tEcke.offset = tEckeX.offset
            tEcke.richtungAX = tEckeX.richtungAX
            tEcke.richtungY = tEckeX.richtungY
            tEcke.anzpara = tEckeX.anzpara
            tEcke.para = tEckeX.para
            tEcke.pausw = tEckeX.pausw
        Next
        Return tU
    End Function

    Private Function KDIPX_Zwilling(ByVal ptX As UMwinkeleingabeX) As UMwinkeleingabe
        Dim tU As New UMwinkeleingabe()
        tU.bldrnr = ptX.bldrnr
        tU.berechtyp = ptX.berechtyp
        tU.eax = ptX.eax
        tU.eay = ptX.eay
        KDIPX_Text(ptX.eingabe.y, tU.eingabe.y)
        tU.sperre = ptX.sperre
        tU.plwink = ptX.plwink
        tU.mpx = ptX.mpx
        tU.mpy = ptX.mpy
        tU.awi = ptX.awi
        tU.ewi = ptX.ewi
        Return tU
    End Function

    Private Function KDIPX_Zwilling(ByVal ptX As UMbogeneingabeX) As UMbogeneingabe
        Dim tU As New UMbogeneingabe()
        tU.bldrnr = ptX.bldrnr
        tU.eax = ptX.eax
        tU.eay = ptX.eay
        ' radius and stich are stored as text in this record, so they pass through KDIPX_Text like
        ' the two k3p fields.
        KDIPX_Text(ptX.radius.y, tU.radius.y)
        KDIPX_Text(ptX.stich.y, tU.stich.y)
        For j As Integer = 0 To 1
            KDIPX_Text(ptX.k3p(j).y, tU.k3p(j).y)
        Next
        tU.bax = ptX.bax
        tU.bay = ptX.bay
        tU.bex = ptX.bex
        tU.bey = ptX.bey
        Return tU
    End Function

    ''' <summary>
    ''' Der X-Satz hat den Griffsitz nur als Int16: er füllt beide Griffsitzfelder des Zwillings,
    ''' so dass gtDaten67.bSingleGriffsitz dasselbe liest. Keinen Zwilling haben das zweite
    ''' Flügelsystem flgsystem(1) (im Unicode-Satz ist flgsystem ein Feld von 20 Zeichen) sowie
    ''' sRest, sBesHersteller, sPrfcontainer, sSystemVariante, iLaufSpur und sPivotmass: sie
    ''' bleiben leer.
    ''' </summary>
    Private Function KDIPX_Zwilling(ByVal ptX As UMfeldupdateX) As UMfeldupdate
        Dim tU As New UMfeldupdate()
        tU.kzstulp = ptX.kzstulp
        tU.ebene = ptX.ebene
        tU.rang = ptX.rang
        tU.webvon = ptX.webvon
        tU.webbis = ptX.webbis
        tU.sebvon = ptX.sebvon
        tU.sebbis = ptX.sebbis
        KDIPX_Text(ptX.flgtyp.y, tU.flgtyp.y)
        ' Only the first sash system, index 0, is converted.
        KDIPX_Text(ptX.flgsystem(0).y, tU.flgsystem(0).y)
        tU.anzsch = ptX.anzsch
        tU.fuptr = ptX.fuptr
        KDIPX_Text(ptX.beschlag.y, tU.beschlag.y)
        tU.schwx = ptX.schwx
        tU.schwy = ptX.schwy
        KDIPX_Text(ptX.preistab.y, tU.preistab.y)
        tU.sIdNr = ptX.sIdNr
        tU.sIdWo = ptX.sIdWo
        tU.sModusAuf = ptX.sModusAuf
        KDIPX_Text(ptX.sAufschlag.y, tU.sAufschlag.y)
        tU.iGriffsitz = ptX.iGriffsitz
        KDIPX_Text(ptX.sGriffsitz.y, tU.sGriffsitz.y)
        ' The Int16 position is decoded, turned into a Single and stored as its four BitConverter
        ' bytes. For example, 250 becomes 250.0 in eGriffsitz.
        tU.eGriffsitz.y = BitConverter.GetBytes(CSng(ByteBuffer.ToInt16(ptX.iGriffsitz.y)))
        ' The same OEM handle-position text fills both sGriffsitz and sGriff of the twin.
        KDIPX_Text(ptX.sGriffsitz.y, tU.sGriff.y)
        tU.iStVar = ptX.iStVar
        tU.sFrei = ptX.sFrei
        KDIPX_Text(ptX.sFlgtypErg.y, tU.sFlgtypErg.y)
        KDIPX_Text(ptX.sPreistabErg.y, tU.sPreistabErg.y)
        tU.iNrER = ptX.iNrER
        tU.iWoEckigRund = ptX.iWoEckigRund
        tU.iModusEckigRund = ptX.iModusEckigRund
        KDIPX_Text(ptX.sStichEckigRund.y, tU.sStichEckigRund.y)
        Return tU
    End Function

    Private Function KDIPX_Zwilling(ByVal ptX As UMkanteneingabeX) As UMkanteneingabe
        Dim tU As New UMkanteneingabe()
        tU.iBldrNr = ptX.iBldrNr
        tU.iEax = ptX.iEax
        tU.iEay = ptX.iEay
        KDIPX_Text(ptX.sEingabe.y, tU.sEingabe.y)
        tU.eWert = ptX.eWert
        Return tU
    End Function

    Private Function KDIPX_Zwilling(ByVal ptX As UMBerechneteMasseX) As UMBerechneteMasse
        Dim tU As New UMBerechneteMasse()
        tU.sWas = ptX.sWas
        tU.iIdx = ptX.iIdx
        tU.iBedingNr = ptX.iBedingNr
        KDIPX_Text(ptX.sBerechnetAus.y, tU.sBerechnetAus.y)
        Return tU
    End Function

    Public Sub KDIPX_fuelleBldraster(ByRef piAnz As Short, ByRef ptBldraster() As rasterseite, _
                                    ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                    ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        ' tVkopf receives the twin record length from KDIPX_UnicodeSaetze, and the Unicode reader
        ' then uses that length to step through the converted buffer.
        Dim tVkopf As New variablenheader()
        Dim yPuffer() As Byte = KDIPX_UnicodeSaetze(Of UMrasterseiteX)(AddressOf KDIPX_Zwilling, pyPuffer, ptDkopf, ptVkopf, ptPkopf, tVkopf)
        ' The converted records form a new buffer, so a fresh pufferheader is passed instead of
        ' ptPkopf. ptDkopf is passed on unchanged, so the record count stays the same.
        KDIP_fuelleBldraster(piAnz, ptBldraster, yPuffer, ptDkopf, tVkopf, New pufferheader())
    End Sub

    Public Sub KDIPX_fuellePrstab(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                 ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        Dim tVkopf As New variablenheader()
        ' The price table follows the same two steps: convert every X record, then let the Unicode
        ' reader fill its tables from the new buffer.
        Dim yPuffer() As Byte = KDIPX_UnicodeSaetze(Of UMprssatzX)(AddressOf KDIPX_Zwilling, pyPuffer, ptDkopf, ptVkopf, ptPkopf, tVkopf)
        KDIP_fuellePrstab(yPuffer, ptDkopf, tVkopf, New pufferheader())
    End Sub

    Public Sub KDIPX_fuelleVbldrutab(ByRef piAnz As Short, ByRef ptVbldrutab() As utlg, _
                                    ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                    ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        Dim tVkopf As New variablenheader()
        ' piAnz and ptVbldrutab are handed straight to the Unicode reader, which does the counting
        ' and storing.
        Dim yPuffer() As Byte = KDIPX_UnicodeSaetze(Of UMutlgX)(AddressOf KDIPX_Zwilling, pyPuffer, ptDkopf, ptVkopf, ptPkopf, tVkopf)
        KDIP_fuelleVbldrutab(piAnz, ptVbldrutab, yPuffer, ptDkopf, tVkopf, New pufferheader())
    End Sub

    Public Sub KDIPX_fuelleVlutab(ByRef piAnz As Short, ByRef ptVlutab() As lufteingabe, _
                                 ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                 ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        Dim tVkopf As New variablenheader()
        ' As with the other tables, the OEM records are converted first and the air entry table is
        ' filled from the converted buffer.
        Dim yPuffer() As Byte = KDIPX_UnicodeSaetze(Of UMlufteingabeX)(AddressOf KDIPX_Zwilling, pyPuffer, ptDkopf, ptVkopf, ptPkopf, tVkopf)
        KDIP_fuelleVlutab(piAnz, ptVlutab, yPuffer, ptDkopf, tVkopf, New pufferheader())
    End Sub

    Public Sub KDIPX_fuelleVprutab(ByRef piAnz As Short, ByRef ptTab() As prsutlg, _
                                  ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                  ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        Dim tVkopf As New variablenheader()
        ' The profile division records take the same path: convert, then fill ptTab through
        ' KDIP_fuelleVprutab with the twin length in tVkopf.
        Dim yPuffer() As Byte = KDIPX_UnicodeSaetze(Of UMprsutlgX)(AddressOf KDIPX_Zwilling, pyPuffer, ptDkopf, ptVkopf, ptPkopf, tVkopf)
        KDIP_fuelleVprutab(piAnz, ptTab, yPuffer, ptDkopf, tVkopf, New pufferheader())
    End Sub

    Public Sub KDIPX_fuelleVsutab(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                 ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        Dim tVkopf As New variablenheader()
        Dim yPuffer() As Byte = KDIPX_UnicodeSaetze(Of UMschrutlgX)(AddressOf KDIPX_Zwilling, pyPuffer, ptDkopf, ptVkopf, ptPkopf, tVkopf)
        ' Like the price table, this reader fills its target without a count or table argument
        ' from here.
        KDIP_fuelleVsutab(yPuffer, ptDkopf, tVkopf, New pufferheader())
    End Sub

    Public Sub KDIPX_fuelleWinktab(ByRef piAnz As Short, ByRef ptWinktab() As winkeleingabe, _
                                  ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                  ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        Dim tVkopf As New variablenheader()
        Dim yPuffer() As Byte = KDIPX_UnicodeSaetze(Of UMwinkeleingabeX)(AddressOf KDIPX_Zwilling, pyPuffer, ptDkopf, ptVkopf, ptPkopf, tVkopf)
        ' The angle entries are converted first, then handed to the Unicode reader together with
        ' the caller's count and table.
        KDIP_fuelleWinktab(piAnz, ptWinktab, yPuffer, ptDkopf, tVkopf, New pufferheader())
    End Sub

    Public Sub KDIPX_fuelleBogentab(ByRef piAnz As Short, ByRef ptBogentab() As bogeneingabe, _
                                   ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                   ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        Dim tVkopf As New variablenheader()
        Dim yPuffer() As Byte = KDIPX_UnicodeSaetze(Of UMbogeneingabeX)(AddressOf KDIPX_Zwilling, pyPuffer, ptDkopf, ptVkopf, ptPkopf, tVkopf)
        ' The arc entries follow the same path, with radius and stich already widened as text by
        ' their conversion.
        KDIP_fuelleBogentab(piAnz, ptBogentab, yPuffer, ptDkopf, tVkopf, New pufferheader())
    End Sub

    Public Sub KDIPX_fuelleFeldupd(ByVal piWas As Short, _
                                  ByRef pyPuffer() As Byte, _
                                  ByRef ptDkopf As datenheader, _
                                  ByRef ptVkopf As variablenheader, _
                                  ByRef ptPkopf As pufferheader)
        Dim tVkopf As New variablenheader()
        ' piWas is not used during conversion and is passed to KDIP_fuelleFeldupd as given.
        Dim yPuffer() As Byte = KDIPX_UnicodeSaetze(Of UMfeldupdateX)(AddressOf KDIPX_Zwilling, pyPuffer, ptDkopf, ptVkopf, ptPkopf, tVkopf)
        KDIP_fuelleFeldupd(piWas, yPuffer, ptDkopf, tVkopf, New pufferheader())
    End Sub

    Public Sub KDIPX_fuelleKantetab(ByRef piAnz As Short, ByRef ptKantetab() As kanteneingabe, _
            ByRef pyPuffer As Byte(), ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, _
            ByRef ptPkopf As pufferheader)
        Dim tVkopf As New variablenheader()
        Dim yPuffer() As Byte = KDIPX_UnicodeSaetze(Of UMkanteneingabeX)(AddressOf KDIPX_Zwilling, pyPuffer, ptDkopf, ptVkopf, ptPkopf, tVkopf)
        ' The edge entries use the same convert-then-fill sequence, with the caller's count and
        ' table passed on.
        KDIP_fuelleKantetab(piAnz, ptKantetab, yPuffer, ptDkopf, tVkopf, New pufferheader())
    End Sub

    Public Sub KDIPX_fuelleUmrissBerechnet(ByRef pyPuffer As Byte(), ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        Dim tVkopf As New variablenheader()
        Dim yPuffer() As Byte = KDIPX_UnicodeSaetze(Of UMBerechneteMasseX)(AddressOf KDIPX_Zwilling, pyPuffer, ptDkopf, ptVkopf, ptPkopf, tVkopf)
        ' The calculated-dimension records are converted and then filled through
        ' KDIP_fuelleUmrissBerechnet, so the Unicode reader handles both document kinds the same
        ' way.
        KDIP_fuelleUmrissBerechnet(yPuffer, ptDkopf, tVkopf, New pufferheader())
    End Sub

End Module
