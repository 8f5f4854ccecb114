' Holds eleven numeric values, a Single width, six strings, a result flag and a three-element
' Single array, and can copy itself. Unlike the neighbouring types it has no byte-array
' conversion, only Clone. The string setters reject Nothing and every string starts as
' String.Empty, so the strings are never Nothing. eDicken is a fixed three-slot array owned by the
' instance: its setter copies values in rather than replacing the array. As a result its length
' never changes, and Clone can copy element-wise into the new instance's own array.
Imports Telbetra.Construction.IO

Namespace Types

    Public NotInheritable Class TWienerSprosse : Implements ISimpleCloneable(Of TWienerSprosse)

#Region " Auto-Properties "

#Region " m_iNr As Short "

        Private m_iNr As Short

        Public Property iNr() As Short
            Get
                Return m_iNr
            End Get
            Set(ByVal value As Short)
                m_iNr = value
            End Set
        End Property

#End Region

#Region " m_eLfm As Single "

        Private m_eLfm As Single

        Public Property eLfm() As Single
            Get
                Return m_eLfm
            End Get
            Set(ByVal value As Single)
                m_eLfm = value
            End Set
        End Property

#End Region

#Region " m_eLfmPreis As Single "

        Private m_eLfmPreis As Single

        Public Property eLfmPreis() As Single
            Get
                Return m_eLfmPreis
            End Get
            Set(ByVal value As Single)
                m_eLfmPreis = value
            End Set
        End Property

#End Region

#Region " m_iAnschlG As Short "

        Private m_iAnschlG As Short

        Public Property iAnschlG() As Short
            Get
                Return m_iAnschlG
            End Get
            Set(ByVal value As Short)
                m_iAnschlG = value
            End Set
        End Property

#End Region

#Region " m_iAnschlS As Short "

        Private m_iAnschlS As Short

        Public Property iAnschlS() As Short
            Get
                Return m_iAnschlS
            End Get
            Set(ByVal value As Short)
                m_iAnschlS = value
            End Set
        End Property

#End Region

#Region " m_iAnschlR As Short "

        Private m_iAnschlR As Short

        Public Property iAnschlR() As Short
            Get
                Return m_iAnschlR
            End Get
            Set(ByVal value As Short)
                m_iAnschlR = value
            End Set
        End Property

#End Region

#Region " m_iAnzK90 As Short "

        Private m_iAnzK90 As Short

        Public Property iAnzK90() As Short
            Get
                Return m_iAnzK90
            End Get
            Set(ByVal value As Short)
                m_iAnzK90 = value
            End Set
        End Property

#End Region

#Region " m_iAnzK As Short "

        Private m_iAnzK As Short

        Public Property iAnzK() As Short
            Get
                Return m_iAnzK
            End Get
            Set(ByVal value As Short)
                m_iAnzK = value
            End Set
        End Property

#End Region

#Region " m_iAnzT90 As Short "

        Private m_iAnzT90 As Short

        Public Property iAnzT90() As Short
            Get
                Return m_iAnzT90
            End Get
            Set(ByVal value As Short)
                m_iAnzT90 = value
            End Set
        End Property

#End Region

#Region " m_iAnzT As Short "

        Private m_iAnzT As Short

        Public Property iAnzT() As Short
            Get
                Return m_iAnzT
            End Get
            Set(ByVal value As Short)
                m_iAnzT = value
            End Set
        End Property

#End Region

#Region " m_iPtrPreis As Short "

        Private m_iPtrPreis As Short

        Public Property iPtrPreis() As Short
            Get
                Return m_iPtrPreis
            End Get
            Set(ByVal value As Short)
                m_iPtrPreis = value
            End Set
        End Property

#End Region

#End Region

#Region " Properties"

#Region " m_eBreite As Single "

        Private m_eBreite As Single

        ''' <summary>
        ''' This width is a Single, while TWienerDaten keeps its width as the Short iBreite; nothing
        ''' in this type links the two.
        ''' </summary>
        Public Property eBreite() As Single
            Get
                Return m_eBreite
            End Get
            Set(ByVal value As Single)
                m_eBreite = value
            End Set
        End Property

#End Region

#Region " m_sKey As String "

        ''' <summary>
        ''' Starts as String.Empty and the setter refuses Nothing, so the value is never Nothing;
        ''' the other five string fields follow the same rule.
        ''' </summary>
        Private m_sKey As String = String.Empty

        Public Property sKey() As String
            Get
                Return m_sKey
            End Get
            Set(ByVal value As String)
                ' Throws ArgumentNullException rather than storing Nothing, which lets Clone pass
                ' the values through the setters without a check.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sKey = value
            End Set
        End Property

#End Region

#Region " m_sBez As String "

        Private m_sBez As String = String.Empty

        Public Property sBez() As String
            Get
                Return m_sBez
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBez = value
            End Set
        End Property

#End Region

#Region " m_sText As String "

        Private m_sText As String = String.Empty

        Public Property sText() As String
            Get
                Return m_sText
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sText = value
            End Set
        End Property

#End Region

#Region " m_sFarbKey As String "

        Private m_sFarbKey As String = String.Empty

        Public Property sFarbKey() As String
            Get
                Return m_sFarbKey
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sFarbKey = value
            End Set
        End Property

#End Region

#Region " m_sFarbPrGrp As String "

        Private m_sFarbPrGrp As String = String.Empty

        Public Property sFarbPrGrp() As String
            Get
                Return m_sFarbPrGrp
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sFarbPrGrp = value
            End Set
        End Property

#End Region

#Region " m_sLaengen As String "

        Private m_sLaengen As String = String.Empty

        Public Property sLaengen() As String
            Get
                Return m_sLaengen
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sLaengen = value
            End Set
        End Property

#End Region

#Region " m_iResultFlag As Short "

        Private m_iResultFlag As Short

        ''' <summary>
        ''' The flag is only stored and copied; this type gives no meaning to its values.
        ''' </summary>
        Public Property iResultFlag() As Short
            Get
                Return m_iResultFlag
            End Get
            Set(ByVal value As Short)
                m_iResultFlag = value
            End Set
        End Property

#End Region

#Region " m_eDicken As Single() "

        ''' <summary>
        ''' New Single(2) creates indices 0 to 2, which is three elements.
        ''' </summary>
        Private m_eDicken As Single() = New Single(2) {}

        Public Property eDicken() As Single()
            Get
                ' The getter hands out the internal array itself, so callers can change single
                ' elements without going through the setter's checks.
                Return m_eDicken
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Any length other than three throws; for example, a two-element array is refused
                ' instead of leaving the third slot holding an old value.
                If m_eDicken.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Copies into the existing array, so the instance keeps its own storage and the
                ' caller's array stays separate.
                Array.Copy(value, m_eDicken, value.Length)
            End Set
        End Property

#End Region

#End Region

        ' Constructors >

        Public Sub New()
            ' Passes the internal three-element array, obtained through the getter, together with
            ' 0.0F.
            Utility.Initialize(eDicken, 0.0F)
        End Sub

        ' ISimpleCloneable(Of TWienerSprosse) Members >

        Public Function Clone() As TWienerSprosse Implements ISimpleCloneable(Of TWienerSprosse).Clone
            ' The new instance's constructor already gives it its own eDicken array, which the
            ' copy at the end fills.
            Dim retv As New TWienerSprosse

            retv.iNr = iNr
            retv.eLfm = eLfm
            retv.eLfmPreis = eLfmPreis
            retv.iAnschlG = iAnschlG
            retv.iAnschlS = iAnschlS
            retv.iAnschlR = iAnschlR
            retv.iAnzK90 = iAnzK90
            retv.iAnzK = iAnzK
            retv.iAnzT90 = iAnzT90
            retv.iAnzT = iAnzT
            retv.iPtrPreis = iPtrPreis
            retv.eBreite = eBreite
            ' Strings are immutable in .NET, so sharing these references still gives the clone
            ' independent values. The source strings are never Nothing, so these setters do not
            ' throw.
            retv.sKey = sKey
            retv.sBez = sBez
            retv.sText = sText
            retv.sFarbKey = sFarbKey
            retv.sFarbPrGrp = sFarbPrGrp
            retv.sLaengen = sLaengen
            retv.iResultFlag = iResultFlag
            ' Copies element by element into the clone's array, skipping the setter's length
            ' check; that check would pass anyway, because both arrays have three elements.
            Array.Copy(eDicken, retv.eDicken, eDicken.Length)

            ' The returned instance shares no mutable object with the source: the only reference
            ' fields are immutable strings and the copied array.
            Return retv
        End Function

    End Class

End Namespace
