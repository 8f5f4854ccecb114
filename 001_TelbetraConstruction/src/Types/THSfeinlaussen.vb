Namespace Types

    ''' <summary>
    ''' Record for a leaf profile. It holds only scalars and fixed-width text, so the field
    ''' initializers are enough and there is no constructor.
    ''' </summary>
    Public NotInheritable Class THSfeinlaussen

        Implements ISimpleCloneable(Of THSfeinlaussen)

        ''' <summary>
        ''' Every Int16 and Single field starts at zero by default, and no setter in this class
        ''' checks a range, a sign or a relation between fields, so any value of the type is stored
        ''' as given, negative numbers included.
        ''' </summary>
        Private m_iKenn As Global.System.Int16

        ''' <summary>
        ''' The widths are 11 here, 8 and 3 for the next two fields, and 3 for sKantForm. The
        ''' setters rebuild every assigned value at the field's current Length, so these widths
        ''' never change.
        ''' </summary>
        Private m_profnr As Global.Telbetra.Construction.Text.FixedString = New Global.Telbetra.Construction.Text.FixedString(11)

        Private m_skizze As Global.Telbetra.Construction.Text.FixedString = New Global.Telbetra.Construction.Text.FixedString(8)

        Private m_sPrgNr As Global.Telbetra.Construction.Text.FixedString = New Global.Telbetra.Construction.Text.FixedString(3)

        ''' <summary>
        ''' The Single setters also accept NaN and infinities, because they assign without any test;
        ''' a caller that needs finite values must check them before setting.
        ''' </summary>
        Private m_eZuBrHobel As Global.System.Single

        Private m_eKoppl As Global.System.Single

        ''' <summary>
        ''' iAnzGd and iStartGd are stored independently; nothing here requires the start value to
        ''' be smaller than the count or otherwise related to it.
        ''' </summary>
        Private m_iAnzGd As Global.System.Int16

        Private m_iStartGd As Global.System.Int16

        Private m_sKantForm As Global.Telbetra.Construction.Text.FixedString = New Global.Telbetra.Construction.Text.FixedString(3)

        Public Property iKenn As Global.System.Int16
            Get
                Return Me.m_iKenn
            End Get
            Set(ByVal value As Global.System.Int16)
                Me.m_iKenn = value
            End Set
        End Property

        ''' <summary>
        ''' The getter hands out the stored instance, not a copy, so if FixedString can be changed
        ''' in place, a change made through that reference changes this record; assigning through
        ''' the setter instead swaps in a new instance and leaves references taken earlier holding
        ''' the old text.
        ''' </summary>
        Public Property profnr As Global.Telbetra.Construction.Text.FixedString
            Get
                Return Me.m_profnr
            End Get
            Set(ByVal value As Global.Telbetra.Construction.Text.FixedString)
                ' The check comes before the assignment, so a Nothing value leaves the old text in
                ' place and the record unchanged when the exception propagates to the caller.
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If

                ' The width of value is ignored; the result always has m_profnr's width.
                Me.m_profnr = New Global.Telbetra.Construction.Text.FixedString(Me.m_profnr.Length, value)
            End Set
        End Property

        Public Property skizze As Global.Telbetra.Construction.Text.FixedString
            Get
                Return Me.m_skizze
            End Get
            Set(ByVal value As Global.Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If

                ' Reading Me.m_skizze.Length needs the field to be non-null; the initializer
                ' guarantees that on construction and the null check above keeps it so, which
                ' holds the width at 8.
                Me.m_skizze = New Global.Telbetra.Construction.Text.FixedString(Me.m_skizze.Length, value)
            End Set
        End Property

        Public Property sPrgNr As Global.Telbetra.Construction.Text.FixedString
            Get
                Return Me.m_sPrgNr
            End Get
            Set(ByVal value As Global.Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If

                Me.m_sPrgNr = New Global.Telbetra.Construction.Text.FixedString(Me.m_sPrgNr.Length, value)
            End Set
        End Property

        Public Property eZuBrHobel As Global.System.Single
            Get
                Return Me.m_eZuBrHobel
            End Get
            Set(ByVal value As Global.System.Single)
                Me.m_eZuBrHobel = value
            End Set
        End Property

        Public Property eKoppl As Global.System.Single
            Get
                Return Me.m_eKoppl
            End Get
            Set(ByVal value As Global.System.Single)
                Me.m_eKoppl = value
            End Set
        End Property

        Public Property iAnzGd As Global.System.Int16
            Get
                Return Me.m_iAnzGd
            End Get
            Set(ByVal value As Global.System.Int16)
                Me.m_iAnzGd = value
            End Set
        End Property

        Public Property iStartGd As Global.System.Int16
            Get
                Return Me.m_iStartGd
            End Get
            Set(ByVal value As Global.System.Int16)
                Me.m_iStartGd = value
            End Set
        End Property

        Public Property sKantForm As Global.Telbetra.Construction.Text.FixedString
            Get
                Return Me.m_sKantForm
            End Get
            Set(ByVal value As Global.Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If

                ' Same rebuild as the other text setters, so the width stays 3 whatever width the
                ' incoming value has.
                Me.m_sKantForm = New Global.Telbetra.Construction.Text.FixedString(Me.m_sKantForm.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Scalars are copied by value and each FixedString by Clone. The setter then rebuilds the
        ''' text at the copy's declared width, so the two records share no text instance.
        ''' </summary>
        Public Function Clone() As THSfeinlaussen Implements ISimpleCloneable(Of THSfeinlaussen).Clone
            ' Constructing the new record runs its field initializers, so its FixedString fields
            ' already exist when the setters below read their Length.
            Dim retval As New THSfeinlaussen

            retval.iKenn = Me.iKenn
            ' The Clone result is only a source for the setter, which builds yet another
            ' FixedString from it, so the copy's field is never the source's instance.
            retval.profnr = Me.profnr.Clone
            retval.skizze = Me.skizze.Clone
            retval.sPrgNr = Me.sPrgNr.Clone
            ' Singles and Int16s are value types, so plain assignment gives the copy values that
            ' later changes to either record leave untouched.
            retval.eZuBrHobel = Me.eZuBrHobel
            retval.eKoppl = Me.eKoppl
            retval.iAnzGd = Me.iAnzGd
            retval.iStartGd = Me.iStartGd
            retval.sKantForm = Me.sKantForm.Clone

            Return retval
        End Function
    End Class

End Namespace
