' Holds one system entry as a plain mutable record: width and height limits, a maximum area, four
' correction values, a handle difference, grouping codes, two short texts, two long texts, a price
' formula, an article number and its formula. The array fields get their fixed lengths where they
' are declared, and no code here ever replaces those arrays. The array setters check for Nothing
' and for length, then copy element by element into the existing array. The getters hand out the
' live arrays, so callers can edit elements in place. Clone relies on that to fill a fresh
' instance, so the copy shares no array with its source.
Option Strict On
Option Explicit On

Namespace Types

    ''' <summary>
    ''' Enthält Informationen zu einer jalousie system item ausf für TJS ausf.
    ''' </summary>
    Public NotInheritable Class TJSsystemausf
        Implements ISimpleCloneable(Of TJSsystemausf)

        ''' <summary>
        ''' Minimum und Maximum Breite [mm]
        ''' </summary>
        Private m_eBrGrz(1) As Single

        ''' <summary>
        ''' Minimum und Maximum Höhe [mm]
        ''' </summary>
        Private m_eHoGrz(1) As Single

        ''' <summary>
        ''' Maximales Quadratmaß [m²]
        ''' </summary>
        Private m_eQmMax As Single

        ''' <summary>
        ''' Korrekturmaße
        ''' </summary>
        Private m_eKorrMass(3) As Single

        ''' <summary>
        ''' Differenzmaß Griff 
        ''' </summary>
        Private m_eDiffGriff As Single

        ''' <summary>
        ''' Verkaufseinheit Basis (1,3,5,6,10 [Stk]) (VALUES?)
        ''' </summary>
        Private m_iVermBasis As Short

        ''' <summary>
        ''' Systemgruppe (0..6)
        ''' </summary>
        Private m_iSystemGrp As Short

        ''' <summary>
        ''' Schraffurart (0..2) (VALUES?)
        ''' </summary>
        Private m_iSchraffur As Short

        ''' <summary>
        ''' Skizzenname (max 8 Zeichen)
        ''' </summary>
        Private m_sSkizze As String = String.Empty

        ''' <summary>
        ''' Kurzbezeichnung (max 8 Zeichen)
        ''' </summary>
        Private m_sKbez As String = String.Empty

        ''' <summary>
        ''' Langbezeichnungen (Even=Links/Hori, Odd=Rechts/Vert) (max 80 Zeichen)
        ''' </summary>
        Private m_sBez(1) As String

        ''' <summary>
        ''' Preisformel
        ''' </summary>
        Private m_sPreisFormel As String = String.Empty

        ''' <summary>
        ''' Artikelnummer
        ''' </summary>
        Private m_sArtNr As String = String.Empty

        ''' <summary>
        ''' Formel "Artikelnummer"
        ''' </summary>
        Private m_sArtNrFormel As String = String.Empty

        ''' <summary>
        ''' Each array already has its declared size: two width limits, two height limits, four
        ''' corrections and two long texts. Initialize is given each array together with a start
        ''' value of the matching type.
        ''' </summary>
        Public Sub New()
            Initialize(eBrGrz, CType(0, Single))
            Initialize(eHoGrz, CType(0, Single))
            Initialize(eKorrMass, CType(0, Single))
            ' A new VB String array holds Nothing in every slot. Here the two long texts get
            ' String.Empty instead, like the scalar string fields, whose setters refuse Nothing.
            Initialize(sBez, String.Empty)
        End Sub

        ''' <summary>
        ''' Minimum und Maximum Breite [mm]
        ''' </summary>
        <CLSCompliant(False)>
        Public Property eBrGrz() As Single()
            Get
                ' Returns the field itself, not a copy. Writing eBrGrz(1) through this getter
                ' changes this instance directly, and Clone writes into other.eBrGrz the same way.
                Return m_eBrGrz
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' The length check keeps the array at its declared two elements. A three-element
                ' array, for example, throws here instead of replacing the field, so code indexing
                ' 0 and 1 stays valid.
                If (m_eBrGrz.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Copies the values into the existing array instead of storing the caller's
                ' reference, so later edits to the caller's array do not reach this instance.
                Array.Copy(value, m_eBrGrz, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Minimum und Maximum Höhe [mm]
        ''' </summary>
        <CLSCompliant(False)>
        Public Property eHoGrz() As Single()
            Get
                Return m_eHoGrz
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Two elements are required, exactly as for the width limits.
                If (m_eHoGrz.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_eHoGrz, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Maximales Quadratmaß [m²]
        ''' </summary>
        Public Property eQmMax() As Single
            Get
                Return m_eQmMax
            End Get
            Set(ByVal value As Single)
                m_eQmMax = value
            End Set
        End Property

        ''' <summary>
        ''' Korrekturmaße
        ''' </summary>
        <CLSCompliant(False)>
        Public Property eKorrMass() As Single()
            Get
                Return m_eKorrMass
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' The correction array must keep its four elements; any other length throws and
                ' leaves the current values unchanged.
                If (m_eKorrMass.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_eKorrMass, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Differenzmaß Griff 
        ''' </summary>
        Public Property eDiffGriff() As Single
            Get
                Return m_eDiffGriff
            End Get
            Set(ByVal value As Single)
                m_eDiffGriff = value
            End Set
        End Property

        ''' <summary>
        ''' Verkaufseinheit Basis (1,3,5,6,10 [Stk]) (VALUES?)
        ''' </summary>
        Public Property iVermBasis() As Short
            Get
                Return m_iVermBasis
            End Get
            Set(ByVal value As Short)
                m_iVermBasis = value
            End Set
        End Property

        ''' <summary>
        ''' Systemgruppe (0..6)
        ''' </summary>
        Public Property iSystemGrp() As Short
            Get
                Return m_iSystemGrp
            End Get
            Set(ByVal value As Short)
                m_iSystemGrp = value
            End Set
        End Property

        ''' <summary>
        ''' Schraffurart (0..2) (VALUES?)
        ''' </summary>
        Public Property iSchraffur() As Short
            Get
                Return m_iSchraffur
            End Get
            Set(ByVal value As Short)
                m_iSchraffur = value
            End Set
        End Property

        ''' <summary>
        ''' Skizzenname (max 8 Zeichen)
        ''' </summary>
        Public Property sSkizze() As String
            Get
                Return m_sSkizze
            End Get
            Set(ByVal value As String)
                ' Nothing is refused, so the string fields never hold Nothing. Any other string,
                ' including an empty one, is stored as given.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sSkizze = value
            End Set
        End Property

        ''' <summary>
        ''' Kurzbezeichnung (max 8 Zeichen)
        ''' </summary>
        Public Property sKbez() As String
            Get
                Return m_sKbez
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sKbez = value
            End Set
        End Property

        ''' <summary>
        ''' Langbezeichnungen (Even=Links/Hori, Odd=Rechts/Vert) (max 80 Zeichen)
        ''' </summary>
        Public Property sBez() As String()
            Get
                Return m_sBez
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' The setter checks only the array itself and its length of two. An element that
                ' is Nothing is copied in as it is.
                If (m_sBez.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sBez, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Preisformel
        ''' </summary>
        Public Property sPreisFormel() As String
            Get
                Return m_sPreisFormel
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sPreisFormel = value
            End Set
        End Property

        ''' <summary>
        ''' Artikelnummer
        ''' </summary>
        Public Property sArtNr() As String
            Get
                Return m_sArtNr
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sArtNr = value
            End Set
        End Property

        ''' <summary>
        ''' Formel "Artikelnummer"
        ''' </summary>
        Public Property sArtNrFormel() As String
            Get
                Return m_sArtNrFormel
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sArtNrFormel = value
            End Set
        End Property

        ''' <summary>
        ''' The new instance's constructor has already created and filled its arrays. Every value is
        ''' then overwritten with this instance's values.
        ''' </summary>
        Public Function Clone() As TJSsystemausf Implements ISimpleCloneable(Of TJSsystemausf).Clone
            Dim other As New TJSsystemausf()
            ' Writes into the target through its getter, which returns the target's own array. No
            ' setter and no length check run here, and both arrays have two elements by
            ' construction.
            Array.Copy(eBrGrz, other.eBrGrz, eBrGrz.Length)
            Array.Copy(eHoGrz, other.eHoGrz, eHoGrz.Length)
            other.eQmMax = eQmMax
            Array.Copy(eKorrMass, other.eKorrMass, eKorrMass.Length)
            other.eDiffGriff = eDiffGriff
            other.iVermBasis = iVermBasis
            other.iSystemGrp = iSystemGrp
            other.iSchraffur = iSchraffur
            ' Strings are assigned by reference. Because .NET strings are immutable, the copy can
            ' still be changed without affecting the source.
            other.sSkizze = sSkizze
            other.sKbez = sKbez
            ' The long texts go through Utility.Clone with the source and target arrays, while the
            ' numeric arrays use Array.Copy directly.
            Utility.Clone(sBez, other.sBez)
            other.sPreisFormel = sPreisFormel
            other.sArtNr = sArtNr
            other.sArtNrFormel = sArtNrFormel
            Return other
        End Function

    End Class

End Namespace
