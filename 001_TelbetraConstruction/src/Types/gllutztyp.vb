' Defines four sealed data classes, each with a Clone method that returns a new object holding the
' same values. Tgllseite carries fixed-size arrays behind properties: each getter hands out the
' backing array itself, and each setter copies the caller's values into that array, so an array's
' length never changes after construction. Tgllseiteupd, TGSzaehler and Tgzaehler hold only scalar
' Char, Boolean and Short values, and their Clone copies them one property at a time. Every Clone
' first builds a fresh instance through the parameterless constructor and then fills it.
Namespace Types
''' <summary>
''' Holds per-object values in scalar properties and in fixed-length arrays whose lengths are set by
''' the field declarations below. The array lengths are the contract for every setter and for Clone.
''' </summary>
Public NotInheritable Class Tgllseite
    Implements ISimpleCloneable(Of Tgllseite)

    ''' <summary>
    ''' Char properties start as ChrW(0) until assigned, because the constructor does not set them.
    ''' </summary>
    Public Property sKz As Char
    Public Property sJz As Char
    Public Property sTyp As Char
    Public Property sKurs As Char

    ''' <summary>
    ''' Declared with explicit bounds 0 To 2, which gives three elements; the setter accepts only
    ''' three-element arrays.
    ''' </summary>
    Private m_eEinstGll(0 To 2) As Single
    ''' <summary>
    ''' PERIMETER
    ''' </summary>
    Public Property eEinstGll As Single()
        Get
            ' Returns the backing array itself, not a copy, so writing through eEinstGll(i)
            ' changes this object directly.
            Return m_eEinstGll
        End Get
        Set(value As Single())
            ' A null array is rejected before the length check, so Nothing never replaces the
            ' backing array.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' Lengths must match exactly. A two- or four-element array raises
            ' ArgumentOutOfRangeException, and the stored values stay unchanged.
            If m_eEinstGll.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            ' Copies the values into the existing array rather than keeping the caller's
            ' reference, so later edits to the passed array do not reach this object.
            Array.Copy(value, m_eEinstGll, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Upper bound 3 gives four elements, indices 0 to 3. The summary's 1 To 3 covers only indices
    ''' 1 to 3, yet the setter still demands a four-element array.
    ''' </summary>
    Private m_eBreite(3) As Single
    ''' <summary>
    ''' 1 To 3
    ''' </summary>
    Public Property eBreite As Single()
        Get
            Return m_eBreite
        End Get
        Set(value As Single())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_eBreite.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_eBreite, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Created once per instance with the shown dimension arguments. From outside it can only be
    ''' read and modified in place, because the setter is private.
    ''' </summary>
    Private m_sEckvb As New Telbetra.Construction.Text.FixedStringArray2D(New Telbetra.Framework.Dimension(3), New Telbetra.Framework.Dimension(2), 1)
    ''' <summary>
    '''  Eckverbinder pro Ecke, Input Wandel false Ecken 1 To 2 3 Column
    '''   2 Stellig = avo Dornmass
    '''    avo
    '''    1  L90
    '''     1  r90
    '''    15 r90 außenlauf
    '''    12 Adapter
    '''   3 Stellig = LL180
    '''    a90
    '''    1. v kopieren
    '''    2. v kopieren
    '''   4 Stellig = LL90
    '''    a90
    '''    1. v kopieren
    '''    2. v kopieren
    '''   5 Stellig = LL360
    '''    A90
    '''    1. V kopieren
    '''    2. V kopieren
    '''   6 Stellig = A360
    '''    a360
    '''   Klammer
    ''' rechts = aver klammer
    '''    oben = dch
    '''    oben = f
    '''    oben = gk
    '''    unten = f
    '''    unten = dch
    '''     (f|dch)  viereck T
    '''     (f|dch) ( A90|A360
    '''     (f|dch) (a90|a360
    '''     dch (r90|15)
    '''     F15
    ''' </summary>
    Public Property sEckvb As Telbetra.Construction.Text.FixedStringArray2D
        Get
            ' Returns the same instance each time, so callers edit this object's corner data
            ' directly.
            Return m_sEckvb
        End Get
        Private Set(value As Telbetra.Construction.Text.FixedStringArray2D)
            ' Unlike the array setters, this one replaces the reference. Inside this class only
            ' Clone assigns it, and it assigns a separate instance.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sEckvb = value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound 3 gives four Boolean slots, 0 to 3, each starting False; index 0 lies outside
    ''' the documented 1 To 3.
    ''' </summary>
    Private m_bFalscheGehrung(3) As Boolean
    ''' <summary>
    ''' 1 To 3
    ''' </summary>
    Public Property bFalscheGehrung As Boolean()
        Get
            Return m_bFalscheGehrung
        End Get
        Set(value As Boolean())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_bFalscheGehrung.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_bFalscheGehrung, value.Length)
        End Set
    End Property


    ''' <summary>
    ''' Four echtkoord slots, 0 to 3. The constructor fills them with the Utility.Initialize
    ''' overload that takes no fill value.
    ''' </summary>
    Private m_tNorm(3) As echtkoord
    ''' <summary>
    ''' 1 To 3
    ''' </summary>
    Public Property tNorm As echtkoord()
        Get
            Return m_tNorm
        End Get
        Set(value As echtkoord())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_tNorm.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_tNorm, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Same layout and setter rules as tNorm: four slots, and input must have exactly four
    ''' elements.
    ''' </summary>
    Private m_tAussen(3) As echtkoord
    ''' <summary>
    ''' 1 To 3
    ''' </summary>
    Public Property tAussen As echtkoord()
        Get
            Return m_tAussen
        End Get
        Set(value As echtkoord())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_tAussen.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_tAussen, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Same layout and setter rules as tNorm: four slots, and input must have exactly four
    ''' elements.
    ''' </summary>
    Private m_tInnen(3) As echtkoord
    ''' <summary>
    ''' 1 To 3
    ''' </summary>
    Public Property tInnen As echtkoord()
        Get
            Return m_tInnen
        End Get
        Set(value As echtkoord())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_tInnen.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_tInnen, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Same layout and setter rules as tNorm: four slots, and input must have exactly four
    ''' elements.
    ''' </summary>
    Private m_tVerb(3) As echtkoord
    ''' <summary>
    ''' 1 To 3
    ''' </summary>
    Public Property tVerb As echtkoord()
        Get
            Return m_tVerb
        End Get
        Set(value As echtkoord())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_tVerb.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_tVerb, value.Length)
        End Set
    End Property


    ''' <summary>
    ''' Plain Short values. Clone copies them unchanged, and they start at 0.
    ''' </summary>
    Public Property iWptr As Short
    Public Property iZptr As Short
    Public Property iSnr As Short

    ''' <summary>
    ''' A 4 by 3 array with indices 0 to 3 and 0 to 2, so Length is 12. The summary's 1 To 3, 1 To 2
    ''' uses only part of it.
    ''' </summary>
    Private m_iEckVb(3, 2) As Short
    ''' <summary>
    ''' 1 To 3,1 To 2
    ''' </summary>
    Public Property iEckVb As Short(,)
        Get
            Return m_iEckVb
        End Get
        Set(value As Short(,))
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' Length counts every element regardless of shape. A 3 by 4 array also has 12
            ' elements, so it passes this check, and Array.Copy then copies it flat in row-major
            ' order. Value(0,3) therefore lands in slot (1,0).
            If m_iEckVb.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_iEckVb, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Three Boolean slots, 0 to 2. The setter requires exactly three elements.
    ''' </summary>
    Private m_bSenkrecht(2) As Boolean
    ''' <summary>
    ''' 0 To 2
    ''' </summary>
    Public Property bSenkrecht As Boolean()
        Get
            Return m_bSenkrecht
        End Get
        Set(value As Boolean())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_bSenkrecht.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_bSenkrecht, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Three Boolean slots, 0 to 2, with the same setter rules as bSenkrecht.
    ''' </summary>
    Private m_bOfwGr180(2) As Boolean
    ''' <summary>
    ''' 0 To 2
    ''' </summary>
    Public Property bOfwGr180 As Boolean()
        Get
            Return m_bOfwGr180
        End Get
        Set(value As Boolean())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_bOfwGr180.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_bOfwGr180, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Three Boolean slots, 0 to 2, with the same setter rules as bSenkrecht.
    ''' </summary>
    Private m_bOfw90(2) As Boolean
    ''' <summary>
    ''' 0 To 2
    ''' </summary>
    Public Property bOfw90 As Boolean()
        Get
            Return m_bOfw90
        End Get
        Set(value As Boolean())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_bOfw90.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_bOfw90, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' A 4 by 2 array with eight elements in all. The setter's length check compares only that
    ''' total of 8, not the two bounds separately.
    ''' </summary>
    Private m_iPtrGussEcke(3, 1) As Short
    ''' <summary>
    ''' 0 To 3,0 To 1
    ''' </summary>
    Public Property iPtrGussEcke As Short(,)
        Get
            Return m_iPtrGussEcke
        End Get
        Set(value As Short(,))
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_iPtrGussEcke.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_iPtrGussEcke, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Three Short slots, 0 to 2, matching the documented range exactly.
    ''' </summary>
    Private m_iPtrEA(2) As Short
    ''' <summary>
    ''' 0 To 2
    ''' </summary>
    Public Property iPtrEA As Short()
        Get
            Return m_iPtrEA
        End Get
        Set(value As Short())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_iPtrEA.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_iPtrEA, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Three Short slots, 0 to 2, with the same rules as iPtrEA.
    ''' </summary>
    Private m_iPtrDV(2) As Short
    ''' <summary>
    ''' 0 To 2
    ''' </summary>
    Public Property iPtrDV As Short()
        Get
            Return m_iPtrDV
        End Get
        Set(value As Short())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_iPtrDV.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_iPtrDV, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Four Short slots, 0 to 3, of which the documented 1 To 3 uses three.
    ''' </summary>
    Private m_iStdPtr(3) As Short
    ''' <summary>
    ''' 1 To 3
    ''' </summary>
    Public Property iStdPtr As Short()
        Get
            Return m_iStdPtr
        End Get
        Set(value As Short())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_iStdPtr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_iStdPtr, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Four Short slots, 0 to 3; a setter input must have four elements even though only 1 To 3 is
    ''' documented.
    ''' </summary>
    Private m_iPtrDicht(3) As Short
    ''' <summary>
    ''' 1 To 3
    ''' </summary>
    Public Property iPtrDicht As Short()
        Get
            Return m_iPtrDicht
        End Get
        Set(value As Short())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_iPtrDicht.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_iPtrDicht, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Four Short slots, 0 to 3, with the same setter rules as iStdPtr.
    ''' </summary>
    Private m_iPtr(3) As Short
    ''' <summary>
    ''' 1 To 3
    ''' </summary>
    Public Property iPtr As Short()
        Get
            Return m_iPtr
        End Get
        Set(value As Short())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_iPtr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_iPtr, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Three Byte slots, 0 to 2, each starting at 0.
    ''' </summary>
    Private m_ySperreLose(2) As Byte
    ''' <summary>
    ''' 0 To 2
    ''' </summary>
    Public Property ySperreLose As Byte()
        Get
            Return m_ySperreLose
        End Get
        Set(value As Byte())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_ySperreLose.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_ySperreLose, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' A plain Boolean that Clone copies directly; it starts False.
    ''' </summary>
    Public Property bGedrehtInAusw As Boolean


    ''' <summary>
    ''' Fills every array with a starting value. Char and scalar Short properties keep their type
    ''' defaults.
    ''' </summary>
    Public Sub New()
        ' Passes the array obtained from the getter, so Initialize works on the backing array
        ' itself rather than on a copy.
        Utility.Initialize(eEinstGll, 0F)
        Utility.Initialize(eBreite, 0F)
        Utility.Initialize(bFalscheGehrung, False)
        ' The echtkoord arrays use the Initialize overload without a fill value, unlike the
        ' numeric and Boolean arrays.
        Utility.Initialize(tNorm)
        Utility.Initialize(tAussen)
        Utility.Initialize(tInnen)
        Utility.Initialize(tVerb)
        Utility.Initialize(iEckVb, 0S)
        Utility.Initialize(bSenkrecht, False)
        Utility.Initialize(bOfwGr180, False)
        Utility.Initialize(bOfw90, False)
        Utility.Initialize(iPtrGussEcke, 0S)
        Utility.Initialize(iPtrEA, 0S)
        Utility.Initialize(iPtrDV, 0S)
        Utility.Initialize(iStdPtr, 0S)
        Utility.Initialize(iPtrDicht, 0S)
        Utility.Initialize(iPtr, 0S)
        Utility.Initialize(ySperreLose, CByte(0))
    End Sub

    Public Function Clone() As Tgllseite Implements ISimpleCloneable(Of Tgllseite).Clone
        ' The constructor runs first, so result already owns arrays of the correct lengths that
        ' the copies below can fill.
        Dim result As Tgllseite = New Tgllseite

        result.sKz = Me.sKz
        result.sJz = Me.sJz
        result.sTyp = Me.sTyp
        result.sKurs = Me.sKurs
        ' Writes into result's own backing array through its getter, so the clone and the source
        ' do not share array storage.
        Array.Copy(Me.eEinstGll, result.eEinstGll, Me.eEinstGll.Length)
        Array.Copy(Me.eBreite, result.eBreite, Me.eBreite.Length)
        ' The only member assigned through its private setter; the clone receives the object
        ' returned by sEckvb.Clone instead of the same reference.
        result.sEckvb = Me.sEckvb.Clone
        Array.Copy(Me.bFalscheGehrung, result.bFalscheGehrung, Me.bFalscheGehrung.Length)
        ' The echtkoord arrays go through Utility.Clone, element storage source first and target
        ' second, instead of Array.Copy.
        Utility.Clone(Me.tNorm, result.tNorm)
        Utility.Clone(Me.tAussen, result.tAussen)
        Utility.Clone(Me.tInnen, result.tInnen)
        Utility.Clone(Me.tVerb, result.tVerb)
        result.iWptr = Me.iWptr
        result.iZptr = Me.iZptr
        result.iSnr = Me.iSnr
        ' Both 2D arrays come from the same declaration, so the flat row-major copy keeps every
        ' element at the same (row, column).
        Array.Copy(Me.iEckVb, result.iEckVb, Me.iEckVb.Length)
        Array.Copy(Me.bSenkrecht, result.bSenkrecht, Me.bSenkrecht.Length)
        Array.Copy(Me.bOfwGr180, result.bOfwGr180, Me.bOfwGr180.Length)
        Array.Copy(Me.bOfw90, result.bOfw90, Me.bOfw90.Length)
        Array.Copy(Me.iPtrGussEcke, result.iPtrGussEcke, Me.iPtrGussEcke.Length)
        Array.Copy(Me.iPtrEA, result.iPtrEA, Me.iPtrEA.Length)
        Array.Copy(Me.iPtrDV, result.iPtrDV, Me.iPtrDV.Length)
        Array.Copy(Me.iStdPtr, result.iStdPtr, Me.iStdPtr.Length)
        Array.Copy(Me.iPtrDicht, result.iPtrDicht, Me.iPtrDicht.Length)
        Array.Copy(Me.iPtr, result.iPtr, Me.iPtr.Length)
        Array.Copy(Me.ySperreLose, result.ySperreLose, Me.ySperreLose.Length)
        ' Every member declared above is copied in this method. A newly added member must also be
        ' copied here, or the clone keeps its constructor default.
        result.bGedrehtInAusw = Me.bGedrehtInAusw

        Return result
    End Function
End Class

''' <summary>
''' A flat record of Char, Boolean and Short values with no arrays. The empty constructor leaves
''' every value at its type default.
''' </summary>
Public NotInheritable Class Tgllseiteupd
    Implements ISimpleCloneable(Of Tgllseiteupd)

    Public Property sEbene As Char
    Public Property sRang As Char
    Public Property bVerbund As Boolean
    Public Property iLfdGlasNr As Short
    Public Property iIdxGll As Short
    Public Property iKurs As Short
    Public Property iLage As Short
    Public Property iEckVb As Short

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies all eight properties. Since they are value types, the clone is fully independent of
    ''' the source.
    ''' </summary>
    Public Function Clone() As Tgllseiteupd Implements ISimpleCloneable(Of Tgllseiteupd).Clone
        Dim result As Tgllseiteupd = New Tgllseiteupd

        result.sEbene = Me.sEbene
        result.sRang = Me.sRang
        result.bVerbund = Me.bVerbund
        result.iLfdGlasNr = Me.iLfdGlasNr
        result.iIdxGll = Me.iIdxGll
        result.iKurs = Me.iKurs
        result.iLage = Me.iLage
        ' Unlike Tgllseite.iEckVb, this iEckVb is a single Short, not an array.
        result.iEckVb = Me.iEckVb

        Return result
    End Function
End Class

''' <summary>
''' Four Short values with no arrays or validation; each starts at 0.
''' </summary>
Public NotInheritable Class TGSzaehler
    Implements ISimpleCloneable(Of TGSzaehler)

    Public Property iStd As Short
    Public Property iSo As Short
    Public Property iSand As Short
    Public Property iProd As Short

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies all four values into a new instance; later changes to either object do not affect the
    ''' other.
    ''' </summary>
    Public Function Clone() As TGSzaehler Implements ISimpleCloneable(Of TGSzaehler).Clone
        Dim result As TGSzaehler = New TGSzaehler

        result.iStd = Me.iStd
        result.iSo = Me.iSo
        result.iSand = Me.iSand
        result.iProd = Me.iProd

        Return result
    End Function
End Class

''' <summary>
''' A flat set of Short values only. None are validated, and each starts at 0 because the
''' constructor is empty.
''' </summary>
Public NotInheritable Class Tgzaehler
    Implements ISimpleCloneable(Of Tgzaehler)

    Public Property iAnzFS As Short
    Public Property iVarUpd As Short
    Public Property iEinlGes As Short
    Public Property iAufdGes As Short
    Public Property iBldfeld As Short
    Public Property iBldEinlGehr As Short
    Public Property feldupd As Short
    Public Property feldk3t As Short
    Public Property feldFluegelRahmenZeichnungk3t As Short
    Public Property beschlag As Short
    Public Property iBesParam As Short
    Public Property feldueb As Short
    Public Property urfseite As Short
    Public Property glas As Short
    Public Property gseite As Short
    Public Property iGllfeld As Short
    Public Property iGllfelds As Short
    Public Property iGllfeldsteil As Short
    Public Property iGllseite As Short
    Public Property iGllseiteupd As Short
    Public Property iAnlGll As Short
    Public Property sprueb As Short
    Public Property sprfeld As Short
    Public Property sprosse As Short
    Public Property iSprUmr As Short
    Public Property hsprueb As Short
    Public Property hsprfeld As Short
    Public Property Hsprosse As Short
    Public Property sprben As Short
    Public Property vssprueb As Short
    Public Property vssprfeld As Short
    Public Property fuell As Short
    Public Property iModell As Short
    Public Property iBesExFlg As Short
    Public Property iBesExS As Short
    Public Property iBesExF As Short
    Public Property iBesExW As Short
    Public Property iBesExH As Short
    Public Property iBesExA As Short
    Public Property iBesExZ As Short
    Public Property iBesExAZ As Short
    Public Property iBesExG As Short
    Public Property iBesExU As Short
    Public Property iBesExP As Short
    Public Property iBesExGD As Short
    Public Property iBesExLsg As Short
    Public Property iRedFlg As Short
    Public Property iRedGlas As Short
    Public Property iEA As Short
    Public Property iStulpEA As Short
    Public Property iEinlER As Short
    Public Property iFlgER As Short
    Public Property iBezSprGll As Short
    Public Property iVent As Short
    Public Property iPrfCh As Short
    Public Property iFuellObj As Short
    Public Property iFuellFlg As Short
    Public Property iFuellDat As Short
    Public Property iFuellSkz As Short
    Public Property iJpg As Short
    Public Property iVbDaten As Short
    Public Property iVbIdx As Short
    Public Property iVbGehrung As Short
    Public Property iVbZeiger As Short
    Public Property iVbListe As Short
    Public Property iVbZumSet As Short
    Public Property iVstProf As Short
    Public Property iSprTeinl As Short
    Public Property iDVBG As Short
    Public Property iEABG As Short

    Public Sub New()
    End Sub


    ''' <summary>
    ''' Copies each property by name in declaration order. A property added to the class but not to
    ''' this list comes out as 0 in the clone.
    ''' </summary>
    Public Function Clone() As Tgzaehler Implements ISimpleCloneable(Of Tgzaehler).Clone
        Dim result As Tgzaehler = New Tgzaehler

        result.iAnzFS = Me.iAnzFS
        result.iVarUpd = Me.iVarUpd
        result.iEinlGes = Me.iEinlGes
        result.iAufdGes = Me.iAufdGes
        result.iBldfeld = Me.iBldfeld
        result.iBldEinlGehr = Me.iBldEinlGehr
        result.feldupd = Me.feldupd
        result.feldk3t = Me.feldk3t
        result.feldFluegelRahmenZeichnungk3t = Me.feldFluegelRahmenZeichnungk3t
        result.beschlag = Me.beschlag
        result.iBesParam = Me.iBesParam
        result.feldueb = Me.feldueb
        result.urfseite = Me.urfseite
        result.glas = Me.glas
        result.gseite = Me.gseite
        result.iGllfeld = Me.iGllfeld
        result.iGllfelds = Me.iGllfelds
        result.iGllfeldsteil = Me.iGllfeldsteil
        result.iGllseite = Me.iGllseite
        result.iGllseiteupd = Me.iGllseiteupd
        result.iAnlGll = Me.iAnlGll
        result.sprueb = Me.sprueb
        result.sprfeld = Me.sprfeld
        result.sprosse = Me.sprosse
        result.iSprUmr = Me.iSprUmr
        result.hsprueb = Me.hsprueb
        result.hsprfeld = Me.hsprfeld
        ' Hsprosse is the only property here starting with a capital H; it is distinct from
        ' hsprueb and hsprfeld and is copied under its own name.
        result.Hsprosse = Me.Hsprosse
        result.sprben = Me.sprben
        result.vssprueb = Me.vssprueb
        result.vssprfeld = Me.vssprfeld
        result.fuell = Me.fuell
        result.iModell = Me.iModell
        result.iBesExFlg = Me.iBesExFlg
        result.iBesExS = Me.iBesExS
        result.iBesExF = Me.iBesExF
        result.iBesExW = Me.iBesExW
        result.iBesExH = Me.iBesExH
        result.iBesExA = Me.iBesExA
        result.iBesExZ = Me.iBesExZ
        result.iBesExAZ = Me.iBesExAZ
        result.iBesExG = Me.iBesExG
        result.iBesExU = Me.iBesExU
        result.iBesExP = Me.iBesExP
        result.iBesExGD = Me.iBesExGD
        result.iBesExLsg = Me.iBesExLsg
        result.iRedFlg = Me.iRedFlg
        result.iRedGlas = Me.iRedGlas
        result.iEA = Me.iEA
        result.iStulpEA = Me.iStulpEA
        result.iEinlER = Me.iEinlER
        result.iFlgER = Me.iFlgER
        result.iBezSprGll = Me.iBezSprGll
        result.iVent = Me.iVent
        result.iPrfCh = Me.iPrfCh
        result.iFuellObj = Me.iFuellObj
        result.iFuellFlg = Me.iFuellFlg
        result.iFuellDat = Me.iFuellDat
        result.iFuellSkz = Me.iFuellSkz
        result.iJpg = Me.iJpg
        result.iVbDaten = Me.iVbDaten
        result.iVbIdx = Me.iVbIdx
        result.iVbGehrung = Me.iVbGehrung
        result.iVbZeiger = Me.iVbZeiger
        result.iVbListe = Me.iVbListe
        result.iVbZumSet = Me.iVbZumSet
        result.iVstProf = Me.iVstProf
        result.iSprTeinl = Me.iSprTeinl
        result.iDVBG = Me.iDVBG
        ' This is the final property copied; after it the clone matches the source in every
        ' declared value.
        result.iEABG = Me.iEABG

        Return result
    End Function
End Class

End Namespace
