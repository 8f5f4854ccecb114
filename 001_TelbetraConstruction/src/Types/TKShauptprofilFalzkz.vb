Namespace Types

    ''' <summary>Supplementär für StahlGssrv.TKShprpflFalzkz</summary>
    Public NotInheritable Class TKShauptprofilFalzkz
        Implements ISimpleCloneable(Of TKShauptprofilFalzkz)

#Region " Struktur "

        ''' <summary>
        ''' Biegestahlmaß Falzstufe x-Position
        ''' </summary>
        Public Property eBiFalz As Single
        ''' <summary>
        ''' Über Formel berechnete Biegestahlmaß-FalzstufenPosition
        ''' </summary>
        Public Property eBiFalzFormel As Single
        ''' <summary>
        ''' Biegestahlmaß Falzgrung x-Position
        ''' </summary>
        Public Property eBiFalzFlg As Single
        ''' <summary>
        ''' Biegestahlmaß Falztiefe
        ''' </summary>
        Public Property eBiFalzTiefe As Single
        ''' <summary>
        ''' Biegestahlmaß Lage EURO-Nut
        ''' </summary>
        Public Property eBiLageEuronut As Single

        ''' <summary>
        ''' Dichtungen für Biegestahlmaße (Biegemaß oder vorläufig auch L-Leiste)
        ''' </summary>
        Private m_tBiDicht As TKShauptprofilFalzkzDichtung() = New TKShauptprofilFalzkzDichtung(10) {}

        ''' <summary>
        ''' Biegestahlmaß Online-Text
        ''' </summary>
        Private m_sBiOnline As String = String.Empty

        ''    Rahmennutmaß die FalzKz.Beschlag Fres-Berechnung
        ''  Frlzkz.Maß für Zarge innen die Fries-Berechnung
        ''    Falzüberdeckung Fries-Berechnung
        ''    Korrekturwert Fries-Berechnung
        ''    Korrekturwert Bis-Fries-Berechnung
        ''    Lage des Beschlagfalzes Fries-Berechnung
        ''    Falztiefe Beschlagfalz Fries-Berechnung
        ''    Falztiefe Beschlag Fries-Berechnung (?)
        ''    Identifikation zur Berechnung der FalzKz.Beschlagmaß außen
        ''  Online-Text bei Friesberechnung

        ''' <summary>
        ''' Rahmennutmaß die FalzKz.Beschlag Fres-Berechnung
        ''' </summary>
        Public Property eFaBeschlag As Single

        ''' <summary>
        ''' Falzkz.Maß für Zarge innen die Fries-Berechnung
        ''' </summary>
        Public Property eFaFlg As Single

        ''' <summary>
        ''' Falzüberdeckung Fries-Berechnung
        ''' </summary>
        Public Property eFaUeberFlg As Single

        ''' <summary>
        ''' Korrekturwert Fries-Berechnung
        ''' </summary>
        Private m_eFaKorr As Single() = New Single(4) {}

        ''' <summary>
        ''' Korrekturwert Bis-Fries-Berechnung
        ''' </summary>
        Private m_eFaKorrBis As Single() = New Single(4) {}

        ''' <summary>
        ''' Lage des Beschlagfalzes Fries-Berechnung
        ''' </summary>
        Public Property eFaLageFalz As Single

        ''' <summary>
        ''' Falztiefe Beschlagfalz Fries-Berechnung
        ''' </summary>
        Public Property eFaFalzTiefe As Single

        ''' <summary>
        ''' Falztiefe Beschlag Fries-Berechnung(?)
        ''' </summary>
        Public Property eFaFalzHoehe As Single

        ''' <summary>
        ''' Dichtungen für Beschlagmaß out
        ''' </summary>
        Private m_tFaDicht As TKShauptprofilFalzkzDichtung() = New TKShauptprofilFalzkzDichtung(10) {}


        ''' <summary>
        ''' Identifikation zur Berechnung der FalzKz.Beschlagmaß außen
        ''' </summary>
        Public Property yFaBerech As Byte

        ''' <summary>
        ''' Online-Text bei Friesberechnung
        ''' </summary>
        Private m_sFaOnline As String = String.Empty

        '    Verglasungsfalzmaß im Falz die VgFalz-Berechnung des Sprosseneinschubs
        '  die Dichtung für die Sprosseneinschubverglasung
        '    Verglasungstiefung für die VgFalz-Berechnung fürden Sprosseneinschub
        '    Verglasunstüberdeckung für die VgFalz-Berechnung für den Sprosseneinschub
        '    Vglasungstiefe für die VgFalz-Berechnung für den Sprosseneinschub
        '    Dichtung für die VgFalz-Berechnung für den Sprosseneinschub
        '  Verglasungsleiste (-L-), "-L-" von Dichtung.Sprosseneinschub
        '    Online-Text für die VgFalz-Berechnung des Sprosseneinsch
        '  Identifikation zur Berechnung der Anzahl an Sprossen

        ''' <summary>
        ''' Verglasungsfalzmaß im Falz die VgFalz-Berechnung des Sprosseneinschubs
        ''' </summary>
        Public Property eVgFalz As Single

        ''' <summary>
        ''' Über Formel berechnete VG Falzstufen Position
        ''' </summary>
        Public Property eVgFalzFormel As Single

        ''' <summary>
        ''' Verglasungstmaß für die VgFalz-Berechnung des Sprosseneinsch
        ''' </summary>
        Public Property eVgGlas As Single

        ''' <summary>
        ''' Eine Verglasung kann reduziert werden um...
        ''' </summary>
        Public Property eVgGlasRed As Single

        ''' <summary>
        ''' Vglasungstiefe für die VgFalz-Berechnung für den Sprosseneinschub
        ''' </summary>
        Public Property eVgFalzTiefe As Single

        ''' <summary>
        ''' Aufmass für Beipackdichtung oder ähnliches
        ''' </summary>
        ''' <remarks>Beipack ist relativ ungenau definiert</remarks>
        Public Property eVgDicht As Single

        ''' <summary>
        ''' Verglasungstmaß für Fries.Scheiben oder Scheibenmaß je Leiste
        ''' </summary>
        Private m_eVgGlasL As Single() = New Single(2) {}

        ''' <summary>
        ''' Dichtung für die VgFalz-Berechnung des Sprosseneinschubs
        ''' </summary>
        Private m_iVgPtrDicht As Int16() = New Int16(2) {}


        ''' <summary>
        ''' Online-Text für die VgFalz-Berechnung
        ''' </summary>
        Private m_sVgOnline As String = String.Empty

        ''' <summary>
        ''' Dichtung im Pfosten bei Sprosseneinschub
        ''' </summary>
        Private m_iKpPtrDicht As Int16(,) = New Int16(2, 1) {}

        ''' <summary>
        ''' Sprossen-Einkopplung bei Einschub
        ''' </summary>
        Public Property eKpEkoppl As Single

        ''' <summary>
        ''' Online-Text im Pfosten bei Sprosseneinschub
        ''' </summary>
        Private m_sKpOnline As String = String.Empty

        '  Glasvorstand des Sprossenprofils (für Indexnummern) die Solar
        '    alu Farbe Flg
        '    alu gebürstet Flg
        '    Montagekorrektur
        '    Lichtkantenkorrektur

        ''' <summary>
        ''' _gl_CADKz_SoLageVst (0 to msProzesse-1) As Single
        ''' </summary>
        Private m_eSoLageVst As Single() = New Single(4) {}

        ''' <summary>
        ''' _gl_CADKz_SoAlu
        ''' </summary>
        Public Property eSoAlu As Single

        ''' <summary>
        ''' _gl_CADKz_SoAluFib
        ''' </summary>
        Public Property eSoAluFib As Single

        ''' <summary>
        ''' _gl_CADKz_SoMontage
        ''' </summary>
        Public Property eSoMontage As Single

        ''' <summary>
        ''' _gl_CADKz_SoLicht
        ''' </summary>
        Public Property eSoLicht As Single

        ''' <summary>
        ''' Kurzbezeichnung
        ''' </summary>
        Private m_sKbez As String = String.Empty
        ''' <summary>
        ''' Bezeichnung
        ''' </summary>
        Private m_sBez As String = String.Empty
        ''' <summary>
        ''' Online-Text
        ''' </summary>
        Private m_sOnline As String = String.Empty

#End Region

        ''' <summary>
        ''' Standardkonstruktor der Klasse
        ''' </summary>
        Public Sub New()
            ' Record grouped by prefix into Bi, Fa, Vg, Kp and So values, plus texts. As in the
            ' main profile record, every array keeps its declared length for its lifetime. Getters
            ' return the live array, and setters copy element by element.
            MyBase.New()

            ' tBiDicht has 11 slots, from the upper bound 10. A new array of a class type holds
            ' Nothing in each slot until Utility.Initialize is called on it.
            Utility.Initialize(Me.tBiDicht)
            Utility.Initialize(Me.eFaKorr, 0.0F)
            Utility.Initialize(Me.eFaKorrBis, 0.0F)
            Utility.Initialize(Me.tFaDicht)
            Utility.Initialize(Me.eVgGlasL, 0.0F)
            Utility.Initialize(Me.iVgPtrDicht, 0S)
            ' iKpPtrDicht is declared (2, 1), which gives 3 x 2 = 6 elements.
            Utility.Initialize(Me.iKpPtrDicht, 0S)
            Utility.Initialize(Me.eSoLageVst, 0.0F)
        End Sub

#Region " Property Accessors "

        ''' <summary>
        ''' Dichtungen für Biegestahlmaße (Biegemaß oder vorläufig auch L-Leiste)
        ''' </summary>
        Public Property tBiDicht As TKShauptprofilFalzkzDichtung()
            Get
                ' Returns the stored array. Changing tBiDicht(3).eEinstand through it changes the
                ' seal object this record holds.
                Return Me.m_tBiDicht
            End Get
            Set(value As TKShauptprofilFalzkzDichtung())
                ' Array.Copy on a class-typed array copies references. After this, this record and
                ' the caller's array point to the same 11 seal objects, and Nothing elements are
                ' taken over as Nothing.
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                If (Me.m_tBiDicht.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_tBiDicht, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Biegestahlmaß Online-Text
        ''' </summary>
        Public Property sBiOnline As String
            Get
                Return Me.m_sBiOnline
            End Get
            Set(value As String)
                ' Nothing is refused, so sBiOnline always holds a string; String.Empty is allowed.
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                Me.m_sBiOnline = value
            End Set
        End Property

        ''' <summary>
        ''' Korrekturwert Fries-Berechnung
        ''' </summary>
        Public Property eFaKorr As Single()
            Get
                Return Me.m_eFaKorr
            End Get
            Set(value As Single())
                ' Exactly 5 elements, from Single(4).
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                If (Me.m_eFaKorr.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_eFaKorr, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Korrekturwert Bis-Fries-Berechnung
        ''' </summary>
        Public Property eFaKorrBis As Single()
            Get
                Return Me.m_eFaKorrBis
            End Get
            Set(value As Single())
                ' Exactly 5 elements, the same length as eFaKorr.
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                If (Me.m_eFaKorrBis.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_eFaKorrBis, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Dichtungen für Beschlagmaß out
        ''' </summary>
        Public Property tFaDicht As TKShauptprofilFalzkzDichtung()
            Get
                Return Me.m_tFaDicht
            End Get
            Set(value As TKShauptprofilFalzkzDichtung())
                ' Same as tBiDicht: 11 slots, and the elements are copied as references, not as
                ' new seal objects.
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                If (Me.m_tFaDicht.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_tFaDicht, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Online-Text bei Friesberechnung
        ''' </summary>
        Public Property sFaOnline As String
            Get
                Return Me.m_sFaOnline
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                Me.m_sFaOnline = value
            End Set
        End Property

        ''' <summary>
        ''' Verglasungstmaß für Fries.Scheiben oder Scheibenmaß je Leiste
        ''' </summary>
        Public Property eVgGlasL As Single()
            Get
                Return Me.m_eVgGlasL
            End Get
            Set(value As Single())
                ' Exactly 3 elements, from Single(2).
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                If (Me.m_eVgGlasL.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_eVgGlasL, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Dichtung für die VgFalz-Berechnung des Sprosseneinschubs
        ''' </summary>
        Public Property iVgPtrDicht As Int16()
            Get
                Return Me.m_iVgPtrDicht
            End Get
            Set(value As Int16())
                ' Exactly 3 elements, from Int16(2).
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                If (Me.m_iVgPtrDicht.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_iVgPtrDicht, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Online-Text für die VgFalz-Berechnung
        ''' </summary>
        Public Property sVgOnline As String
            Get
                Return Me.m_sVgOnline
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                Me.m_sVgOnline = value
            End Set
        End Property

        ''' <summary>
        ''' Dichtung im Pfosten bei Sprosseneinschub
        ''' </summary>
        Public Property iKpPtrDicht As Int16(,)
            Get
                Return Me.m_iKpPtrDicht
            End Get
            Set(value As Int16(,))
                ' Only the total of 6 elements is compared. A 2 x 3 array also passes and is
                ' copied in flattened row order, so source (0, 2), flat index 2, lands in (1, 0)
                ' here.
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                If (Me.m_iKpPtrDicht.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_iKpPtrDicht, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Online-Text im Pfosten bei Sprosseneinschub
        ''' </summary>
        Public Property sKpOnline As String
            Get
                Return Me.m_sKpOnline
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                Me.m_sKpOnline = value
            End Set
        End Property

        ''' <summary>
        ''' _gl_CADKz_SoLageVst (0 to msProzesse-1) As Single
        ''' </summary>
        Public Property eSoLageVst As Single()
            Get
                Return Me.m_eSoLageVst
            End Get
            Set(value As Single())
                ' Exactly 5 elements, from Single(4).
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                If (Me.m_eSoLageVst.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_eSoLageVst, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Kurzbezeichnung
        ''' </summary>
        Public Property sKbez As String
            Get
                Return Me.m_sKbez
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                Me.m_sKbez = value
            End Set
        End Property

        ''' <summary>
        ''' Bezeichnung
        ''' </summary>
        Public Property sBez As String
            Get
                Return Me.m_sBez
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                Me.m_sBez = value
            End Set
        End Property

        ''' <summary>
        ''' Online-Text
        ''' </summary>
        Public Property sOnline As String
            Get
                Return Me.m_sOnline
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                Me.m_sOnline = value
            End Set
        End Property

#End Region

#Region " Methods "

        ''' <summary>
        ''' The copy comes from the default constructor with its own arrays. Numeric arrays are
        ''' copied by value, and the seal arrays go through Utility.Clone.
        ''' </summary>
        Public Function Clone() As TKShauptprofilFalzkz Implements ISimpleCloneable(Of TKShauptprofilFalzkz).Clone
            Dim copy As New TKShauptprofilFalzkz
            With copy
                .eBiFalz = Me.eBiFalz
                .eBiFalzFormel = Me.eBiFalzFormel
                .eBiFalzFlg = Me.eBiFalzFlg
                .eBiFalzTiefe = Me.eBiFalzTiefe
                .eBiLageEuronut = Me.eBiLageEuronut
                ' Utility.Clone is used here instead of Array.Copy, which would leave both records
                ' pointing at the same seal objects.
                Utility.Clone(Me.tBiDicht, .tBiDicht)
                .sBiOnline = Me.sBiOnline
                .eFaBeschlag = Me.eFaBeschlag
                .eFaFlg = Me.eFaFlg
                .eFaUeberFlg = Me.eFaUeberFlg
                ' Single elements are values, so the copy's 5-element array becomes independent of
                ' this record.
                Array.Copy(Me.eFaKorr, .eFaKorr, Me.eFaKorr.Length)
                Array.Copy(Me.eFaKorrBis, .eFaKorrBis, Me.eFaKorrBis.Length)
                .eFaLageFalz = Me.eFaLageFalz
                .eFaFalzTiefe = Me.eFaFalzTiefe
                .eFaFalzHoehe = Me.eFaFalzHoehe
                Utility.Clone(Me.tFaDicht, .tFaDicht)
                .yFaBerech = Me.yFaBerech
                .sFaOnline = Me.sFaOnline
                .eVgFalz = Me.eVgFalz
                .eVgFalzFormel = Me.eVgFalzFormel
                .eVgGlas = Me.eVgGlas
                .eVgGlasRed = Me.eVgGlasRed
                .eVgFalzTiefe = Me.eVgFalzTiefe
                .eVgDicht = Me.eVgDicht
                Array.Copy(Me.eVgGlasL, .eVgGlasL, Me.eVgGlasL.Length)
                Array.Copy(Me.iVgPtrDicht, .iVgPtrDicht, Me.iVgPtrDicht.Length)
                .sVgOnline = Me.sVgOnline
                ' Both sides are 3 x 2, so the flattened copy keeps every index pair in place.
                Array.Copy(Me.iKpPtrDicht, .iKpPtrDicht, Me.iKpPtrDicht.Length)
                .eKpEkoppl = Me.eKpEkoppl
                .sKpOnline = Me.sKpOnline
                Array.Copy(Me.eSoLageVst, .eSoLageVst, Me.eSoLageVst.Length)
                .eSoAlu = Me.eSoAlu
                .eSoAluFib = Me.eSoAluFib
                .eSoMontage = Me.eSoMontage
                .eSoLicht = Me.eSoLicht
                ' Strings are immutable, so sharing the instance with the source is harmless.
                .sKbez = Me.sKbez
                .sBez = Me.sBez
                .sOnline = Me.sOnline
            End With
            Return copy
        End Function

#End Region
    End Class
End Namespace
