' Holds one record and provides a deep Clone. The record is a character, two fixed-length strings,
' a flag, six fixed-size numeric arrays, several short integers and a second character, two
' Strings and a two-element String array. Each array is created once with a fixed bound and kept
' for the object's life. The constructor passes each array to Utility.Initialize, the array
' setters copy into it after checking the length, and Clone copies into the new instance's own
' arrays. The FixedString setters rebuild the value at widths 11 and 30, and the plain String
' setters reject Nothing.
Option Compare Binary
Option Explicit On
Option Strict On
Option Infer Off

Namespace Types

    Public NotInheritable Class THSflgsystem
        Implements ISimpleCloneable(Of THSflgsystem)

        Private m_kz As Global.System.Char

        ''' <summary>
        ''' Width 11; the setter reads this length back, so the width never changes.
        ''' </summary>
        Private m_bez As Global.Telbetra.Construction.Text.FixedString = New Global.Telbetra.Construction.Text.FixedString(11)

        ''' <summary>
        ''' Width 30, kept by the sLangbez setter in the same way.
        ''' </summary>
        Private m_sLangbez As Global.Telbetra.Construction.Text.FixedString = New Global.Telbetra.Construction.Text.FixedString(30)

        Private m_bSystemGedreht As Global.System.Boolean

        ''' <summary>
        ''' Bound 4 gives five elements. breite, bptr and eckptr are declared with the same bound,
        ''' so all four arrays share the indexes 0 to 4.
        ''' </summary>
        Private m_qptr(4) As Global.System.Int16

        Private m_breite(4) As Global.System.Single

        Private m_bptr(4) As Global.System.Int16

        Private m_eckptr(4) As Global.System.Int16

        ''' <summary>
        ''' Bound 2 gives three elements, the same count as breitestlp below.
        ''' </summary>
        Private m_qstlp(2) As Global.System.Int16

        Private m_breitestlp(2) As Global.System.Single

        Private m_stlpptr As Global.System.Int16

        Private m_sysalu As Global.System.Int16

        Private m_eptr As Global.System.Int16

        Private m_anz As Global.System.Int16

        Private m_iSeriePtr As Global.System.Int16

        Private m_iAnzSerie As Global.System.Int16

        Private m_rschiene As Global.System.Char

        ''' <summary>
        ''' Starts as String.Empty, and the setter refuses Nothing, so reading the property never
        ''' returns Nothing.
        ''' </summary>
        Private m_sAluSys As Global.System.String = Global.System.String.Empty

        ''' <summary>
        ''' Same start value and setter rule as sAluSys.
        ''' </summary>
        Private m_sStulpLeiste As Global.System.String = Global.System.String.Empty

        ''' <summary>
        ''' Bound 1 gives two strings. Unlike the numeric arrays, its elements start as Nothing
        ''' until the constructor supplies String.Empty as the start value.
        ''' </summary>
        Private m_sDruckText(1) As Global.System.String

        Public Sub New()
            ' Each array goes to Utility.Initialize. The Int16 and Single arrays get 0, which they
            ' already hold from the runtime. Only sDruckText receives a start value that differs
            ' from its default.
            Global.Telbetra.Construction.Utility.Initialize(Of Global.System.Int16)(Me.qptr, 0)
            Global.Telbetra.Construction.Utility.Initialize(Of Global.System.Single)(Me.breite, 0)
            Global.Telbetra.Construction.Utility.Initialize(Of Global.System.Int16)(Me.bptr, 0)
            Global.Telbetra.Construction.Utility.Initialize(Of Global.System.Int16)(Me.eckptr, 0)
            Global.Telbetra.Construction.Utility.Initialize(Of Global.System.Int16)(Me.qstlp, 0)
            Global.Telbetra.Construction.Utility.Initialize(Of Global.System.Single)(Me.breitestlp, 0)
            Global.Telbetra.Construction.Utility.Initialize(Of Global.System.String)(Me.sDruckText, Global.System.String.Empty)
        End Sub

        Public Property kz As Global.System.Char
            Get
                Return Me.m_kz
            End Get
            Set(ByVal value As Global.System.Char)
                Me.m_kz = value
            End Set
        End Property

        Public Property bez As Global.Telbetra.Construction.Text.FixedString
            Get
                Return Me.m_bez
            End Get
            Set(ByVal value As Global.Telbetra.Construction.Text.FixedString)
                ' Nothing is rejected before the field changes, so the old value stays on failure.
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If

                ' The new FixedString is built at the current width of 11 rather than keeping
                ' value, so the field width stays fixed.
                Me.m_bez = New Global.Telbetra.Construction.Text.FixedString(Me.m_bez.Length, value)
            End Set
        End Property

        Public Property sLangbez As Global.Telbetra.Construction.Text.FixedString
            Get
                Return Me.m_sLangbez
            End Get
            Set(ByVal value As Global.Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If

                ' Same rule, so the field stays 30 wide.
                Me.m_sLangbez = New Global.Telbetra.Construction.Text.FixedString(Me.m_sLangbez.Length, value)
            End Set
        End Property

        Public Property bSystemGedreht As Global.System.Boolean
            Get
                Return Me.m_bSystemGedreht
            End Get
            Set(ByVal value As Global.System.Boolean)
                Me.m_bSystemGedreht = value
            End Set
        End Property

        Public Property qptr As Global.System.Int16()
            Get
                Return Me.m_qptr
            End Get
            Set(ByVal value As Global.System.Int16())
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If
                ' Exactly five elements are required. A five-element array is copied in, while a
                ' four- or six-element array throws ArgumentOutOfRangeException and leaves the
                ' field as it was.
                If Me.m_qptr.Length <> value.Length Then
                    Throw New Global.System.ArgumentOutOfRangeException("value")
                End If

                ' Copies into the existing array instead of storing value, so later edits to the
                ' caller's array do not reach this record. The getter returns the field array
                ' itself, so elements written through it change the record directly.
                Global.System.Array.Copy(value, Me.m_qptr, value.Length)
            End Set
        End Property

        Public Property breite As Global.System.Single()
            Get
                Return Me.m_breite
            End Get
            Set(ByVal value As Global.System.Single())
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If
                ' Same five-element rule as qptr.
                If Me.m_breite.Length <> value.Length Then
                    Throw New Global.System.ArgumentOutOfRangeException("value")
                End If

                Global.System.Array.Copy(value, Me.m_breite, value.Length)
            End Set
        End Property

        Public Property bptr As Global.System.Int16()
            Get
                Return Me.m_bptr
            End Get
            Set(ByVal value As Global.System.Int16())
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If
                ' Same five-element rule as qptr.
                If Me.m_bptr.Length <> value.Length Then
                    Throw New Global.System.ArgumentOutOfRangeException("value")
                End If

                Global.System.Array.Copy(value, Me.m_bptr, value.Length)
            End Set
        End Property

        Public Property eckptr As Global.System.Int16()
            Get
                Return Me.m_eckptr
            End Get
            Set(ByVal value As Global.System.Int16())
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If
                ' Same five-element rule as qptr.
                If Me.m_eckptr.Length <> value.Length Then
                    Throw New Global.System.ArgumentOutOfRangeException("value")
                End If

                Global.System.Array.Copy(value, Me.m_eckptr, value.Length)
            End Set
        End Property

        Public Property qstlp As Global.System.Int16()
            Get
                Return Me.m_qstlp
            End Get
            Set(ByVal value As Global.System.Int16())
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If
                ' qstlp takes exactly three elements, and 2 or 4 throw.
                If Me.m_qstlp.Length <> value.Length Then
                    Throw New Global.System.ArgumentOutOfRangeException("value")
                End If

                Global.System.Array.Copy(value, Me.m_qstlp, value.Length)
            End Set
        End Property

        Public Property breitestlp As Global.System.Single()
            Get
                Return Me.m_breitestlp
            End Get
            Set(ByVal value As Global.System.Single())
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If
                ' Same three-element rule as qstlp.
                If Me.m_breitestlp.Length <> value.Length Then
                    Throw New Global.System.ArgumentOutOfRangeException("value")
                End If

                Global.System.Array.Copy(value, Me.m_breitestlp, value.Length)
            End Set
        End Property

        Public Property stlpptr As Global.System.Int16
            Get
                Return Me.m_stlpptr
            End Get
            Set(ByVal value As Global.System.Int16)
                Me.m_stlpptr = value
            End Set
        End Property

        Public Property sysalu As Global.System.Int16
            Get
                Return Me.m_sysalu
            End Get
            Set(ByVal value As Global.System.Int16)
                Me.m_sysalu = value
            End Set
        End Property

        Public Property eptr As Global.System.Int16
            Get
                Return Me.m_eptr
            End Get
            Set(ByVal value As Global.System.Int16)
                Me.m_eptr = value
            End Set
        End Property

        Public Property anz As Global.System.Int16
            Get
                Return Me.m_anz
            End Get
            Set(ByVal value As Global.System.Int16)
                Me.m_anz = value
            End Set
        End Property

        Public Property iSeriePtr As Global.System.Int16
            Get
                Return Me.m_iSeriePtr
            End Get
            Set(ByVal value As Global.System.Int16)
                Me.m_iSeriePtr = value
            End Set
        End Property

        Public Property iAnzSerie As Global.System.Int16
            Get
                Return Me.m_iAnzSerie
            End Get
            Set(ByVal value As Global.System.Int16)
                Me.m_iAnzSerie = value
            End Set
        End Property

        Public Property rschiene As Global.System.Char
            Get
                Return Me.m_rschiene
            End Get
            Set(ByVal value As Global.System.Char)
                Me.m_rschiene = value
            End Set
        End Property

        Public Property sAluSys As Global.System.String
            Get
                Return Me.m_sAluSys
            End Get
            Set(ByVal value As Global.System.String)
                ' Only Nothing is refused; an empty string is accepted and stored.
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If

                Me.m_sAluSys = value
            End Set
        End Property

        Public Property sStulpLeiste As Global.System.String
            Get
                Return Me.m_sStulpLeiste
            End Get
            Set(ByVal value As Global.System.String)
                ' Same rule as sAluSys.
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If

                Me.m_sStulpLeiste = value
            End Set
        End Property

        Public Property sDruckText As Global.System.String()
            Get
                Return Me.m_sDruckText
            End Get
            Set(ByVal value As Global.System.String())
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If
                ' Exactly two strings are required. Elements that are Nothing pass, because only
                ' the array is checked.
                If Me.m_sDruckText.Length <> value.Length Then
                    Throw New Global.System.ArgumentOutOfRangeException("value")
                End If

                Global.System.Array.Copy(value, Me.m_sDruckText, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Copies every field into a fresh instance. Each FixedString is cloned and then rebuilt by
        ''' its setter at the target's width. The six numeric arrays are copied element by element
        ''' into the new instance's own arrays, which have the same lengths because both instances
        ''' come from the same declarations.
        ''' </summary>
        Public Function Clone() As THSflgsystem Implements ISimpleCloneable(Of THSflgsystem).Clone
            Dim retval As New THSflgsystem

            retval.kz = Me.kz
            retval.bez = Me.bez.Clone
            retval.sLangbez = Me.sLangbez.Clone
            retval.bSystemGedreht = Me.bSystemGedreht
            ' Array.Copy uses the source length, which equals the target's: five for the first
            ' four arrays and three for qstlp and breitestlp.
            Global.System.Array.Copy(Me.qptr, retval.qptr, Me.qptr.Length)
            Global.System.Array.Copy(Me.breite, retval.breite, Me.breite.Length)
            Global.System.Array.Copy(Me.bptr, retval.bptr, Me.bptr.Length)
            Global.System.Array.Copy(Me.eckptr, retval.eckptr, Me.eckptr.Length)
            Global.System.Array.Copy(Me.qstlp, retval.qstlp, Me.qstlp.Length)
            Global.System.Array.Copy(Me.breitestlp, retval.breitestlp, Me.breitestlp.Length)
            retval.stlpptr = Me.stlpptr
            retval.sysalu = Me.sysalu
            retval.eptr = Me.eptr
            retval.anz = Me.anz
            retval.iSeriePtr = Me.iSeriePtr
            retval.iAnzSerie = Me.iAnzSerie
            retval.rschiene = Me.rschiene
            ' The two Strings are assigned as the same references. .NET strings are immutable, so
            ' a later set on either record replaces that record's reference and leaves the other
            ' as it was.
            retval.sAluSys = Me.sAluSys
            retval.sStulpLeiste = Me.sStulpLeiste
            ' sDruckText goes to Utility.Clone with both arrays instead of the Array.Copy used for
            ' the numeric arrays.
            Global.Telbetra.Construction.Utility.Clone(Me.sDruckText, retval.sDruckText)

            Return retval
        End Function
    End Class

End Namespace
