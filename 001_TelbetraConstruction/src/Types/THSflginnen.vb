Option Compare Binary
Option Strict On
Option Explicit On
Option Infer Off

Namespace Types

    ''' <summary>
    ''' Record for an inner profile. It holds only scalars and fixed-width text, so no constructor
    ''' is needed; the field initializers create the FixedString fields at widths 11, 8, 3 and 3.
    ''' </summary>
    Public NotInheritable Class THSflginnen

        Implements ISimpleCloneable(Of THSflginnen)

        ''' <summary>
        ''' kz is a Char, so a new record holds Chr(0) until it is set, and the setter stores any
        ''' character without checking it.
        ''' </summary>
        Private m_kz As Global.System.Char

        ''' <summary>
        ''' The setters keep these widths, because they rebuild each assigned value at the current
        ''' field's Length.
        ''' </summary>
        Private m_profnr As Global.Telbetra.Construction.Text.FixedString = New Global.Telbetra.Construction.Text.FixedString(11)

        Private m_skizze As Global.Telbetra.Construction.Text.FixedString = New Global.Telbetra.Construction.Text.FixedString(8)

        Private m_sPrgNr As Global.Telbetra.Construction.Text.FixedString = New Global.Telbetra.Construction.Text.FixedString(3)

        ''' <summary>
        ''' The seven Single fields from here through m_eKorrAlu start at 0.0, and their setters
        ''' store any value, including negative numbers, NaN and infinities, with no check and no
        ''' link between them.
        ''' </summary>
        Private m_eZuBrHobel As Global.System.Single

        Private m_eGlas As Global.System.Single

        Private m_eglasf As Global.System.Single

        Private m_eglasl As Global.System.Single

        Private m_eglasd As Global.System.Single

        Private m_emkette As Global.System.Single

        Private m_eKorrAlu As Global.System.Single

        ''' <summary>
        ''' m_vptr, m_iAnzGd and m_iStartGd are Int16 fields that start at 0; none of their setters
        ''' enforces a range or ties one of them to another.
        ''' </summary>
        Private m_vptr As Global.System.Int16

        Private m_iAnzGd As Global.System.Int16

        Private m_iStartGd As Global.System.Int16

        Private m_sKantForm As Global.Telbetra.Construction.Text.FixedString = New Global.Telbetra.Construction.Text.FixedString(3)

        ''' <summary>
        ''' Unlike the other text fields, this is an ordinary String with no fixed width, so its
        ''' length is whatever was last assigned, zero included.
        ''' </summary>
        Private m_sVglTab As Global.System.String = Global.System.String.Empty

        Public Property kz As Global.System.Char
            Get
                Return Me.m_kz
            End Get
            Set(ByVal value As Global.System.Char)
                Me.m_kz = value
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
                ' The check comes before the assignment, so a Nothing value leaves the previous
                ' text in place and the record unchanged when the exception propagates.
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If

                ' The length of value is ignored; the result always has m_profnr's width of 11.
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
                ' holds the width at 8 for the life of the record.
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

                ' The rebuild keeps the width at 3 regardless of the length of value, the same
                ' width sKantForm uses.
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

        Public Property eGlas As Global.System.Single
            Get
                Return Me.m_eGlas
            End Get
            Set(ByVal value As Global.System.Single)
                Me.m_eGlas = value
            End Set
        End Property

        Public Property eglasf As Global.System.Single
            Get
                Return Me.m_eglasf
            End Get
            Set(ByVal value As Global.System.Single)
                Me.m_eglasf = value
            End Set
        End Property

        Public Property eglasl As Global.System.Single
            Get
                Return Me.m_eglasl
            End Get
            Set(ByVal value As Global.System.Single)
                Me.m_eglasl = value
            End Set
        End Property

        Public Property eglasd As Global.System.Single
            Get
                Return Me.m_eglasd
            End Get
            Set(ByVal value As Global.System.Single)
                Me.m_eglasd = value
            End Set
        End Property

        Public Property emkette As Global.System.Single
            Get
                Return Me.m_emkette
            End Get
            Set(ByVal value As Global.System.Single)
                Me.m_emkette = value
            End Set
        End Property

        Public Property eKorrALu As Global.System.Single
            Get
                Return Me.m_eKorrAlu
            End Get
            Set(ByVal value As Global.System.Single)
                Me.m_eKorrAlu = value
            End Set
        End Property

        Public Property vptr As Global.System.Int16
            Get
                Return Me.m_vptr
            End Get
            Set(ByVal value As Global.System.Int16)
                Me.m_vptr = value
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

                ' Same rebuild as the other text setters, so the result always has width 3.
                Me.m_sKantForm = New Global.Telbetra.Construction.Text.FixedString(Me.m_sKantForm.Length, value)
            End Set
        End Property

        Public Property sVglTab As Global.System.String
            Get
                Return Me.m_sVglTab
            End Get
            Set(ByVal value As Global.System.String)
                If value Is Nothing Then
                    ' Nothing is refused, so sVglTab stays non-null; it starts as String.Empty.
                    Throw New Global.System.ArgumentNullException("value")
                End If

                ' Any non-null string is stored as is, the empty string included, with no width or
                ' padding applied.
                Me.m_sVglTab = value
            End Set
        End Property

        ''' <summary>
        ''' Each FixedString is cloned and then rebuilt by its setter at the declared width.
        ''' Singles, Int16s and the Char copy by value, and sVglTab is shared as an immutable
        ''' string.
        ''' </summary>
        Public Function Clone() As THSflginnen Implements ISimpleCloneable(Of THSflginnen).Clone
            ' Constructing the new record first runs its field initializers, so its FixedString
            ' fields exist at their widths before the setters below read their Length.
            Dim retval As New THSflginnen

            retval.kz = Me.kz
            ' Because the copy goes through the setter, its width comes from the new object's own
            ' field declaration, not from the source.
            retval.profnr = Me.profnr.Clone
            ' Each Clone result serves only as the source for the setter, which wraps it in yet
            ' another new FixedString, so the copy's text fields are never the source's instances
            ' and changing one record's text cannot reach the other.
            retval.skizze = Me.skizze.Clone
            retval.sPrgNr = Me.sPrgNr.Clone
            ' Later changes to either record's numeric fields or kz leave the other record's
            ' values untouched.
            retval.eZuBrHobel = Me.eZuBrHobel
            retval.eGlas = Me.eGlas
            retval.eglasf = Me.eglasf
            retval.eglasl = Me.eglasl
            retval.eglasd = Me.eglasd
            retval.emkette = Me.emkette
            retval.eKorrALu = Me.eKorrALu
            retval.vptr = Me.vptr
            retval.iAnzGd = Me.iAnzGd
            retval.iStartGd = Me.iStartGd
            retval.sKantForm = Me.sKantForm.Clone
            ' The setter's null check cannot fail here, because the source's m_sVglTab is never
            ' Nothing.
            retval.sVglTab = Me.sVglTab

            Return retval
        End Function
    End Class

End Namespace
