' Holds one record of a flag, short integers, two fixed-length strings, four Single arrays and a
' two-element String array, and provides a deep Clone but no byte serialization. Each array is
' allocated once at declaration with a fixed bound and is never replaced. The constructor passes
' each array to Utility.Initialize, the array setters copy into it after checking the length, and
' Clone copies into the new instance's own arrays. Scalars go straight to their fields, while the
' FixedString setters rebuild the value at the declared widths of 11 or 30.
Option Compare Binary
Option Explicit On
Option Strict On
Option Infer Off

Namespace Types

    Public NotInheritable Class THSflgquer

        Implements ISimpleCloneable(Of THSflgquer)

        Private m_bDickeBearbeitbar As Global.System.Boolean

        Private m_iKenn As Global.System.Int16

        Private m_iZulFuellVar As Global.System.Int16

        ''' <summary>
        ''' Width 11; the setter reads this length back, so the width never changes.
        ''' </summary>
        Private m_profnr As Global.Telbetra.Construction.Text.FixedString = New Global.Telbetra.Construction.Text.FixedString(11)

        ''' <summary>
        ''' Width 30, kept by the sBez setter in the same way.
        ''' </summary>
        Private m_sBez As Global.Telbetra.Construction.Text.FixedString = New Global.Telbetra.Construction.Text.FixedString(30)

        Private m_aptr As Global.System.Int16

        Private m_iPtr As Global.System.Int16

        Private m_bptr As Global.System.Int16

        Private m_iZptr As Global.System.Int16

        Private m_iZanz As Global.System.Int16

        Private m_iBrCheck As Global.System.Int16

        ''' <summary>
        ''' Bound 1 gives two elements, indexes 0 and 1, so the setter accepts only a two-element
        ''' array.
        ''' </summary>
        Private m_eBrMinMax(1) As Global.System.Single

        Private m_eZuBrZus As Global.System.Single

        ''' <summary>
        ''' Bound 3 gives four elements. eAbzugAussenFG and eZugabeInnenFG below are declared with
        ''' the same bound, so all three arrays are four long.
        ''' </summary>
        Private m_eDicke(3) As Global.System.Single

        Private m_eAbzugAussenFG(3) As Global.System.Single

        Private m_eZugabeInnenFG(3) As Global.System.Single

        ''' <summary>
        ''' Bound 1 gives two strings. A new String array in .NET holds Nothing in each slot, which
        ''' is why the constructor passes String.Empty as the start value.
        ''' </summary>
        Private m_sDruckText(1) As Global.System.String

        Public Sub New()
            ' Each array goes to Utility.Initialize with a start value. The Single arrays get 0,
            ' which is already the runtime default. Only sDruckText gets a value that differs from
            ' its default of Nothing.
            Global.Telbetra.Construction.Utility.Initialize(Of Global.System.Single)(Me.eBrMinMax, 0)
            Global.Telbetra.Construction.Utility.Initialize(Of Global.System.Single)(Me.eDicke, 0)
            Global.Telbetra.Construction.Utility.Initialize(Of Global.System.Single)(Me.eAbzugAussenFG, 0)
            Global.Telbetra.Construction.Utility.Initialize(Of Global.System.Single)(Me.eZugabeInnenFG, 0)
            Global.Telbetra.Construction.Utility.Initialize(Of Global.System.String)(Me.sDruckText, Global.System.String.Empty)
        End Sub

        Public Property bDickeBearbeitbar As Global.System.Boolean
            Get
                Return Me.m_bDickeBearbeitbar
            End Get
            Set(ByVal value As Global.System.Boolean)
                Me.m_bDickeBearbeitbar = value
            End Set
        End Property

        Public Property iKenn As Global.System.Int16
            Get
                Return Me.m_iKenn
            End Get
            Set(ByVal value As Global.System.Int16)
                Me.m_iKenn = value
            End Set
        End Property

        Public Property iZulFuellVar As Global.System.Int16
            Get
                Return Me.m_iZulFuellVar
            End Get
            Set(ByVal value As Global.System.Int16)
                Me.m_iZulFuellVar = value
            End Set
        End Property

        Public Property profnr As Global.Telbetra.Construction.Text.FixedString
            Get
                Return Me.m_profnr
            End Get
            Set(ByVal value As Global.Telbetra.Construction.Text.FixedString)
                ' Nothing is rejected before the field changes, so the old value stays on failure.
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If

                ' The new FixedString is built at the current width of 11 rather than keeping
                ' value, so the field width stays fixed.
                Me.m_profnr = New Global.Telbetra.Construction.Text.FixedString(Me.m_profnr.Length, value)
            End Set
        End Property

        Public Property sBez As Global.Telbetra.Construction.Text.FixedString
            Get
                Return Me.m_sBez
            End Get
            Set(ByVal value As Global.Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If

                ' Same rule, so the field stays 30 wide.
                Me.m_sBez = New Global.Telbetra.Construction.Text.FixedString(Me.m_sBez.Length, value)
            End Set
        End Property

        Public Property aptr As Global.System.Int16
            Get
                Return Me.m_aptr
            End Get
            Set(ByVal value As Global.System.Int16)
                Me.m_aptr = value
            End Set
        End Property

        Public Property iPtr As Global.System.Int16
            Get
                Return Me.m_iPtr
            End Get
            Set(ByVal value As Global.System.Int16)
                Me.m_iPtr = value
            End Set
        End Property

        Public Property bptr As Global.System.Int16
            Get
                Return Me.m_bptr
            End Get
            Set(ByVal value As Global.System.Int16)
                Me.m_bptr = value
            End Set
        End Property

        Public Property iZptr As Global.System.Int16
            Get
                Return Me.m_iZptr
            End Get
            Set(ByVal value As Global.System.Int16)
                Me.m_iZptr = value
            End Set
        End Property

        Public Property iZanz As Global.System.Int16
            Get
                Return Me.m_iZanz
            End Get
            Set(ByVal value As Global.System.Int16)
                Me.m_iZanz = value
            End Set
        End Property

        Public Property iBrCheck As Global.System.Int16
            Get
                Return Me.m_iBrCheck
            End Get
            Set(ByVal value As Global.System.Int16)
                Me.m_iBrCheck = value
            End Set
        End Property

        Public Property eBrMinMax As Global.System.Single()
            Get
                Return Me.m_eBrMinMax
            End Get
            Set(ByVal value As Global.System.Single())
                ' A Nothing array is rejected first, so the length check below never reads a
                ' missing array.
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If
                ' The lengths must match exactly. A two-element array is copied in, while a one-
                ' or three-element array throws ArgumentOutOfRangeException and leaves the field
                ' unchanged.
                If Me.m_eBrMinMax.Length <> value.Length Then
                    Throw New Global.System.ArgumentOutOfRangeException("value")
                End If

                ' Copies into the existing array instead of keeping value, so later edits to the
                ' caller's array do not reach this record. The getter, by contrast, returns the
                ' field array itself, so writing eBrMinMax(0) through the getter changes the
                ' record directly.
                Global.System.Array.Copy(value, Me.m_eBrMinMax, value.Length)
            End Set
        End Property

        Public Property eZuBrZus As Global.System.Single
            Get
                Return Me.m_eZuBrZus
            End Get
            Set(ByVal value As Global.System.Single)
                Me.m_eZuBrZus = value
            End Set
        End Property

        Public Property eDicke As Global.System.Single()
            Get
                Return Me.m_eDicke
            End Get
            Set(ByVal value As Global.System.Single())
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If
                ' Same rule: eDicke takes exactly four elements, and 3 or 5 throw.
                If Me.m_eDicke.Length <> value.Length Then
                    Throw New Global.System.ArgumentOutOfRangeException("value")
                End If

                Global.System.Array.Copy(value, Me.m_eDicke, value.Length)
            End Set
        End Property

        Public Property eAbzugAussenFG As Global.System.Single()
            Get
                Return Me.m_eAbzugAussenFG
            End Get
            Set(ByVal value As Global.System.Single())
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If
                ' Same four-element rule as eDicke.
                If Me.m_eAbzugAussenFG.Length <> value.Length Then
                    Throw New Global.System.ArgumentOutOfRangeException("value")
                End If

                Global.System.Array.Copy(value, Me.m_eAbzugAussenFG, value.Length)
            End Set
        End Property

        Public Property eZugabeInnenFG As Global.System.Single()
            Get
                Return Me.m_eZugabeInnenFG
            End Get
            Set(ByVal value As Global.System.Single())
                If value Is Nothing Then
                    Throw New Global.System.ArgumentNullException("value")
                End If
                ' Same four-element rule as eDicke.
                If Me.m_eZugabeInnenFG.Length <> value.Length Then
                    Throw New Global.System.ArgumentOutOfRangeException("value")
                End If

                Global.System.Array.Copy(value, Me.m_eZugabeInnenFG, value.Length)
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
                ' sDruckText takes exactly two strings. Only the array itself is checked for
                ' Nothing, so a Nothing element passes and is copied in as it is.
                If Me.m_sDruckText.Length <> value.Length Then
                    Throw New Global.System.ArgumentOutOfRangeException("value")
                End If

                Global.System.Array.Copy(value, Me.m_sDruckText, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Scalars are assigned directly, and each FixedString is cloned and then rebuilt by its
        ''' setter at the new instance's width. The arrays are copied into the fresh instance's own
        ''' arrays. Both instances come from the same declarations, so the lengths match and
        ''' Array.Copy with the source length fits.
        ''' </summary>
        Public Function Clone() As THSflgquer Implements ISimpleCloneable(Of THSflgquer).Clone
            Dim retval As New THSflgquer

            retval.bDickeBearbeitbar = Me.bDickeBearbeitbar
            retval.iKenn = Me.iKenn
            retval.iZulFuellVar = Me.iZulFuellVar
            retval.profnr = Me.profnr.Clone
            retval.sBez = Me.sBez.Clone
            retval.aptr = Me.aptr
            retval.iPtr = Me.iPtr
            retval.bptr = Me.bptr
            retval.iZptr = Me.iZptr
            retval.iZanz = Me.iZanz
            retval.iBrCheck = Me.iBrCheck
            ' Array.Copy writes into retval's existing array, so the two records never share an
            ' array.
            Global.System.Array.Copy(Me.eBrMinMax, retval.eBrMinMax, Me.eBrMinMax.Length)
            retval.eZuBrZus = Me.eZuBrZus
            Global.System.Array.Copy(Me.eDicke, retval.eDicke, Me.eDicke.Length)
            Global.System.Array.Copy(Me.eAbzugAussenFG, retval.eAbzugAussenFG, Me.eAbzugAussenFG.Length)
            Global.System.Array.Copy(Me.eZugabeInnenFG, retval.eZugabeInnenFG, Me.eZugabeInnenFG.Length)
            ' sDruckText is handed to Utility.Clone with both the source and target arrays, rather
            ' than going through Array.Copy like the Single arrays.
            Global.Telbetra.Construction.Utility.Clone(Me.sDruckText, retval.sDruckText)

            Return retval
        End Function
    End Class

End Namespace
