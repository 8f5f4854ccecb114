' Holds one record of fixed-width text fields, Single values, two fixed-size arrays and two
' FixedStringCollection values, and makes independent copies of it through Clone. The constructor
' gives both arrays their start values. After that, the setters keep each array at its declared
' size and rebuild each FixedString at the length its field was created with. Clone builds a fresh
' instance and pushes every value through those same setters, or into the fresh arrays, so the
' copy's widths and array sizes come from its own constructor.
Option Strict On
Option Explicit On
Option Infer Off 

Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class THSwinkelschiene
        Implements ISimpleCloneable(Of THSwinkelschiene)

#Region "Memberdeklarationen"

        ''' <summary>
        ''' Each FixedString field fixes its length here, and the setters read it back through
        ''' Length, so changing a number here changes the width every later assignment is rebuilt
        ''' to.
        ''' </summary>
        Private m_profnr As New FixedString(11)
        Private m_sBez As New FixedString(30)
        Private m_breite As Single
        Private m_ebld As Single
        ''' <summary>
        ''' masskorr(2) declares upper bound 2, so the array holds three elements; sDruckText(1)
        ''' likewise holds two.
        ''' </summary>
        Private m_masskorr(2) As Single
        Private m_masskorrPf As New FixedString(5)
        Private m_sArtNrEndkappe As New FixedString(20)
        Private m_ePreisEndkappe As Single
        ''' <summary>
        ''' Unlike the FixedString fields, the two FixedStringCollection fields are replaced by
        ''' reference in their setters, so an assigned collection is the caller's own object.
        ''' </summary>
        Private m_sAktivEndkappe As New FixedStringCollection(3, 1)
        Private m_sArtNrEndhalter As New FixedString(20)
        Private m_ePreisEndhalter As Single
        Private m_sAktivEndhalter As New FixedStringCollection(3, 1)
        Private m_sDruckText(1) As String

#End Region

#Region "Methoden"

        ''' <summary>
        ''' Passes masskorr to Utility.Initialize with 0 and sDruckText with String.Empty; without
        ''' the second call the String array's elements would stay Nothing, as VB leaves new
        ''' reference-type array elements.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Of Single)(masskorr, 0)
            Utility.Initialize(Of String)(sDruckText, String.Empty)
        End Sub

#End Region

#Region "Eigenschaften"

        Public Property profnr() As FixedString
            Get
                Return m_profnr
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Rebuilds the value at the field's current length (11 here) instead of storing
                ' the caller's object, so the stored FixedString is always a new one built with
                ' that length.
                m_profnr = New FixedString(m_profnr.Length, value)
            End Set
        End Property

        Public Property sBez() As FixedString
            Get
                Return m_sBez
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBez = New FixedString(m_sBez.Length, value)
            End Set
        End Property

        Public Property breite() As Single
            Get
                Return m_breite
            End Get
            Set(ByVal value As Single)
                m_breite = value
            End Set
        End Property

        Public Property ebld() As Single
            Get
                Return m_ebld
            End Get
            Set(ByVal value As Single)
                m_ebld = value
            End Set
        End Property

        Public Property masskorr() As Single()
            Get
                ' Returns the internal array itself, so writing masskorr(i) through the getter
                ' changes this instance; Clone relies on this to fill the copy's array.
                Return m_masskorr
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The size is fixed: a two- or four-element array throws
                ' ArgumentOutOfRangeException, while a three-element one has its values copied
                ' into the existing array rather than replacing it.
                If m_masskorr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_masskorr, value.Length)
            End Set
        End Property

        Public Property masskorrPf() As FixedString
            Get
                Return m_masskorrPf
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_masskorrPf = New FixedString(m_masskorrPf.Length, value)
            End Set
        End Property

        Public Property sArtNrEndkappe() As FixedString
            Get
                Return m_sArtNrEndkappe
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sArtNrEndkappe = New FixedString(m_sArtNrEndkappe.Length, value)
            End Set
        End Property

        Public Property ePreisEndkappe() As Single
            Get
                Return m_ePreisEndkappe
            End Get
            Set(ByVal value As Single)
                m_ePreisEndkappe = value
            End Set
        End Property

        Public Property sAktivEndkappe() As FixedStringCollection
            Get
                Return m_sAktivEndkappe
            End Get
            Set(ByVal value As FixedStringCollection)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sAktivEndkappe = value
            End Set
        End Property

        Public Property sArtNrEndhalter() As FixedString
            Get
                Return m_sArtNrEndhalter
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sArtNrEndhalter = New FixedString(m_sArtNrEndhalter.Length, value)
            End Set
        End Property

        Public Property ePreisEndhalter() As Single
            Get
                Return m_ePreisEndhalter
            End Get
            Set(ByVal value As Single)
                m_ePreisEndhalter = value
            End Set
        End Property

        Public Property sAktivEndhalter() As FixedStringCollection
            Get
                Return m_sAktivEndhalter
            End Get
            Set(ByVal value As FixedStringCollection)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sAktivEndhalter = value
            End Set
        End Property

        Public Property sDruckText() As String()
            Get
                Return m_sDruckText
            End Get
            Set(ByVal value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Same rule as masskorr: only a two-element array is accepted, and its entries are
                ' copied into the existing array.
                If m_sDruckText.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sDruckText, value.Length)
            End Set
        End Property


#End Region

#Region "ISimpleCloneable(Of THSwinkelschiene) Member"

        ''' <summary>
        ''' The FixedString and FixedStringCollection values are cloned before assignment, so the
        ''' setters receive objects not held by this instance.
        ''' </summary>
        Public Function Clone() As THSwinkelschiene Implements ISimpleCloneable(Of THSwinkelschiene).Clone
            Dim copy As New THSwinkelschiene
            copy.profnr = profnr.Clone
            copy.sBez = sBez.Clone
            copy.breite = breite
            copy.ebld = ebld
            ' copy.masskorr returns the new instance's own array, so the three values land in it
            ' without going through the setter.
            Array.Copy(masskorr, copy.masskorr, Me.masskorr.Length)
            copy.masskorrPf = masskorrPf.Clone
            copy.sArtNrEndkappe = sArtNrEndkappe.Clone
            copy.ePreisEndkappe = ePreisEndkappe
            copy.sAktivEndkappe = sAktivEndkappe.Clone
            copy.sArtNrEndhalter = sArtNrEndhalter.Clone
            copy.ePreisEndhalter = ePreisEndhalter
            copy.sAktivEndhalter = sAktivEndhalter.Clone
            ' The print texts go to Utility.Clone with the copy's own two-element array as target.
            Utility.Clone(sDruckText, copy.sDruckText)

            Return copy
        End Function

#End Region

    End Class

End Namespace
