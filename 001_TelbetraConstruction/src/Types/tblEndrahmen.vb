Namespace Types
''' <summary>
''' Repräsentiert den Daten-Typ [tblEndrahmen].
''' </summary>
Public NotInheritable Class Tblendrahmen
    Implements ISimpleCloneable(Of Tblendrahmen)

    ''' <summary>
    ''' Flügelzentrale.
    ''' </summary>
    Private m_fz As Char

    ''' <summary>
    ''' Fügezentrale.
    ''' </summary>
    Private m_jz As Char

    ''' <summary>
    ''' Kennzeichen [neu, geändert, gelöscht, unverändert].
    ''' </summary>
    Private m_kz As Char

    ''' <summary>
    ''' Bilduebertrag.
    ''' </summary>
    Private m_bldueb As Char

    ''' <summary>
    ''' Typ.
    ''' </summary>
    Private m_typ As Char

    ''' <summary>
    ''' Typ [Endrahmen].
    ''' </summary>
    Private m_sTypER As Char

    ''' <summary>
    ''' Kurstyp.
    ''' </summary>
    Private m_kurs As Char

    ''' <summary>
    ''' Laufrichtung des Profils.
    ''' </summary>
    Private m_tNorm As echtkoord = New echtkoord

    ''' <summary>
    ''' Außenkante des Profils.
    ''' </summary>
    Private m_aussen As echtkoord = New echtkoord

    ''' <summary>
    ''' Richtung [Endrahmen].
    ''' </summary>
    Private m_tAussenER As echtkoord = New echtkoord

    ''' <summary>
    ''' Eck-Parameter (Anfang der Ecke).
    ''' </summary>
    Private m_anfecke As Char

    ''' <summary>
    ''' Eck-Parameter (Ende der Ecke)
    ''' </summary>
    Private m_endecke As Char

    ''' <summary>
    ''' Zeiger in tblVbearbeitung.
    ''' </summary>
    Private m_vbptr As Int16() = New Int16(2) {}

    ''' <summary>
    ''' Zeiger in tblWbearbeitung.
    ''' </summary>
    Private m_wptr As Int16

    ''' <summary>
    ''' Zeiger in tblZbearbeitung.
    ''' </summary>
    Private m_zptr As Int16

    ''' <summary>
    ''' Innenkante des Profils.
    ''' </summary>
    Private m_innen As echtkoord = New echtkoord

    ''' <summary>
    ''' Breite.
    ''' </summary>
    Private m_breite As Single

    ''' <summary>
    ''' Breite [Endrahmen].
    ''' </summary>
    Private m_eBreiteER As Single

    ''' <summary>
    ''' Materialdicke.
    ''' </summary>
    Private m_eDicke As Single

    ''' <summary>
    ''' Schattenundurchlässigkeit.
    ''' </summary>
    Private m_eSoAlu As Single

    ''' <summary>
    ''' Glasdicke.
    ''' </summary>
    Private m_eGlasDicke As Single

    ''' <summary>
    ''' Zeiger auf ein Profil.
    ''' </summary>
    Private m_stdptr As Int16

    ''' <summary>
    ''' Zeiger auf tblAnarbeitung.
    ''' </summary>
    Private m_aptr As Int16

    ''' <summary>
    ''' Zeiger auf tblBearbeitung.
    ''' </summary>
    Private m_tptr As Int16

    ''' <summary>
    ''' Zeiger Sichtbearbeitung.
    ''' </summary>
    Private m_snr As Int16

    ''' <summary>
    ''' Zeiger auf DV-System.
    ''' </summary>
    Private m_ptr As Int16

    ''' <summary>
    ''' Zeiger auf AngBaugruppe-Obj
    ''' </summary>
    Private m_fbptr As Int16

    ''' <summary>
    ''' Zeiger auf Minimalware-Obj
    ''' </summary>
    Private m_iPtrNF As Int16

    ''' <summary>
    ''' Zeiger auf Einarbeiten-Obj.
    ''' </summary>
    Private m_iPtrEA As Int16

    ''' <summary>
    ''' Zeiger auf Dichtvariante-Obj.
    ''' </summary>
    Private m_iPtrDV As Int16

    ''' <summary>
    ''' Anzahl Einarbeit: Dichtungsgruppe.
    ''' </summary>
    Private m_iAnzEABG As Int16

    ''' <summary>
    ''' Zeiger auf TEinarbeitungsDichtungGruppe-Obj.
    ''' </summary>
    Private m_iPtrEABG As Int16

    ''' <summary>
    ''' Anzahl Dichtungsvarianten: Dichtungsgruppe
    ''' </summary>
    Private m_iAnzDVBG As Int16

    ''' <summary>
    ''' Zeiger auf tblDichtvarBgrpProfil
    ''' </summary>
    Private m_iPtrDVBG As Int16

    ''' <summary>
    ''' Zeiger auf tblZusatzprofile
    ''' </summary>
    Private m_iPtrZP As Int16

    ''' <summary>
    ''' Änderungskennzeichen für die Datenrestrukturierung
    ''' </summary>
    Private m_iChange As Int16

    ''' <summary>
    ''' Enthält die Zaehlervariable der Position 2
    ''' </summary>
    Private m_i2PktNr As Int16

    ''' <summary>
    ''' Nur montageaufwand
    ''' </summary>
    Private m_bAnlNurFib As Boolean

    ''' <summary>
    ''' Flügelrahmen als innenteil betrachten
    ''' </summary>
    Private m_bBetrachteAlsInnenteil As Boolean

    ''' <summary>
    ''' Sperrkz für lose Blöcke.
    ''' </summary>
    Private m_ySperreLose As Byte

    ''' <summary>
    ''' Erzeugt eine neue Instanz der <see cref="Tblendrahmen" />-Klasse.
    ''' </summary>
    Public Sub New()
        ' vbptr is read through its getter, which returns the live three-element array, so
        ' Utility.Initialize works on the field itself.
        Utility.Initialize(Me.vbptr, CShort(0))
    End Sub

    ''' <summary>
    ''' Flügelzentrale.
    ''' </summary>
    Public Property fz As Char
        Get
            Return m_fz
        End Get
        Set(value As Char)
            m_fz = value
        End Set
    End Property

    ''' <summary>
    ''' Fügezentrale.
    ''' </summary>
    Public Property jz As Char
        Get
            Return m_jz
        End Get
        Set(value As Char)
            m_jz = value
        End Set
    End Property

    ''' <summary>
    ''' Kennzeichen [neu, geändert, gelöscht, unverändert].
    ''' </summary>
    Public Property kz As Char
        Get
            Return m_kz
        End Get
        Set(value As Char)
            m_kz = value
        End Set
    End Property

    ''' <summary>
    ''' Bilduebertrag.
    ''' </summary>
    Public Property bldueb As Char
        Get
            Return m_bldueb
        End Get
        Set(value As Char)
            m_bldueb = value
        End Set
    End Property

    ''' <summary>
    ''' Typ.
    ''' </summary>
    Public Property typ As Char
        Get
            Return m_typ
        End Get
        Set(value As Char)
            m_typ = value
        End Set
    End Property

    ''' <summary>
    ''' Typ [Endrahmen].
    ''' </summary>
    Public Property sTypER As Char
        Get
            Return m_sTypER
        End Get
        Set(value As Char)
            m_sTypER = value
        End Set
    End Property

    ''' <summary>
    ''' Kurstyp.
    ''' </summary>
    Public Property kurs As Char
        Get
            Return m_kurs
        End Get
        Set(value As Char)
            m_kurs = value
        End Set
    End Property

    ''' <summary>
    ''' Laufrichtung des Profils.
    ''' </summary>
    Public Property tNorm As echtkoord
        Get
            Return m_tNorm
        End Get
        Set(value As echtkoord)
            ' The Is Nothing check only compiles for a reference type, so echtkoord is a class.
            ' Each echtkoord field starts with its own new instance and can never be set back to
            ' Nothing.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            ' Unlike the array setters, the echtkoord setters keep the object they are given.
            ' After the assignment, the caller and this record share that object, and a later
            ' change made through either one is seen by both.
            m_tNorm = value
        End Set
    End Property

    ''' <summary>
    ''' Außenkante des Profils.
    ''' </summary>
    Public Property aussen As echtkoord
        Get
            Return m_aussen
        End Get
        Set(value As echtkoord)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_aussen = value
        End Set
    End Property

    ''' <summary>
    ''' Richtung [Endrahmen].
    ''' </summary>
    Public Property tAussenER As echtkoord
        Get
            Return m_tAussenER
        End Get
        Set(value As echtkoord)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_tAussenER = value
        End Set
    End Property

    ''' <summary>
    ''' Eck-Parameter (Anfang der Ecke).
    ''' </summary>
    Public Property anfecke As Char
        Get
            Return m_anfecke
        End Get
        Set(value As Char)
            m_anfecke = value
        End Set
    End Property

    ''' <summary>
    ''' Eck-Parameter (Ende der Ecke)
    ''' </summary>
    Public Property endecke As Char
        Get
            Return m_endecke
        End Get
        Set(value As Char)
            m_endecke = value
        End Set
    End Property

    ''' <summary>
    ''' Zeiger in tblVbearbeitung.
    ''' </summary>
    Public Property vbptr As Short()
        Get
            ' vbptr has three slots, indices 0 to 2. The getter hands out the live array, not a
            ' copy.
            Return m_vbptr
        End Get
        Set(value As Short())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            ' Only an array of exactly 3 elements passes this check. On failure the old values
            ' stay in place.
            If m_vbptr.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            Array.Copy(value, m_vbptr, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Zeiger in tblWbearbeitung.
    ''' </summary>
    Public Property wptr As Short
        Get
            Return m_wptr
        End Get
        Set(value As Short)
            m_wptr = value
        End Set
    End Property

    ''' <summary>
    ''' Zeiger in tblZbearbeitung.
    ''' </summary>
    Public Property zptr As Short
        Get
            Return m_zptr
        End Get
        Set(value As Short)
            m_zptr = value
        End Set
    End Property

    ''' <summary>
    ''' Innenkante des Profils.
    ''' </summary>
    Public Property innen As echtkoord
        Get
            Return m_innen
        End Get
        Set(value As echtkoord)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_innen = value
        End Set
    End Property

    ''' <summary>
    ''' Breite.
    ''' </summary>
    Public Property breite As Single
        Get
            Return m_breite
        End Get
        Set(value As Single)
            m_breite = value
        End Set
    End Property

    ''' <summary>
    ''' Breite [Endrahmen].
    ''' </summary>
    Public Property eBreiteER As Single
        Get
            Return m_eBreiteER
        End Get
        Set(value As Single)
            m_eBreiteER = value
        End Set
    End Property

    ''' <summary>
    ''' Materialdicke.
    ''' </summary>
    Public Property eDicke As Single
        Get
            Return m_eDicke
        End Get
        Set(value As Single)
            m_eDicke = value
        End Set
    End Property

    ''' <summary>
    ''' Schattenundurchlässigkeit.
    ''' </summary>
    Public Property eSoAlu As Single
        Get
            Return m_eSoAlu
        End Get
        Set(value As Single)
            m_eSoAlu = value
        End Set
    End Property

    ''' <summary>
    ''' Glasdicke.
    ''' </summary>
    Public Property eGlasDicke As Single
        Get
            Return m_eGlasDicke
        End Get
        Set(value As Single)
            m_eGlasDicke = value
        End Set
    End Property

    ''' <summary>
    ''' Zeiger auf ein Profil.
    ''' </summary>
    Public Property stdptr As Short
        Get
            ' All pointer and count fields are Int16, so they cannot hold any value above 32767.
            Return m_stdptr
        End Get
        Set(value As Short)
            m_stdptr = value
        End Set
    End Property

    ''' <summary>
    ''' Zeiger auf tblAnarbeitung.
    ''' </summary>
    Public Property aptr As Short
        Get
            Return m_aptr
        End Get
        Set(value As Short)
            m_aptr = value
        End Set
    End Property

    ''' <summary>
    ''' Zeiger auf tblBearbeitung.
    ''' </summary>
    Public Property tptr As Short
        Get
            Return m_tptr
        End Get
        Set(value As Short)
            m_tptr = value
        End Set
    End Property

    ''' <summary>
    ''' Zeiger Sichtbearbeitung.
    ''' </summary>
    Public Property snr As Short
        Get
            Return m_snr
        End Get
        Set(value As Short)
            m_snr = value
        End Set
    End Property

    ''' <summary>
    ''' Zeiger auf DV-System.
    ''' </summary>
    Public Property ptr As Short
        Get
            Return m_ptr
        End Get
        Set(value As Short)
            m_ptr = value
        End Set
    End Property

    ''' <summary>
    ''' Zeiger auf AngBaugruppe-Obj
    ''' </summary>
    Public Property fbptr As Short
        Get
            Return m_fbptr
        End Get
        Set(value As Short)
            m_fbptr = value
        End Set
    End Property

    ''' <summary>
    ''' Zeiger auf Minimalware-Obj
    ''' </summary>
    Public Property iPtrNF As Short
        Get
            Return m_iPtrNF
        End Get
        Set(value As Short)
            m_iPtrNF = value
        End Set
    End Property

    ''' <summary>
    ''' Zeiger auf Einarbeiten-Obj.
    ''' </summary>
    Public Property iPtrEA As Short
        Get
            Return m_iPtrEA
        End Get
        Set(value As Short)
            m_iPtrEA = value
        End Set
    End Property

    ''' <summary>
    ''' Zeiger auf Dichtvariante-Obj.
    ''' </summary>
    Public Property iPtrDV As Short
        Get
            Return m_iPtrDV
        End Get
        Set(value As Short)
            m_iPtrDV = value
        End Set
    End Property

    ''' <summary>
    ''' Anzahl Einarbeit: Dichtungsgruppe.
    ''' </summary>
    Public Property iAnzEABG As Short
        Get
            Return m_iAnzEABG
        End Get
        Set(value As Short)
            ' The count is stored as given. Nothing here checks it against iPtrEABG.
            m_iAnzEABG = value
        End Set
    End Property

    ''' <summary>
    ''' Zeiger auf TEinarbeitungsDichtungGruppe-Obj.
    ''' </summary>
    Public Property iPtrEABG As Short
        Get
            Return m_iPtrEABG
        End Get
        Set(value As Short)
            m_iPtrEABG = value
        End Set
    End Property

    ''' <summary>
    ''' Anzahl Dichtungsvarianten: Dichtungsgruppe
    ''' </summary>
    Public Property iAnzDVBG As Short
        Get
            Return m_iAnzDVBG
        End Get
        Set(value As Short)
            m_iAnzDVBG = value
        End Set
    End Property

    ''' <summary>
    ''' Zeiger auf tblDichtvarBgrpProfil
    ''' </summary>
    Public Property iPtrDVBG As Short
        Get
            Return m_iPtrDVBG
        End Get
        Set(value As Short)
            m_iPtrDVBG = value
        End Set
    End Property

    ''' <summary>
    ''' Zeiger auf tblZusatzprofile
    ''' </summary>
    Public Property iPtrZP As Short
        Get
            Return m_iPtrZP
        End Get
        Set(value As Short)
            m_iPtrZP = value
        End Set
    End Property

    ''' <summary>
    ''' Änderungskennzeichen für die Datenrestrukturierung
    ''' </summary>
    Public Property iChange As Short
        Get
            Return m_iChange
        End Get
        Set(value As Short)
            m_iChange = value
        End Set
    End Property

    ''' <summary>
    ''' Enthält die Zaehlervariable der Position 2
    ''' </summary>
    Public Property i2PktNr As Short
        Get
            Return m_i2PktNr
        End Get
        Set(value As Short)
            m_i2PktNr = value
        End Set
    End Property

    ''' <summary>
    ''' Nur montageaufwand
    ''' </summary>
    Public Property bAnlNurFib As Boolean
        Get
            Return m_bAnlNurFib
        End Get
        Set(value As Boolean)
            m_bAnlNurFib = value
        End Set
    End Property

    ''' <summary>
    ''' Flügelrahmen als innenteil betrachten
    ''' </summary>
    Public Property bBetrachteAlsInnenteil As Boolean
        Get
            Return m_bBetrachteAlsInnenteil
        End Get
        Set(value As Boolean)
            m_bBetrachteAlsInnenteil = value
        End Set
    End Property

    ''' <summary>
    ''' Sperrkz für lose Blöcke.
    ''' </summary>
    Public Property ySperreLose As Byte
        Get
            Return m_ySperreLose
        End Get
        Set(value As Byte)
            ' ySperreLose is a Byte, so it only holds values from 0 to 255.
            m_ySperreLose = value
        End Set
    End Property

    ''' <summary>
    ''' Erzeugt eine neue Instanz dieses Objekts.
    ''' </summary>
    Public Function Clone() As Tblendrahmen Implements ISimpleCloneable(Of Tblendrahmen).Clone
        ' Clone assigns all 40 fields one by one. A field added to the class must also be added
        ' here, or copies silently get its default value.
        Dim clonedInstance As New Tblendrahmen
        clonedInstance.fz = fz
        clonedInstance.jz = jz
        clonedInstance.kz = kz
        clonedInstance.bldueb = bldueb
        clonedInstance.typ = typ
        clonedInstance.sTypER = sTypER
        clonedInstance.kurs = kurs
        ' The echtkoord setters store the reference they are given. Assigning tNorm directly would
        ' leave the copy and the original sharing one object, so the result of echtkoord.Clone is
        ' passed instead. The same applies to aussen, tAussenER and innen.
        clonedInstance.tNorm = tNorm.Clone
        clonedInstance.aussen = aussen.Clone
        clonedInstance.tAussenER = tAussenER.Clone
        clonedInstance.anfecke = anfecke
        clonedInstance.endecke = endecke
        ' The copy's vbptr is the three-element array created by its own constructor. Array.Copy
        ' fills that array, so the two records do not share it.
        Array.Copy(vbptr, clonedInstance.vbptr, vbptr.Length)
        clonedInstance.wptr = wptr
        clonedInstance.zptr = zptr
        clonedInstance.innen = innen.Clone
        ' The remaining fields are value types (Char, Short, Single, Boolean, Byte), so plain
        ' assignment copies them.
        clonedInstance.breite = breite
        clonedInstance.eBreiteER = eBreiteER
        clonedInstance.eDicke = eDicke
        clonedInstance.eSoAlu = eSoAlu
        clonedInstance.eGlasDicke = eGlasDicke
        clonedInstance.stdptr = stdptr
        clonedInstance.aptr = aptr
        clonedInstance.tptr = tptr
        clonedInstance.snr = snr
        clonedInstance.ptr = ptr
        clonedInstance.fbptr = fbptr
        clonedInstance.iPtrNF = iPtrNF
        clonedInstance.iPtrEA = iPtrEA
        clonedInstance.iPtrDV = iPtrDV
        clonedInstance.iAnzEABG = iAnzEABG
        clonedInstance.iPtrEABG = iPtrEABG
        clonedInstance.iAnzDVBG = iAnzDVBG
        clonedInstance.iPtrDVBG = iPtrDVBG
        clonedInstance.iPtrZP = iPtrZP
        clonedInstance.iChange = iChange
        clonedInstance.i2PktNr = i2PktNr
        clonedInstance.bAnlNurFib = bAnlNurFib
        clonedInstance.bBetrachteAlsInnenteil = bBetrachteAlsInnenteil
        clonedInstance.ySperreLose = ySperreLose

        Return clonedInstance
    End Function
End Class
End Namespace
