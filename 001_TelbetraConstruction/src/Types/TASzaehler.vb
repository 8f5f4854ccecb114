Namespace Types

    ''' <summary>
    ''' Table of 34 Short counters, all 0 on a new instance. Each is a Short, limited to -32768 to
    ''' 32767. No setter checks its value, so negative numbers are accepted, and no counter is
    ''' checked against another.
    ''' </summary>
    Public NotInheritable Class TASzaehler
        Implements ISimpleCloneable(Of TASzaehler)

        ''' <summary>
        ''' Like every setter in this class, this one only stores the value. There are no side
        ''' effects, so the order in which counters are set never matters.
        ''' </summary>
        Private m_iEigen As Short

        ''' <summary>
        ''' Parameterless property over m_iEigen. The empty parentheses add no argument, so callers
        ''' read and write it like a plain field, and every other counter in the class has this same
        ''' getter and setter shape.
        ''' </summary>
        Public Property iEigen() As Short
            Get
                ' The getter returns the backing field unchanged, so a read gives the last value
                ' written, or 0 if none was; nothing is computed or cached.
                Return m_iEigen
            End Get
            Set(value As Short)
                ' The setter receives a value that is already a Short. A caller holding a wider
                ' number, such as the Integer 40000, needs a narrowing conversion at the call
                ' site, and under VB's default integer overflow checking that conversion throws
                ' OverflowException before this line runs. The field itself can never hold a value
                ' outside the Short range.
                m_iEigen = value
            End Set
        End Property

        Private m_iEgBl As Short

        Public Property iEgBl() As Short
            Get
                Return m_iEgBl
            End Get
            Set(value As Short)
                ' A caller counting up with iEgBl += 1 reads, adds and writes in separate steps.
                ' At 32767 the sum 32768 no longer fits a Short, and with VB's default checks
                ' storing it back throws OverflowException instead of wrapping to -32768.
                m_iEgBl = value
            End Set
        End Property

        Private m_iEgIt As Short

        Public Property iEgIt() As Short
            Get
                Return m_iEgIt
            End Get
            Set(value As Short)
                m_iEgIt = value
            End Set
        End Property

        Private m_iAktEgBl As Short

        Public Property iAktEgBl() As Short
            Get
                Return m_iAktEgBl
            End Get
            Set(value As Short)
                m_iAktEgBl = value
            End Set
        End Property

        ''' <summary>
        ''' Each backing field is touched only by its own property. Clone reads and writes through
        ''' the properties as well, so every field is private state of one instance and is never
        ''' shared between instances.
        ''' </summary>
        Private m_iGewicht As Short

        Public Property iGewicht() As Short
            Get
                Return m_iGewicht
            End Get
            Set(value As Short)
                m_iGewicht = value
            End Set
        End Property

        Private m_iVbKomp As Short

        Public Property iVbKomp() As Short
            Get
                Return m_iVbKomp
            End Get
            Set(value As Short)
                m_iVbKomp = value
            End Set
        End Property

        Private m_iZuVbKomp As Short

        Public Property iZuVbKomp() As Short
            Get
                Return m_iZuVbKomp
            End Get
            Set(value As Short)
                m_iZuVbKomp = value
            End Set
        End Property

        Private m_iLieferVar As Short

        Public Property iLieferVar() As Short
            Get
                Return m_iLieferVar
            End Get
            Set(value As Short)
                m_iLieferVar = value
            End Set
        End Property

        Private m_iVb As Short

        Public Property iVb() As Short
            Get
                Return m_iVb
            End Get
            Set(value As Short)
                m_iVb = value
            End Set
        End Property

        Private m_iVbVar As Short

        Public Property iVbVar() As Short
            Get
                Return m_iVbVar
            End Get
            Set(value As Short)
                m_iVbVar = value
            End Set
        End Property

        Private m_iVbDaten As Short

        Public Property iVbDaten() As Short
            Get
                Return m_iVbDaten
            End Get
            Set(value As Short)
                m_iVbDaten = value
            End Set
        End Property

        Private m_iVbProf As Short

        Public Property iVbProf() As Short
            Get
                Return m_iVbProf
            End Get
            Set(value As Short)
                m_iVbProf = value
            End Set
        End Property

        Private m_iVbSet As Short

        Public Property iVbSet() As Short
            Get
                Return m_iVbSet
            End Get
            Set(value As Short)
                m_iVbSet = value
            End Set
        End Property

        Private m_iVbSetVerb As Short

        Public Property iVbSetVerb() As Short
            Get
                Return m_iVbSetVerb
            End Get
            Set(value As Short)
                m_iVbSetVerb = value
            End Set
        End Property

        Private m_iVbSetZus As Short

        Public Property iVbSetZus() As Short
            Get
                Return m_iVbSetZus
            End Get
            Set(value As Short)
                m_iVbSetZus = value
            End Set
        End Property

        Private m_iVbZutrSets As Short

        Public Property iVbZutrSets() As Short
            Get
                Return m_iVbZutrSets
            End Get
            Set(value As Short)
                m_iVbZutrSets = value
            End Set
        End Property

        Private m_iVbSetAus As Short

        Public Property iVbSetAus() As Short
            Get
                Return m_iVbSetAus
            End Get
            Set(value As Short)
                m_iVbSetAus = value
            End Set
        End Property

        Private m_iVbSetZusAus As Short

        Public Property iVbSetZusAus() As Short
            Get
                Return m_iVbSetZusAus
            End Get
            Set(value As Short)
                m_iVbSetZusAus = value
            End Set
        End Property

        Private m_iAusf As Short

        Public Property iAusf() As Short
            Get
                Return m_iAusf
            End Get
            Set(value As Short)
                m_iAusf = value
            End Set
        End Property

        Private m_iAusfVar As Short

        Public Property iAusfVar() As Short
            Get
                Return m_iAusfVar
            End Get
            Set(value As Short)
                m_iAusfVar = value
            End Set
        End Property

        Private m_iPrListe As Short

        Public Property iPrListe() As Short
            Get
                Return m_iPrListe
            End Get
            Set(value As Short)
                m_iPrListe = value
            End Set
        End Property

        Private m_iPrGrp As Short

        Public Property iPrGrp() As Short
            Get
                Return m_iPrGrp
            End Get
            Set(value As Short)
                m_iPrGrp = value
            End Set
        End Property

        Private m_iPrGes As Short

        Public Property iPrGes() As Short
            Get
                Return m_iPrGes
            End Get
            Set(value As Short)
                m_iPrGes = value
            End Set
        End Property

        Private m_iAufdVar As Short

        Public Property iAufdVar() As Short
            Get
                Return m_iAufdVar
            End Get
            Set(value As Short)
                m_iAufdVar = value
            End Set
        End Property

        Private m_iRollProf As Short

        ''' <summary>
        ''' Every counter is separate storage, so setting iRollProf leaves the other 33 unchanged.
        ''' The class offers no reset method, so a caller that wants all zeros must assign each
        ''' counter or create a new instance.
        ''' </summary>
        Public Property iRollProf() As Short
            Get
                Return m_iRollProf
            End Get
            Set(value As Short)
                m_iRollProf = value
            End Set
        End Property

        Private m_iUfListe As Short

        Public Property iUfListe() As Short
            Get
                Return m_iUfListe
            End Get
            Set(value As Short)
                m_iUfListe = value
            End Set
        End Property

        Private m_iUfZeile As Short

        Public Property iUfZeile() As Short
            Get
                Return m_iUfZeile
            End Get
            Set(value As Short)
                m_iUfZeile = value
            End Set
        End Property

        Private m_iBestTab As Short

        Public Property iBestTab() As Short
            Get
                Return m_iBestTab
            End Get
            Set(value As Short)
                m_iBestTab = value
            End Set
        End Property

        Private m_iBestVor As Short

        Public Property iBestVor() As Short
            Get
                Return m_iBestVor
            End Get
            Set(value As Short)
                m_iBestVor = value
            End Set
        End Property

        Private m_iDaemmz As Short

        Public Property iDaemmz() As Short
            Get
                Return m_iDaemmz
            End Get
            Set(value As Short)
                m_iDaemmz = value
            End Set
        End Property

        Private m_iBearbSys As Short

        ''' <summary>
        ''' A 0 on a fresh instance cannot be told apart from an explicit assignment of 0, because
        ''' nothing records whether a counter was ever set.
        ''' </summary>
        Public Property iBearbSys() As Short
            Get
                Return m_iBearbSys
            End Get
            Set(value As Short)
                m_iBearbSys = value
            End Set
        End Property

        Private m_iBearbFil As Short

        Public Property iBearbFil() As Short
            Get
                Return m_iBearbFil
            End Get
            Set(value As Short)
                m_iBearbFil = value
            End Set
        End Property

        Private m_iBearbMak As Short

        Public Property iBearbMak() As Short
            Get
                Return m_iBearbMak
            End Get
            Set(value As Short)
                m_iBearbMak = value
            End Set
        End Property

        Private m_iBearbKen As Short

        Public Property iBearbKen() As Short
            Get
                Return m_iBearbKen
            End Get
            Set(value As Short)
                m_iBearbKen = value
            End Set
        End Property

        ''' <summary>
        ''' Copies all 34 counters one by one, in declaration order. A counter added to the class
        ''' but left out here reads 0 in every copy, with no error to show it was dropped.
        ''' </summary>
        Public Function Clone() As TASzaehler Implements ISimpleCloneable(Of TASzaehler).Clone
            ' A fresh instance, so every counter is 0 until it is assigned below. The result
            ' depends only on this object's current values.
            Dim r As New TASzaehler()
            ' Each line reads a property of Me and writes the property of the same name on r, so
            ' both getter and setter run. Since they only return and store the field, the effect
            ' equals a field copy. For example, a source with iEigen = 5 and iVb = -3 gives a copy
            ' with iEigen 5 and iVb -3, and the other 32 counters equal to the source's.
            r.iEigen = iEigen
            r.iEgBl = iEgBl
            r.iEgIt = iEgIt
            r.iAktEgBl = iAktEgBl
            r.iGewicht = iGewicht
            r.iVbKomp = iVbKomp
            r.iZuVbKomp = iZuVbKomp
            r.iLieferVar = iLieferVar
            ' Both sides of each line must name the same counter. All counters share the type
            ' Short, so a slip such as r.iVb = iVbVar would compile and silently put the wrong
            ' value into the copy.
            r.iVb = iVb
            r.iVbVar = iVbVar
            r.iVbDaten = iVbDaten
            r.iVbProf = iVbProf
            r.iVbSet = iVbSet
            r.iVbSetVerb = iVbSetVerb
            r.iVbSetZus = iVbSetZus
            r.iVbZutrSets = iVbZutrSets
            r.iVbSetAus = iVbSetAus
            r.iVbSetZusAus = iVbSetZusAus
            ' Because the class is NotInheritable, Me is always exactly a TASzaehler, so building
            ' the copy with New TASzaehler() leaves out no state of a derived type.
            r.iAusf = iAusf
            r.iAusfVar = iAusfVar
            r.iPrListe = iPrListe
            r.iPrGrp = iPrGrp
            r.iPrGes = iPrGes
            r.iAufdVar = iAufdVar
            r.iRollProf = iRollProf
            r.iUfListe = iUfListe
            r.iUfZeile = iUfZeile
            ' Reading through the getters means that a getter changed later to transform its
            ' value, for example by clamping it, would change what the copy holds. Today each
            ' getter returns its field as it is.
            r.iBestTab = iBestTab
            r.iBestVor = iBestVor
            r.iDaemmz = iDaemmz
            r.iBearbSys = iBearbSys
            r.iBearbFil = iBearbFil
            r.iBearbMak = iBearbMak
            ' After this last of the 34 assignments, r holds the same counter values as Me. The
            ' class does not override Equals, so r.Equals(Me) compares references and returns
            ' False even when every counter matches.
            r.iBearbKen = iBearbKen
            ' Short is a value type, so changing a counter on either object never affects the
            ' other.
            Return r
        End Function
    End Class

End Namespace
