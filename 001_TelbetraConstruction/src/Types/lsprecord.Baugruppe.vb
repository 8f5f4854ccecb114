' Holds one block of lsprecord data as properties over private backing fields, grouped under the
' file's own section markers. Numbers and characters pass straight through. FixedString values are
' rebuilt at the length the field already has, and fixed-size arrays are copied element by element
' into arrays the record already owns, after a length check. FixedStringCollection values are
' stored by reference, and the FixedStringArray2D properties can only be replaced from inside the
' class. Because the FixedString and array setters read the backing field's Length, those fields
' must hold an instance before any of these setters runs. KantenTyp keeps a list of
' ConstructionElement that is created on first write and exposed only as array copies; KantenTyp1
' and bHasConstructionElement read the same list.
Imports System.Diagnostics.CodeAnalysis
Imports Telbetra.Construction.Text

Namespace Types

    Partial Public NotInheritable Class lsprecord
        Implements ISimpleCloneable(Of lsprecord)
        Implements ITransformable

        ''' <summary>
        ''' Every FixedString property in this file uses the setter shown here. Nothing is refused;
        ''' any other value becomes a new FixedString built with the length of the instance the
        ''' field already holds. The field's length therefore carries over to all later values. The
        ''' length is read from m_sGrdKoerperAttr.Length, so if the field were Nothing the set would
        ''' throw NullReferenceException.
        ''' </summary>
        Public Property sGrdKoerperAttr As FixedString 'Grunds?tzliche K?rperattribute /Attribute auf dem ganzen Profil
            Get
                Return m_sGrdKoerperAttr
            End Get
            Set(value As FixedString)
                ' The null test runs before the field is touched, so a rejected call leaves the
                ' previous value in place.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The field receives a newly made object, never the caller's instance. How a value
                ' longer or shorter than the field's length is fitted is left to the FixedString
                ' constructor.
                m_sGrdKoerperAttr = New FixedString(m_sGrdKoerperAttr.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Plain stored value with no range or sign check, so any Int16 from -32768 to 32767,
        ''' negatives included, is kept exactly as given.
        ''' </summary>
        Public Property iFarbKz As Int16
            Get
                Return m_iFarbKz
            End Get
            Set(value As Int16)
                m_iFarbKz = value
            End Set
        End Property

        ''' <summary>
        ''' Any Char is accepted, including ChrW(0); nothing in this setter restricts it to
        ''' particular letters.
        ''' </summary>
        Public Property sKennWoher As Char
            Get
                Return m_sKennWoher
            End Get
            Set(value As Char)
                m_sKennWoher = value
            End Set
        End Property

        ''' <summary>
        ''' Short is the same type as Int16, so this property behaves exactly like the Int16
        ''' properties around it.
        ''' </summary>
        Public Property iAusfNrGlsDicht As Short
            Get
                Return m_iAusfNrGlsDicht
            End Get
            Set(value As Short)
                m_iAusfNrGlsDicht = value
            End Set
        End Property

        ''' <summary>
        ''' Same fitting rule as sGrdKoerperAttr. If the field was built at length 10, for example,
        ''' each assigned text is handed to the constructor together with length 10, whatever its
        ''' own length.
        ''' </summary>
        Public Property sGlsDichtAusfText As FixedString 'Glsdicht Ausf- Text aus XML
            Get
                Return m_sGlsDichtAusfText
            End Get
            Set(value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sGlsDichtAusfText = New FixedString(m_sGlsDichtAusfText.Length, value)
            End Set
        End Property

        'BGRP
        Public Property iArtBgrp As Int16 'YK99  - USER-ZNR,001,003 Bgrp-Art
            Get
                Return m_iArtBgrp
            End Get
            Set(value As Int16)
                m_iArtBgrp = value
            End Set
        End Property

        ''' <summary>
        ''' Stored independently of iArtBgrp and iBezugBgrp; no setter here checks one of the three
        ''' against another.
        ''' </summary>
        Public Property iLageBgrp As Int16 'YK99  - USER-ZNR,004,004 Bgrp-Lage
            Get
                Return m_iLageBgrp
            End Get
            Set(value As Int16)
                m_iLageBgrp = value
            End Set
        End Property

        Public Property iBezugBgrp As Int16 'YK99  - USER-ZNR,005,005 Bgrp-Bezug
            Get
                Return m_iBezugBgrp
            End Get
            Set(value As Int16)
                m_iBezugBgrp = value
            End Set
        End Property

        ''' <summary>
        ''' Single values are stored unchecked, so NaN, infinities and negative numbers pass through
        ''' unchanged.
        ''' </summary>
        Public Property eEinstBgrp As Single 'YK99  - USER-ZNR,11,18
            Get
                Return m_eEinstBgrp
            End Get
            Set(value As Single)
                m_eEinstBgrp = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as given; no setter in this file compares it with an array length or with any other
        ''' count property.
        ''' </summary>
        Public Property iAnzBgrp As Int16 'YK99  - USER-ZNR,16,19
            Get
                Return m_iAnzBgrp
            End Get
            Set(value As Int16)
                m_iAnzBgrp = value
            End Set
        End Property

        ''' <summary>
        ''' An Int32 kept as given; zero and negative values get no special handling here.
        ''' </summary>
        Public Property lPtrLSPbgrp As Int32 'Beginn Ausf?hrung BGRP
            Get
                Return m_lPtrLSPbgrp
            End Get
            Set(value As Int32)
                m_lPtrLSPbgrp = value
            End Set
        End Property

        Public Property iAusfMawiHand As Int16 'YK99  - USER-ZNR,29,32
            Get
                Return m_iAusfMawiHand
            End Get
            Set(value As Int16)
                m_iAusfMawiHand = value
            End Set
        End Property

        ''' <summary>
        ''' The FixedString rule applies: the field keeps its existing length, and a Nothing value
        ''' throws ArgumentNullException without changing the field.
        ''' </summary>
        Public Property sRabattGrp As FixedString 'YK99  - USER-ZNR,039,042 Rabattgruppe
            Get
                Return m_sRabattGrp
            End Get
            Set(value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sRabattGrp = New FixedString(m_sRabattGrp.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' No range check, so negative values or values above 100 are stored unchanged.
        ''' </summary>
        Public Property eRabatt As Single
            Get
                Return m_eRabatt
            End Get
            Set(value As Single)
                m_eRabatt = value
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at the existing field length like the other FixedString properties. It is
        ''' independent of sRabattGrp, so setting one does not touch the other.
        ''' </summary>
        Public Property sRabattGrpOberfl As FixedString 'Oberfl?chen-Rabattgrp
            Get
                Return m_sRabattGrpOberfl
            End Get
            Set(value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sRabattGrpOberfl = New FixedString(m_sRabattGrpOberfl.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Stored separately from eRabatt; each of the two Single values keeps its own setting.
        ''' </summary>
        Public Property eRabattOberfl As Single
            Get
                Return m_eRabattOberfl
            End Get
            Set(value As Single)
                m_eRabattOberfl = value
            End Set
        End Property
        'Ende BGRP

        'Ur-Typ-Profil
        Public Property iUrTypBgrp As Int16 'YK00  - USER-ZNR,024,027
            Get
                ' A plain Int16 with no validation.
                Return m_iUrTypBgrp
            End Get
            Set(value As Int16)
                m_iUrTypBgrp = value
            End Set
        End Property

        ''' <summary>
        ''' Separate from lPtrLSPbgrp; changing one leaves the other as it was.
        ''' </summary>
        Public Property lPtrLSPbgrpHP As Int32 'Beginn Fenster
            Get
                Return m_lPtrLSPbgrpHP
            End Get
            Set(value As Int32)
                m_lPtrLSPbgrpHP = value
            End Set
        End Property

        ''' <summary>
        ''' Kept separately from tStangen. Setting this value neither resizes nor checks the
        ''' tStangen array, whose length stays the length of its backing field.
        ''' </summary>
        Public Property iAnzStangen As Int16
            Get
                Return m_iAnzStangen
            End Get
            Set(value As Int16)
                m_iAnzStangen = value
            End Set
        End Property

        ' ZExOTH Stangendatensatz der  Lange-Stk-Liste des Profils
        Public Property tStangen As lspStange()
            Get
                ' Returns the record's own array, not a copy. Writing an element through the
                ' getter changes the record directly; only assigning a whole array goes through
                ' the copying setter.
                Return m_tStangen
            End Get
            Set(value As lspStange())
                ' Every fixed-size array property in this file uses this setter. Nothing is
                ' refused, the length must match exactly, and only then are the elements copied
                ' into the existing array.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Worked case: if m_tStangen has 5 elements, a 4- or 6-element array throws
                ' ArgumentOutOfRangeException and nothing is copied; only a 5-element array goes
                ' on to the copy.
                If m_tStangen.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Array.Copy writes into the array the record already holds, so the field's
                ' reference stays the same and the caller's array is not kept. Each element is
                ' copied the way Array.Copy copies it: by value for a structure, as a reference
                ' for a class.
                Array.Copy(value, m_tStangen, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Plain Int16, stored without any check.
        ''' </summary>
        Public Property iSonderFarbe As Int16 'YK03  - USER-ZNR,14,17
            Get
                Return m_iSonderFarbe
            End Get
            Set(value As Int16)
                m_iSonderFarbe = value
            End Set
        End Property

        ''' <summary>
        ''' The array's size is fixed by the backing field. The setter can change the contents but
        ''' never the length.
        ''' </summary>
        Public Property eFalzTiefeK As Single() 'YK04  - USER-ZNR,20,27 Falztiefe Koppelpunkt
            Get
                Return m_eFalzTiefeK
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eFalzTiefeK.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eFalzTiefeK, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Separate from eFalzTiefeK and eFalzTiefe; each has its own fixed length and is validated
        ''' only against that length.
        ''' </summary>
        Public Property eGlasFalzTiefe As Single() 'YK06  - USER-ZNR,30,37
            Get
                Return m_eGlasFalzTiefe
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eGlasFalzTiefe.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eGlasFalzTiefe, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' A single Single with no check. It is not tied to the eGlasFalzTiefe or eFalzTiefeK
        ''' arrays.
        ''' </summary>
        Public Property eFalzHoehe As Single 'YK08  - USER-ZNR,50,57
            Get
                Return m_eFalzHoehe
            End Get
            Set(value As Single)
                m_eFalzHoehe = value
            End Set
        End Property
        'Ende Ur-Typ-Profil

        Public Property iLfdNrBgrp As Int16 'YK99  - USER-ZNR,07,10
            Get
                ' Plain Int16, accepted as given.
                Return m_iLfdNrBgrp
            End Get
            Set(value As Int16)
                m_iLfdNrBgrp = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the FixedString and array properties, this setter stores the caller's collection
        ''' itself. The record and the caller then share one object, and nothing but Nothing is
        ''' checked: neither count nor content.
        ''' </summary>
        Public Property sBeschichter As FixedStringCollection 'YK02  - USER-ZNR,002,012
            Get
                Return m_sBeschichter
            End Get
            Set(value As FixedStringCollection)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sBeschichter = value
            End Set
        End Property

        ''' <summary>
        ''' Stored by reference like sBeschichter, so later changes made through either holder of
        ''' the collection are seen by both.
        ''' </summary>
        Public Property sAusfVariante As FixedStringCollection 'YK10  - USER-ZNR,025,027 Ausf?hrungsvariante
            Get
                Return m_sAusfVariante
            End Get
            Set(value As FixedStringCollection)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sAusfVariante = value
            End Set
        End Property

        ''' <summary>
        ''' Plain Int16 with no range check.
        ''' </summary>
        Public Property iBeschichtungsArt As Int16 '20130114 LspRules V32 YK10  - USER-ZNR,029,031
            Get
                Return m_iBeschichtungsArt
            End Get
            Set(value As Int16)
                m_iBeschichtungsArt = value
            End Set
        End Property

        'Vbkomp
        Public Property iLieferVariante As Int16 'YK10  - USER-ZNR,014,016
            Get
                ' Plain Int16 with no range check.
                Return m_iLieferVariante
            End Get
            Set(value As Int16)
                m_iLieferVariante = value
            End Set
        End Property

        ''' <summary>
        ''' FixedString rule: rebuilt at the current field length, and Nothing is rejected before
        ''' the field changes.
        ''' </summary>
        Public Property sVerbinderKz As FixedString 'YK10  - USER-ZNR,020,024
            Get
                Return m_sVerbinderKz
            End Get
            Set(value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sVerbinderKz = New FixedString(m_sVerbinderKz.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' The length must equal the current m_eTechAbwBeschichtung length. Because the contents
        ''' are copied into the same array, an array obtained earlier from the getter also shows the
        ''' new values.
        ''' </summary>
        Public Property eTechAbwBeschichtung As Single() 'YK11  - USER-ZNR,038,051
            Get
                Return m_eTechAbwBeschichtung
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eTechAbwBeschichtung.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eTechAbwBeschichtung, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Same copy-in-place setter as eTechAbwBeschichtung, checked against this field's own
        ''' length.
        ''' </summary>
        Public Property eTechAbwEloxal As Single() 'YK11  - USER-ZNR,068,081
            Get
                Return m_eTechAbwEloxal
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eTechAbwEloxal.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eTechAbwEloxal, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Same copy-in-place rule; a wrong-length array throws before any element is written.
        ''' </summary>
        Public Property eMechAbwBeschichtung As Single() 'YK12  - USER-ZNR,007,020
            Get
                Return m_eMechAbwBeschichtung
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eMechAbwBeschichtung.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eMechAbwBeschichtung, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Stored as given; nothing here links it to an array or collection size.
        ''' </summary>
        Public Property iAnzVbkomp As Int16 'YK13  - USER-ZNR,040,042 Anzahl vbkomp
            Get
                Return m_iAnzVbkomp
            End Get
            Set(value As Int16)
                m_iAnzVbkomp = value
            End Set
        End Property

        ''' <summary>
        ''' Plain Int32, independent of lPtrLSPvbkompHP.
        ''' </summary>
        Public Property lPtrLSPvbkomp As Int32 'Beginn Ausf?hrung VBKOMP
            Get
                Return m_lPtrLSPvbkomp
            End Get
            Set(value As Int32)
                m_lPtrLSPvbkomp = value
            End Set
        End Property

        ''' <summary>
        ''' Plain Int32, independent of lPtrLSPvbkomp.
        ''' </summary>
        Public Property lPtrLSPvbkompHP As Int32 'Beginn  Fenster
            Get
                Return m_lPtrLSPvbkompHP
            End Get
            Set(value As Int32)
                m_lPtrLSPvbkompHP = value
            End Set
        End Property

        'Verb
        Public Property iWerksKundenVerbund As Int16 'YK26  - USER-ZNR,060,060
            Get
                ' Any Int16 is stored, not just 0 and 1.
                Return m_iWerksKundenVerbund
            End Get
            Set(value As Int16)
                m_iWerksKundenVerbund = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as given, with no link to any array length.
        ''' </summary>
        Public Property iAnzVerb As Int16 '?YK27  - USER-ZNR,61,63
            Get
                Return m_iAnzVerb
            End Get
            Set(value As Int16)
                m_iAnzVerb = value
            End Set
        End Property

        ''' <summary>
        ''' Plain Int32, independent of lPtrLSPverbHP.
        ''' </summary>
        Public Property lPtrLSPverb As Int32 'Beginn Ausf?hrung VERB
            Get
                Return m_lPtrLSPverb
            End Get
            Set(value As Int32)
                m_lPtrLSPverb = value
            End Set
        End Property

        ''' <summary>
        ''' Plain Int32 with no check.
        ''' </summary>
        Public Property lPtrLSPverbHP As Int32 'Beginn Fenster
            Get
                Return m_lPtrLSPverbHP
            End Get
            Set(value As Int32)
                m_lPtrLSPverbHP = value
            End Set
        End Property

        'Fix
        Public Property iBeschichterAusfPaletteEloxal As Int16() 'YK28  - USER-ZNR,035,053
            Get
                ' Int16 elements, copied the same way as the Single arrays. The length check
                ' compares element counts only, not the values inside.
                Return m_iBeschichterAusfPaletteEloxal
            End Get
            Set(value As Int16())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iBeschichterAusfPaletteEloxal.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iBeschichterAusfPaletteEloxal, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Plain Int16 with no range check.
        ''' </summary>
        Public Property iOptiKalk As Int16 'YK28  - USER-ZNR,054,058
            Get
                Return m_iOptiKalk
            End Get
            Set(value As Int16)
                m_iOptiKalk = value
            End Set
        End Property

        ''' <summary>
        ''' Plain Int32 stored as given.
        ''' </summary>
        Public Property lPtrFix As Int32 'Beginn Verbinder Set
            Get
                Return m_lPtrFix
            End Get
            Set(value As Int32)
                m_lPtrFix = value
            End Set
        End Property

        ''' <summary>
        ''' Any Int16 is accepted, not only 0 and 1.
        ''' </summary>
        Public Property iImVerbinderSet As Int16 'YK38  - USER-ZNR,030,030
            Get
                Return m_iImVerbinderSet
            End Get
            Set(value As Int16)
                m_iImVerbinderSet = value
            End Set
        End Property

        ''' <summary>
        ''' Any Int16 is accepted, not only 0 and 1.
        ''' </summary>
        Public Property iWechselEinleger As Int16 'YK39  - USER-ZNR,009,009
            Get
                Return m_iWechselEinleger
            End Get
            Set(value As Int16)
                m_iWechselEinleger = value
            End Set
        End Property

        ''' <summary>
        ''' Single stored unchecked.
        ''' </summary>
        Public Property eBreiteAufdStd As Single 'YK39  - USER-ZNR,20,29
            Get
                Return m_eBreiteAufdStd
            End Get
            Set(value As Single)
                m_eBreiteAufdStd = value
            End Set
        End Property

        ''' <summary>
        ''' Any Int16 is accepted; no check limits it to particular values.
        ''' </summary>
        Public Property iMassGebKopp As Int16 'YK39  - USER-ZNR,39,39 Angabe in BKPSL zum DXF Ausgabe anl. auf Profil mind. kopp?ffn?ffn
            Get
                Return m_iMassGebKopp
            End Get
            Set(value As Int16)
                m_iMassGebKopp = value
            End Set
        End Property
        'Ende FIX

        Public Property sFrei3 As FixedString
            Get
                ' Same FixedString rule: Nothing throws, and anything else is rebuilt at the
                ' field's current length.
                Return m_sFrei3
            End Get
            Set(value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sFrei3 = New FixedString(m_sFrei3.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' A single Single, independent of the eRollmontage array further down; setting one does
        ''' not update the other.
        ''' </summary>
        Public Property rollmontage As Single 'YK25
            Get
                Return m_rollmontage
            End Get
            Set(value As Single)
                m_rollmontage = value
            End Set
        End Property

        ''' <summary>
        ''' Separate from the eRahmnippel array; the two are never synchronised in this file.
        ''' </summary>
        Public Property rahmnippel As Single
            Get
                Return m_rahmnippel
            End Get
            Set(value As Single)
                m_rahmnippel = value
            End Set
        End Property

        ''' <summary>
        ''' Single stored as given, with no check.
        ''' </summary>
        Public Property schnittwinkel As Single
            Get
                Return m_schnittwinkel
            End Get
            Set(value As Single)
                m_schnittwinkel = value
            End Set
        End Property

        ''' <summary>
        ''' Separate from the eRollichterahm array; changing one does not change the other.
        ''' </summary>
        Public Property rollichterahm As Single
            Get
                Return m_rollichterahm
            End Get
            Set(value As Single)
                m_rollichterahm = value
            End Set
        End Property

        ''' <summary>
        ''' Separate from the eGurthoehe array; the two are kept independently.
        ''' </summary>
        Public Property gurthoehe As Single
            Get
                Return m_gurthoehe
            End Get
            Set(value As Single)
                m_gurthoehe = value
            End Set
        End Property

        ''' <summary>
        ''' Single stored as given, with no check.
        ''' </summary>
        Public Property flatterabmass As Single
            Get
                Return m_flatterabmass
            End Get
            Set(value As Single)
                m_flatterabmass = value
            End Set
        End Property

        ''' <summary>
        ''' A scalar stored unchecked, like nuttiefealu, nutbreite and nutbreitealuteil below.
        ''' </summary>
        Public Property nuttiefe As Single 'YK15 - USER-ZNR,10,11
            Get
                Return m_nuttiefe
            End Get
            Set(value As Single)
                m_nuttiefe = value
            End Set
        End Property

        Public Property nuttiefealu As Single
            Get
                Return m_nuttiefealu
            End Get
            Set(value As Single)
                m_nuttiefealu = value
            End Set
        End Property

        Public Property nutbreite As Single
            Get
                Return m_nutbreite
            End Get
            Set(value As Single)
                m_nutbreite = value
            End Set
        End Property

        Public Property nutbreitealuteil As Single
            Get
                Return m_nutbreitealuteil
            End Get
            Set(value As Single)
                m_nutbreitealuteil = value
            End Set
        End Property

        ''' <summary>
        ''' A different array from eFalzTiefeK. Each keeps its own length, and a value sized for one
        ''' can be rejected by the other.
        ''' </summary>
        Public Property eFalzTiefe As Single() 'YK04  - USER-ZNR,010,019 Falztiefe
            Get
                Return m_eFalzTiefe
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eFalzTiefe.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eFalzTiefe, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Stored by reference; the caller's collection becomes the record's.
        ''' </summary>
        Public Property sFalzTiefeWechsel As FixedStringCollection 'YK04  - USER-ZNR,028,028
            Get
                Return m_sFalzTiefeWechsel
            End Get
            Set(value As FixedStringCollection)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sFalzTiefeWechsel = value
            End Set
        End Property

        ''' <summary>
        ''' Elements are Int16, so any value is stored, not only 0 and 1. The usual length check and
        ''' in-place copy apply.
        ''' </summary>
        Public Property bRollDatenDa As Int16() 'YK25  - USER-ZNR,013,013
            Get
                Return m_bRollDatenDa
            End Get
            Set(value As Int16())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_bRollDatenDa.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_bRollDatenDa, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Copy-in-place setter. The array length stays that of m_eRollmontage, and the scalar
        ''' rollmontage is not touched.
        ''' </summary>
        Public Property eRollmontage As Single() 'YK25  - USER-ZNR,015,022 Abstand Rollenmitte - Rahmen
            Get
                Return m_eRollmontage
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eRollmontage.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eRollmontage, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Copy-in-place setter checked against m_eRahmnippel's length.
        ''' </summary>
        Public Property eRahmnippel As Single() 'YK25  - USER-ZNR,09,14
            Get
                Return m_eRahmnippel
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eRahmnippel.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eRahmnippel, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Copy-in-place setter checked against m_eRollichterahm's length.
        ''' </summary>
        Public Property eRollichterahm As Single() 'YK25  - USER-ZNR,25,29
            Get
                Return m_eRollichterahm
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eRollichterahm.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eRollichterahm, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Copy-in-place setter checked against m_eGurthoehe's length.
        ''' </summary>
        Public Property eGurthoehe As Single() 'YK25  - USER-ZNR,30,34
            Get
                Return m_eGurthoehe
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eGurthoehe.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eGurthoehe, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Plain Int32, separate from the lPtrLSProllfuehr array below.
        ''' </summary>
        Public Property lPtrLSProll As Int32 'Beginn Ausf?hrung ROLL
            Get
                Return m_lPtrLSProll
            End Get
            Set(value As Int32)
                m_lPtrLSProll = value
            End Set
        End Property

        ''' <summary>
        ''' Copy-in-place setter. It is independent of eAbstUnten, so the two arrays can differ in
        ''' length.
        ''' </summary>
        Public Property eAbstOben As Single() 'YK25  - USER-ZNR,35,39 Abstand Rollenmitte - Oben
            Get
                Return m_eAbstOben
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eAbstOben.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eAbstOben, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Copy-in-place setter checked against m_eAbstUnten's length only.
        ''' </summary>
        Public Property eAbstUnten As Single() 'YK25  - USER-ZNR,40,44 Abstand Rollenmitte - Unten
            Get
                Return m_eAbstUnten
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eAbstUnten.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eAbstUnten, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' An Int32 array handled like the Single arrays: same length required, then an
        ''' element-wise copy into the existing array.
        ''' </summary>
        Public Property lPtrLSProllfuehr As Int32() 'Beginn Ausf?hrung ROLLFUEHR
            Get
                Return m_lPtrLSProllfuehr
            End Get
            Set(value As Int32())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_lPtrLSProllfuehr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_lPtrLSProllfuehr, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' FixedString rule applies, as for sFrei3 and sFrei5.
        ''' </summary>
        Public Property sFrei4 As FixedString
            Get
                Return m_sFrei4
            End Get
            Set(value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sFrei4 = New FixedString(m_sFrei4.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Plain Int32 stored as given.
        ''' </summary>
        Public Property lPtrONT As Int32 'Beginn Ausf?hrung ONT
            Get
                Return m_lPtrONT
            End Get
            Set(value As Int32)
                m_lPtrONT = value
            End Set
        End Property

        ''' <summary>
        ''' Single stored unchecked.
        ''' </summary>
        Public Property ePlusMass As Single
            Get
                Return m_ePlusMass
            End Get
            Set(value As Single)
                m_ePlusMass = value
            End Set
        End Property

        ''' <summary>
        ''' Stored by reference; later edits through the caller's reference show up in the record.
        ''' </summary>
        Public Property prgrnr As FixedStringCollection
            Get
                Return m_prgrnr
            End Get
            Set(value As FixedStringCollection)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_prgrnr = value
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at the field's existing length; Nothing throws ArgumentNullException.
        ''' </summary>
        Public Property prgtyp As FixedString
            Get
                Return m_prgtyp
            End Get
            Set(value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_prgtyp = New FixedString(m_prgtyp.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at the field's existing length; Nothing throws ArgumentNullException.
        ''' </summary>
        Public Property weiterb As FixedString
            Get
                Return m_weiterb
            End Get
            Set(value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_weiterb = New FixedString(m_weiterb.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' The setter is Private, so outside code cannot replace this object. Changes from outside
        ''' go through the instance the getter returns, which the record keeps sharing.
        ''' </summary>
        Public Property sZusVerb As FixedStringArray2D 'PRGTYP und WEITERB zur Umwandlung
            Get
                Return m_sZusVerb
            End Get
            Private Set(value As FixedStringArray2D)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sZusVerb = value
            End Set
        End Property

        ''' <summary>
        ''' Private setter, like sZusVerb. Outside code can only work on the returned instance.
        ''' </summary>
        Public Property sZusAfalz As FixedStringArray2D 'Kopfzeilen hier
            Get
                Return m_sZusAfalz
            End Get
            Private Set(value As FixedStringArray2D)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sZusAfalz = value
            End Set
        End Property

        ''' <summary>
        ''' The two-dimensional arrays use the same null and length checks as the one-dimensional
        ''' ones, but Length counts all elements, which changes what the check proves.
        ''' </summary>
        Public Property eZusszl As Single(,)
            Get
                Return m_eZusszl
            End Get
            Set(value As Single(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The check compares counts, not shapes. With a 3-by-4 field, a 4-by-3 or a 2-by-6
                ' array also passes, because each holds 12 elements.
                If m_eZusszl.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Array.Copy walks both arrays in row-major order, so elements are placed by
                ' position in that order. From a 4-by-3 value, value(1,0) is the fourth element
                ' and lands in m_eZusszl(0,3); passing the field's own shape keeps every element
                ' at the same indices.
                Array.Copy(value, m_eZusszl, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Same count-only check and row-major copy as eZusszl, measured against m_eZusszl's
        ''' sibling field m_eZusfszl.
        ''' </summary>
        Public Property eZusfszl As Single(,)
            Get
                Return m_eZusfszl
            End Get
            Set(value As Single(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eZusfszl.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eZusfszl, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Private setter; outside callers work through the returned object.
        ''' </summary>
        Public Property sZusSkznr As FixedStringArray2D
            Get
                Return m_sZusSkznr
            End Get
            Private Set(value As FixedStringArray2D)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sZusSkznr = value
            End Set
        End Property

        ''' <summary>
        ''' Private setter; outside callers work through the returned object.
        ''' </summary>
        Public Property sZusPrgnr As FixedStringArray2D
            Get
                Return m_sZusPrgnr
            End Get
            Private Set(value As FixedStringArray2D)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sZusPrgnr = value
            End Set
        End Property

        ''' <summary>
        ''' Any Char is stored unchanged.
        ''' </summary>
        Public Property sGedrehtAusw As Char
            Get
                Return m_sGedrehtAusw
            End Get
            Set(value As Char)
                m_sGedrehtAusw = value
            End Set
        End Property

        ''' <summary>
        ''' Single stored unchecked; negative values are kept.
        ''' </summary>
        Public Property eBohrTiefe As Single 'BA Misch (Kampo BAM)
            Get
                Return m_eBohrTiefe
            End Get
            Set(value As Single)
                m_eBohrTiefe = value
            End Set
        End Property

        ''' <summary>
        ''' Any Char is accepted; nothing restricts it to the letters named in the existing comment.
        ''' </summary>
        Public Property sMkKoppNr As Char 'Markante Koppelnr.: Bez. link AF-Link,AF-rechts
            Get
                Return m_sMkKoppNr
            End Get
            Set(value As Char)
                m_sMkKoppNr = value
            End Set
        End Property

        ''' <summary>
        ''' Any Char is accepted as given.
        ''' </summary>
        Public Property sGriffsitz As Char 'Bez. link,rechts
            Get
                Return m_sGriffsitz
            End Get
            Set(value As Char)
                m_sGriffsitz = value
            End Set
        End Property

        ''' <summary>
        ''' Plain Int32 stored as given.
        ''' </summary>
        Public Property lPtrLspEinlZuBld As Int32 'Zugeh. Rahmenfigur
            Get
                Return m_lPtrLspEinlZuBld
            End Get
            Set(value As Int32)
                m_lPtrLspEinlZuBld = value
            End Set
        End Property

        ''' <summary>
        ''' Any Char is accepted as given.
        ''' </summary>
        Public Property sLageGlasleiste As Char 'Aufl.Rollstore(p+t Zulass)
            Get
                Return m_sLageGlasleiste
            End Get
            Set(value As Char)
                m_sLageGlasleiste = value
            End Set
        End Property

        ''' <summary>
        ''' Single stored as given, with no check.
        ''' </summary>
        Public Property eBeschlagsfalzmass As Single 'FZ_A wann gesetzt ,vbkomp-satz
            Get
                Return m_eBeschlagsfalzmass
            End Get
            Set(value As Single)
                m_eBeschlagsfalzmass = value
            End Set
        End Property

        ''' <summary>
        ''' Single stored as given, with no check.
        ''' </summary>
        Public Property eGesamtAnsichtAufdopplung As Single '+ 2 Profil Fluegelueberdeckung
            Get
                Return m_eGesamtAnsichtAufdopplung
            End Get
            Set(value As Single)
                m_eGesamtAnsichtAufdopplung = value
            End Set
        End Property

        ''' <summary>
        ''' Plain Int16 with no range check.
        ''' </summary>
        Public Property iPosindCnc As Int16 'Kennzeichnung speziell im Winword unterzub. Positionen
            Get
                Return m_iPosindCnc
            End Get
            Set(value As Int16)
                m_iPosindCnc = value
            End Set
        End Property

        ''' <summary>
        ''' Int32 array with the standard setter: an exact length match is required, then an
        ''' element-wise copy into the existing array.
        ''' </summary>
        Public Property lPtrLSPnutfalz As Int32() '???? Beginn Ausf?hrung NUT
            Get
                Return m_lPtrLSPnutfalz
            End Get
            Set(value As Int32())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_lPtrLSPnutfalz.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_lPtrLSPnutfalz, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Single stored unchecked.
        ''' </summary>
        Public Property eEinstandBeschlag As Single 'auf Beschlagsteilen, Verbinderset  Klkelind.,Matbelege
            Get
                Return m_eEinstandBeschlag
            End Get
            Set(value As Single)
                m_eEinstandBeschlag = value
            End Set
        End Property

        ''' <summary>
        ''' Single stored unchecked; zero and negative widths are kept.
        ''' </summary>
        Public Property eProfilAnsichtsbreite As Single
            Get
                Return m_eProfilAnsichtsbreite
            End Get
            Set(value As Single)
                m_eProfilAnsichtsbreite = value
            End Set
        End Property

        ''' <summary>
        ''' Any Char is accepted as given.
        ''' </summary>
        Public Property sAuflageSeite As Char
            Get
                Return m_sAuflageSeite
            End Get
            Set(value As Char)
                m_sAuflageSeite = value
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at the existing field length, so any text is fitted to that length by the
        ''' FixedString constructor.
        ''' </summary>
        Public Property sKoppsys As FixedString 'aus arbta !MK-NR-2 auch haengung(S,K,..)
            Get
                Return m_sKoppsys
            End Get
            Set(value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sKoppsys = New FixedString(m_sKoppsys.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Plain Int16 with no check.
        ''' </summary>
        Public Property iInnerhalbVerm As Int16
            Get
                Return m_iInnerhalbVerm
            End Get
            Set(value As Int16)
                m_iInnerhalbVerm = value
            End Set
        End Property

        ''' <summary>
        ''' FixedString rule: Nothing throws, and anything else is rebuilt at the field's length.
        ''' </summary>
        Public Property sFrei5 As FixedString
            Get
                Return m_sFrei5
            End Get
            Set(value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sFrei5 = New FixedString(m_sFrei5.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Copy-in-place setter checked against m_ePrsKalEpr's length. It is independent of
        ''' ePrsKalVerschn.
        ''' </summary>
        Public Property ePrsKalEpr As Single() 'Anteilige Pauschale Kalkulat.
            Get
                Return m_ePrsKalEpr
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_ePrsKalEpr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_ePrsKalEpr, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Copy-in-place setter checked against m_ePrsKalVerschn's length.
        ''' </summary>
        Public Property ePrsKalVerschn As Single() 'Verschnitt (Verloreme)Kalkulat.
            Get
                Return m_ePrsKalVerschn
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_ePrsKalVerschn.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_ePrsKalVerschn, value.Length)
            End Set
        End Property

        'KlK Beginn
        Public Property sPrsKantelNr As FixedStringCollection
            Get
                ' The caller's collection is stored as is; the record and the caller share it.
                Return m_sPrsKantelNr
            End Get
            Set(value As FixedStringCollection)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sPrsKantelNr = value
            End Set
        End Property

        Public Property sPrsHolzausf As FixedStringCollection
            Get
                ' The caller's collection is stored as is; the record and the caller share it.
                Return m_sPrsHolzausf
            End Get
            Set(value As FixedStringCollection)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sPrsHolzausf = value
            End Set
        End Property
        'KlK Ende

        Public ReadOnly Property Version As Int32 Implements ITransformable.Version
            Get
                ' A constant, so every instance reports version 1 whatever its contents.
                Return 1
            End Get
        End Property

        ''' <summary>
        ''' The attribute only silences code-analysis rule CA1006 for the property below; it has no
        ''' effect at run time.
        ''' </summary>
        <SuppressMessage("Microsoft.Design", "CA1006:DoNotNestGenericTypesInMemberSignatures")>
        Public Property KantenTyp As ConstructionElement()
            Get
                ' Reading does not create the list. When no list exists, an empty array is
                ' returned and bHasConstructionElement stays False.
                If (m_KantenTyp Is Nothing) Then
                    ' A new empty array is built on each call, so callers never receive a shared
                    ' instance.
                    Return New ConstructionElement() {}
                End If
                ' ToArray copies the list into a fresh array. Resizing the returned array or
                ' replacing its entries leaves the stored list unchanged.
                Return m_KantenTyp.ToArray()
            End Get
            Set(value As ConstructionElement())
                ' The list is created only here, on the first write. This is what turns
                ' bHasConstructionElement True.
                If (m_KantenTyp Is Nothing) Then
                    m_KantenTyp = New List(Of ConstructionElement)()
                End If
                ' Clearing before AddRange makes each assignment a replacement rather than an
                ' append: assigning {a, b} and then {c} leaves just c.
                m_KantenTyp.Clear()
                ' AddRange copies the array's items into the list, so replacing entries of the
                ' caller's array later does not reach it. A Nothing value makes AddRange throw
                ' ArgumentNullException only after the list was created and cleared, leaving an
                ' empty list behind.
                m_KantenTyp.AddRange(value)
            End Set
        End Property

        Public ReadOnly Property KantenTyp1 As ConstructionElement
            Get
                ' Returns the first stored element, or Nothing both when no list exists and when
                ' the list is empty. For example, after KantenTyp = {} it gives Nothing.
                Return If(m_KantenTyp IsNot Nothing AndAlso m_KantenTyp.Count > 0, m_KantenTyp(0), Nothing)
            End Get
        End Property

        ''' <summary>
        ''' Not the same test as KantenTyp1 IsNot Nothing: after KantenTyp is set to an empty array,
        ''' this returns True while KantenTyp1 is Nothing.
        ''' </summary>
        Public ReadOnly Property bHasConstructionElement As Boolean
            Get
                ' True whenever the list object exists, even when it holds no elements. Any write
                ' of KantenTyp creates the list, so this turns True after a write and never goes
                ' back to False within this class.
                Return If(m_KantenTyp Is Nothing, False, True)
            End Get
        End Property

        ' LSP-Attributstäbe ONt-Übersetzung:
        ' VORSICHT bei Abweichungen!
        '
        ' profilattribute(0)-(5)              Unnötig!
        Public Property iIdxHolzArt As Int16
            Get
                ' Stored as given with no range check; nothing in this file ties it to a table
                ' size or valid index range.
                Return m_iIdxHolzArt
            End Get
            Set(value As Int16)
                m_iIdxHolzArt = value
            End Set
        End Property

    End Class

End Namespace
