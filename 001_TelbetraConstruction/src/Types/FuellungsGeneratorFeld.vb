' Holds a mutable record of two flags, three fixed two-dimensional arrays, six Short codes and two
' Strings, and copies it into a new instance through Clone. Each array is allocated once with its
' field and afterwards only written into. Its setter copies values in after checking for Nothing
' and a matching element count, and its getter hands out the live instance. The Strings likewise
' can never become Nothing. Clone creates a fresh object with its own arrays and copies every
' value across element by element.
Imports Telbetra.Construction.Gateways

Namespace Types

    Public NotInheritable Class FuellungsGeneratorFeld
        Implements ISimpleCloneable(Of FuellungsGeneratorFeld)

        Private m_bBelegt As Boolean
        Private m_bFib As Boolean
        ''' <summary>
        ''' Holds 2 rows by 4 columns (bounds 0..1 and 0..3), eight Singles. m_bChanged below has
        ''' the same shape, so any index pair valid for one is valid for the other.
        ''' </summary>
        Private m_eKorrWert As Single(,) = New Single(1, 3) {}
        Private m_bChanged As Boolean(,) = New Boolean(1, 3) {}
        Private m_iOeffnungsRichtung As Short
        ''' <summary>
        ''' Holds 3 rows by 2 columns, six Shorts, the same shape as the table in
        ''' FuellungsGeneratorBearbeitung. Unlike the other two arrays, it is passed to
        ''' Utility.Initialize in the constructor.
        ''' </summary>
        Private m_iBrHoe As Short(,) = New Short(2, 1) {}
        Private m_iJpgAussen As Short
        Private m_iJpgInnen As Short
        Private m_iMaterialArt As Short
        Private m_iFuellVariante As Short
        Private m_iTuerTyp As Short
        Private m_sFeldID As String = String.Empty
        Private m_sPos As String = String.Empty

        Public Sub New()
            ' Only iBrHoe is handed to Utility.Initialize. eKorrWert and bChanged keep the 0.0 and
            ' False values a new array starts with.
            Utility.Initialize(Of Short)(iBrHoe, 0S)
        End Sub

        Public Property bBelegt As Boolean
            Get
                Return m_bBelegt
            End Get
            Set(value As Boolean)
                m_bBelegt = value
            End Set
        End Property

        Public Property bFib As Boolean
            Get
                Return m_bFib
            End Get
            Set(value As Boolean)
                m_bFib = value
            End Set
        End Property

        ''' <summary>
        ''' Callers receive the internal array itself, so eKorrWert(0, 3) = 1.5F alters this object
        ''' without going through the setter.
        ''' </summary>
        Public Property eKorrWert As Single(,)
            Get
                Return m_eKorrWert
            End Get
            Set(value As Single(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Compares total length only, so eight elements pass whether shaped 2-by-4 or
                ' 4-by-2. The 4-by-2 case is copied in row-major order, so value(1, 0) lands in
                ' m_eKorrWert(0, 2).
                If m_eKorrWert.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eKorrWert, value.Length)
            End Set
        End Property

        Public Property bChanged As Boolean(,)
            Get
                Return m_bChanged
            End Get
            Set(value As Boolean(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Follows the same rule as eKorrWert: the count must be eight, and the copy
                ' replaces values without swapping the array instance.
                If m_bChanged.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_bChanged, value.Length)
            End Set
        End Property

        Public Property iOeffnungsRichtung As Short
            Get
                Return m_iOeffnungsRichtung
            End Get
            Set(value As Short)
                m_iOeffnungsRichtung = value
            End Set
        End Property

        Public Property iBrHoe As Short(,)
            Get
                Return m_iBrHoe
            End Get
            Set(value As Short(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iBrHoe.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iBrHoe, value.Length)
            End Set
        End Property

        Public Property iJpgAussen As Short
            Get
                Return m_iJpgAussen
            End Get
            Set(value As Short)
                m_iJpgAussen = value
            End Set
        End Property

        Public Property iJpgInnen As Short
            Get
                Return m_iJpgInnen
            End Get
            Set(value As Short)
                m_iJpgInnen = value
            End Set
        End Property

        Public Property iMaterialArt As Short
            Get
                Return m_iMaterialArt
            End Get
            Set(value As Short)
                m_iMaterialArt = value
            End Set
        End Property

        Public Property iFuellVariante As Short
            Get
                Return m_iFuellVariante
            End Get
            Set(value As Short)
                m_iFuellVariante = value
            End Set
        End Property

        Public Property iTuerTyp As Short
            Get
                Return m_iTuerTyp
            End Get
            Set(value As Short)
                m_iTuerTyp = value
            End Set
        End Property

        Public Property sFeldID As String
            Get
                Return m_sFeldID
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sFeldID = value
            End Set
        End Property

        Public Property sPos As String
            Get
                Return m_sPos
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sPos = value
            End Set
        End Property

#Region "Implementation of ISimpleCloneable(Of FuellungsGeneratorFeld)"

        Public Function Clone() As FuellungsGeneratorFeld Implements ISimpleCloneable(Of FuellungsGeneratorFeld).Clone

            ' The fresh instance starts with its own three arrays, so the copies below write into
            ' storage the source never shares.
            Dim copy As New FuellungsGeneratorFeld()
            With copy

                .bBelegt = bBelegt
                .bFib = bFib

                ' Array.Copy between two arrays of equal rank and size copies every element in
                ' flat order, keeping each index pair at the same position.
                Array.Copy(eKorrWert, .eKorrWert, eKorrWert.Length)
                Array.Copy(bChanged, .bChanged, bChanged.Length)

                .iOeffnungsRichtung = iOeffnungsRichtung

                Array.Copy(iBrHoe, .iBrHoe, iBrHoe.Length)

                .iJpgAussen = iJpgAussen
                .iJpgInnen = iJpgInnen
                .iMaterialArt = iMaterialArt
                .iFuellVariante = iFuellVariante
                .iTuerTyp = iTuerTyp

                ' The Strings pass through the null-checking setters, which cannot fail here
                ' because the source fields are never Nothing.
                .sFeldID = sFeldID
                .sPos = sPos

            End With

            Return copy

        End Function

#End Region

    End Class

End Namespace
