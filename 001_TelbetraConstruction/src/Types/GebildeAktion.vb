' Holds a large mutable record of point arrays, Single and Short arrays, scalar values, flags, a
' nested SprossenEingabe and two Strings, and copies it through Clone. Every array is created once
' by its field initializer and filled by the constructor through Utility.Initialize. After that it
' is only written into by a setter that checks for Nothing and an equal element count. The nested
' object and the Strings can be replaced but never set to Nothing. Clone starts from a fresh
' instance and copies all members, passing the point arrays through Utility.Clone and the nested
' object through its own Clone.
Imports Telbetra.Construction.Gateways

Namespace Types

    Public NotInheritable Class GebildeAktion
        Implements ISimpleCloneable(Of GebildeAktion)

        ''' <summary>
        ''' Holds a 2-by-2 grid of punkt (bounds 0..1 in both dimensions, four elements). Like every
        ''' array field here, it is allocated once, and its setter copies into it rather than
        ''' replacing it.
        ''' </summary>
        Private m_tLiRe As punkt(,) = New punkt(1, 1) {}
        ''' <summary>
        ''' Holds two punkt slots, indices 0 and 1. ex, ey, iHilfsAnkerNr, bSeite3InAnkerpunkt and
        ''' bHilfsAnkerpunkt below have the same two-slot length, so index 0 or 1 addresses all of
        ''' them.
        ''' </summary>
        Private m_tGlas As punkt() = New punkt(1) {}
        Private m_ex As Single() = New Single(1) {}
        Private m_ey As Single() = New Single(1) {}
        ''' <summary>
        ''' The scalar fields from here on have no setter checks and start at 0 or False.
        ''' </summary>
        Private m_eMpx As Single
        Private m_eMpy As Single
        Private m_eRadius As Single
        Private m_eRadiusBer As Single
        Private m_eWinkel As Single
        Private m_eUrWinkel As Single
        ''' <summary>
        ''' Holds 4 rows by 2 columns (bounds 0..3 and 0..1), eight Shorts. m_iVbLage has the
        ''' identical shape, so an index pair valid for one is valid for the other.
        ''' </summary>
        Private m_iVbSnr As Short(,) = New Short(3, 1) {}
        Private m_iVbLage As Short(,) = New Short(3, 1) {}
        Private m_iPtrBen As Short
        Private m_iArt As Short
        Private m_iPunkteBestimmt As Short
        Private m_iLzNr As Short
        Private m_iKorbNr As Short
        Private m_iWptr As Short
        Private m_iHilfsAnkerNr As Short() = New Short(1) {}
        Private m_bSeite3InAnkerpunkt As Boolean() = New Boolean(1) {}
        Private m_bHilfsAnkerpunkt As Boolean() = New Boolean(1) {}
        Private m_bDurchgehend As Boolean
        Private m_bWinkelAmAnfang As Boolean
        Private m_bIstSenkrecht As Boolean
        Private m_bIstWaagerecht As Boolean
        Private m_bEckeAusgewertet As Boolean
        Private m_bWinkel As Boolean
        Private m_bWinkelAusgewertet As Boolean
        Private m_bWinkelVonLinks As Boolean
        Private m_iWinkelBezug As Short
        ''' <summary>
        ''' Created with the object, so tEingabe is never Nothing even before anyone assigns it, and
        ''' its setter keeps that rule.
        ''' </summary>
        Private m_tEingabe As New SprossenEingabe()
        ''' <summary>
        ''' Both Strings start as String.Empty, and their setters reject Nothing.
        ''' </summary>
        Private m_sTyp As String = String.Empty
        Private m_sKurs As String = String.Empty

        Public Sub New()
            ' Runs after the field initializers, so each array passed below already exists with
            ' its final size. The punkt arrays are passed without a fill value, the others with
            ' 0.0F, 0S or False.
            Utility.Initialize(Of punkt)(tLiRe)
            Utility.Initialize(Of punkt)(tGlas)
            Utility.Initialize(Of Single)(ex, 0.0F)
            Utility.Initialize(Of Single)(ey, 0.0F)
            Utility.Initialize(Of Short)(iVbSnr, 0S)
            Utility.Initialize(Of Short)(iVbLage, 0S)
            Utility.Initialize(Of Short)(iHilfsAnkerNr, 0S)
            Utility.Initialize(Of Boolean)(bSeite3InAnkerpunkt, False)
            Utility.Initialize(Of Boolean)(bHilfsAnkerpunkt, False)
        End Sub

        ''' <summary>
        ''' The getter returns the live grid, so tLiRe(1, 0) = p writes into this object directly.
        ''' </summary>
        Public Property tLiRe As punkt(,)
            Get
                Return m_tLiRe
            End Get
            Set(value As punkt(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Only the element count is checked, so any four-element two-dimensional punkt
                ' array passes. A one-dimensional four-element array also passes this test and
                ' then makes Array.Copy throw RankException.
                If m_tLiRe.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Copies element by element into the existing grid. A reference handed out earlier
                ' by the getter stays current, and later edits to the caller's array do not reach
                ' this object.
                Array.Copy(value, m_tLiRe, value.Length)
            End Set
        End Property

        Public Property tGlas As punkt()
            Get
                Return m_tGlas
            End Get
            Set(value As punkt())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' A three-element array throws ArgumentOutOfRangeException here before anything is
                ' copied, leaving the old values intact.
                If m_tGlas.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_tGlas, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' ex and ey are separate two-slot Single arrays, each validated and copied on its own, so
        ''' a length mismatch in one never touches the other.
        ''' </summary>
        Public Property ex As Single()
            Get
                Return m_ex
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_ex.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_ex, value.Length)
            End Set
        End Property

        Public Property ey As Single()
            Get
                Return m_ey
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_ey.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_ey, value.Length)
            End Set
        End Property

        Public Property eMpx As Single
            Get
                Return m_eMpx
            End Get
            Set(value As Single)
                m_eMpx = value
            End Set
        End Property

        Public Property eMpy As Single
            Get
                Return m_eMpy
            End Get
            Set(value As Single)
                m_eMpy = value
            End Set
        End Property

        Public Property eRadius As Single
            Get
                Return m_eRadius
            End Get
            Set(value As Single)
                m_eRadius = value
            End Set
        End Property

        Public Property eRadiusBer As Single
            Get
                Return m_eRadiusBer
            End Get
            Set(value As Single)
                m_eRadiusBer = value
            End Set
        End Property

        Public Property eWinkel As Single
            Get
                Return m_eWinkel
            End Get
            Set(value As Single)
                m_eWinkel = value
            End Set
        End Property

        Public Property eUrWinkel As Single
            Get
                Return m_eUrWinkel
            End Get
            Set(value As Single)
                m_eUrWinkel = value
            End Set
        End Property

        Public Property iVbSnr As Short(,)
            Get
                Return m_iVbSnr
            End Get
            Set(value As Short(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' As with tLiRe, an 8-element array in 2-by-4 shape also passes. It is copied in
                ' row-major order, so value(0, 2) lands in m_iVbSnr(1, 0).
                If m_iVbSnr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iVbSnr, value.Length)
            End Set
        End Property

        Public Property iVbLage As Short(,)
            Get
                Return m_iVbLage
            End Get
            Set(value As Short(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iVbLage.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iVbLage, value.Length)
            End Set
        End Property

        Public Property iPtrBen As Short
            Get
                Return m_iPtrBen
            End Get
            Set(value As Short)
                m_iPtrBen = value
            End Set
        End Property

        Public Property iArt As Short
            Get
                Return m_iArt
            End Get
            Set(value As Short)
                m_iArt = value
            End Set
        End Property

        Public Property iPunkteBestimmt As Short
            Get
                Return m_iPunkteBestimmt
            End Get
            Set(value As Short)
                m_iPunkteBestimmt = value
            End Set
        End Property

        Public Property iLzNr As Short
            Get
                Return m_iLzNr
            End Get
            Set(value As Short)
                m_iLzNr = value
            End Set
        End Property

        Public Property iKorbNr As Short
            Get
                Return m_iKorbNr
            End Get
            Set(value As Short)
                m_iKorbNr = value
            End Set
        End Property

        Public Property iWptr As Short
            Get
                Return m_iWptr
            End Get
            Set(value As Short)
                m_iWptr = value
            End Set
        End Property

        Public Property iHilfsAnkerNr As Short()
            Get
                Return m_iHilfsAnkerNr
            End Get
            Set(value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iHilfsAnkerNr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iHilfsAnkerNr, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Like the other Boolean array, this one is two slots long. Assigning a one- or three-slot
        ''' array throws ArgumentOutOfRangeException and leaves the flags unchanged.
        ''' </summary>
        Public Property bSeite3InAnkerpunkt As Boolean()
            Get
                Return m_bSeite3InAnkerpunkt
            End Get
            Set(value As Boolean())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_bSeite3InAnkerpunkt.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_bSeite3InAnkerpunkt, value.Length)
            End Set
        End Property

        Public Property bHilfsAnkerpunkt As Boolean()
            Get
                Return m_bHilfsAnkerpunkt
            End Get
            Set(value As Boolean())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_bHilfsAnkerpunkt.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_bHilfsAnkerpunkt, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' This flag and the following flags and iWinkelBezug are plain values with no checks, so
        ''' any combination of them can be stored.
        ''' </summary>
        Public Property bDurchgehend As Boolean
            Get
                Return m_bDurchgehend
            End Get
            Set(value As Boolean)
                m_bDurchgehend = value
            End Set
        End Property

        Public Property bWinkelAmAnfang As Boolean
            Get
                Return m_bWinkelAmAnfang
            End Get
            Set(value As Boolean)
                m_bWinkelAmAnfang = value
            End Set
        End Property

        Public Property bIstSenkrecht As Boolean
            Get
                Return m_bIstSenkrecht
            End Get
            Set(value As Boolean)
                m_bIstSenkrecht = value
            End Set
        End Property

        Public Property bIstWaagerecht As Boolean
            Get
                Return m_bIstWaagerecht
            End Get
            Set(value As Boolean)
                m_bIstWaagerecht = value
            End Set
        End Property

        Public Property bEckeAusgewertet As Boolean
            Get
                Return m_bEckeAusgewertet
            End Get
            Set(value As Boolean)
                m_bEckeAusgewertet = value
            End Set
        End Property

        Public Property bWinkel As Boolean
            Get
                Return m_bWinkel
            End Get
            Set(value As Boolean)
                m_bWinkel = value
            End Set
        End Property

        Public Property bWinkelAusgewertet As Boolean
            Get
                Return m_bWinkelAusgewertet
            End Get
            Set(value As Boolean)
                m_bWinkelAusgewertet = value
            End Set
        End Property

        Public Property bWinkelVonLinks As Boolean
            Get
                Return m_bWinkelVonLinks
            End Get
            Set(value As Boolean)
                m_bWinkelVonLinks = value
            End Set
        End Property

        Public Property iWinkelBezug As Short
            Get
                Return m_iWinkelBezug
            End Get
            Set(value As Short)
                m_iWinkelBezug = value
            End Set
        End Property

        Public Property tEingabe As SprossenEingabe
            Get
                Return m_tEingabe
            End Get
            Set(value As SprossenEingabe)
                ' Rejecting Nothing keeps the guarantee from the field initializer, which Clone
                ' relies on when it calls tEingabe.Clone() on the source.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_tEingabe = value
            End Set
        End Property

        Public Property sTyp As String
            Get
                Return m_sTyp
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sTyp = value
            End Set
        End Property

        Public Property sKurs As String
            Get
                Return m_sKurs
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sKurs = value
            End Set
        End Property

#Region "Implementation of ISimpleCloneable(Of GebildeAktion)"

        Public Function Clone() As GebildeAktion Implements ISimpleCloneable(Of GebildeAktion).Clone

            ' The new instance already holds its own allocated and initialized arrays and its own
            ' SprossenEingabe, and the steps below overwrite them with this object's values.
            Dim copy As New GebildeAktion()
            With copy

                ' The punkt arrays are passed to Utility.Clone with the copy's own arrays as the
                ' target, while the numeric and Boolean arrays below use Array.Copy.
                Utility.Clone(tLiRe, .tLiRe)
                Utility.Clone(tGlas, .tGlas)

                ' Array.Copy writes into the copy's existing two-slot arrays, so the clone never
                ' shares an array instance with the source.
                Array.Copy(ex, .ex, ex.Length)
                Array.Copy(ey, .ey, ey.Length)

                .eMpx = eMpx
                .eMpy = eMpy
                .eRadius = eRadius
                .eRadiusBer = eRadiusBer
                .eWinkel = eWinkel
                .eUrWinkel = eUrWinkel

                ' Both eight-element tables keep their 4-by-2 positions because source and target
                ' have the same shape.
                Array.Copy(iVbSnr, .iVbSnr, iVbSnr.Length)
                Array.Copy(iVbLage, .iVbLage, iVbLage.Length)

                .iPtrBen = iPtrBen
                .iArt = iArt
                .iPunkteBestimmt = iPunkteBestimmt
                .iLzNr = iLzNr
                .iKorbNr = iKorbNr
                .iWptr = iWptr

                ' These three two-slot arrays are copied the same way. A new array field must be
                ' added here too, or the clone keeps the constructor's initial values for it.
                Array.Copy(iHilfsAnkerNr, .iHilfsAnkerNr, iHilfsAnkerNr.Length)
                Array.Copy(bSeite3InAnkerpunkt, .bSeite3InAnkerpunkt, bSeite3InAnkerpunkt.Length)
                Array.Copy(bHilfsAnkerpunkt, .bHilfsAnkerpunkt, bHilfsAnkerpunkt.Length)

                ' Flags and iWinkelBezug are copied by value, and their order does not matter,
                ' since none of these setters reads another member.
                .bDurchgehend = bDurchgehend
                .bWinkelAmAnfang = bWinkelAmAnfang
                .bIstSenkrecht = bIstSenkrecht
                .bIstWaagerecht = bIstWaagerecht
                .bEckeAusgewertet = bEckeAusgewertet
                .bWinkel = bWinkel
                .bWinkelAusgewertet = bWinkelAusgewertet
                .bWinkelVonLinks = bWinkelVonLinks
                .iWinkelBezug = iWinkelBezug

                ' Replaces the copy's default SprossenEingabe with the result of this object's
                ' tEingabe.Clone(). If that returned Nothing, the setter would throw
                ' ArgumentNullException.
                .tEingabe = tEingabe.Clone()

                ' Strings are immutable, so passing the same reference is enough for an
                ' independent value.
                .sTyp = sTyp
                .sKurs = sKurs

            End With

            Return copy

        End Function

#End Region

    End Class

End Namespace
