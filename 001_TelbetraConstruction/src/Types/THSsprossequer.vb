' Holds a record that mixes fixed-width FixedString texts, plain strings, Int16 and Boolean
' values, and four fixed-length arrays, and can copy itself. Each array is allocated by its
' declaration and prepared in the constructor. After that, setters first check that the length
' matches and then only copy elements, so each instance keeps the same four array objects. Clone
' builds a new instance, whose constructor sets up its own arrays, and copies into those. It uses
' Array.Copy for the Single arrays and Utility.Clone for the string arrays.
Imports Telbetra.Construction.Text

Namespace Types
  Public NotInheritable Class THSsprossequer
     Implements ISimpleCloneable(Of THSsprossequer)
#Region "Fields"
     Private m_bDickeBearbeitbar As Boolean
     Private m_iKenn As Int16
     ''' <summary>
     ''' The widths are 11 for profnr, 30 for sBez and 8 for sSkizze. Each setter keeps its own
     ''' field's width.
     ''' </summary>
     Private m_profnr As New FixedString(11)
     Private m_sBez As New FixedString(30)
     Private m_sSkizze As New FixedString(8)
     Private m_iPtrSprRi As Int16
     Private m_iZptr As Int16
     Private m_iZanz As Int16
     Private m_iBrCheck As Int16
     ''' <summary>
     ''' Upper bound 1 gives two Single entries, so eBrMinMax accepts only arrays of length 2.
     ''' </summary>
     Private m_eBrMinMax(1) As Single
     Private m_eZuBrZus As Single
     ''' <summary>
     ''' Upper bound 3 gives four entries. The same holds for m_sFormelDicke.
     ''' </summary>
     Private m_eDicke(3) As Single
     ''' <summary>
     ''' These three plain strings start as String.Empty and their setters refuse Nothing, so they
     ''' are never Nothing.
     ''' </summary>
     Private m_sArtNrVor As String = String.Empty
     Private m_sVersieg As String = String.Empty
     Private m_sDicht As String = String.Empty
     Private m_sFormelDicke(3) As String
     Private m_sDruckText(1) As String
#End Region ' Fields

#Region "Constructors/Destructors/Finalizers"
     Public Sub New()
        ' Prepares all four arrays. The second argument is 0.0F for the Single arrays and
        ' String.Empty for the string arrays.
        Utility.Initialize(Me.eBrMinMax, 0.0F)
        Utility.Initialize(Me.eDicke, 0.0F)
        Utility.Initialize(Me.sFormelDicke, String.Empty)
        Utility.Initialize(Me.sDruckText, String.Empty)
     End Sub ' New
#End Region ' Constructors/Destructors/Finalizers

#Region "Properties"
     Public Property bDickeBearbeitbar() As Boolean
        Get
           Return Me.m_bDickeBearbeitbar
        End Get
        Set(ByVal value As Boolean)
           Me.m_bDickeBearbeitbar = value
        End Set
     End Property ' bDickeBearbeitbar

     Public Property iKenn() As Int16
        Get
           Return Me.m_iKenn
        End Get
        Set(ByVal value As Int16)
           Me.m_iKenn = value
        End Set
     End Property ' iKenn

     Public Property profnr() As FixedString
        Get
           Return Me.m_profnr
        End Get
        Set(ByVal value As FixedString)
           If value Is Nothing Then
              Throw New ArgumentNullException("value")
           End If ' If value Is Nothing Then

           ' The length comes from the existing field, so profnr stays 11 wide.
           Me.m_profnr = New FixedString(Me.m_profnr.Length, value)
        End Set
     End Property ' profnr

     Public Property sBez() As FixedString
        Get
           Return Me.m_sBez
        End Get
        Set(ByVal value As FixedString)
           If value Is Nothing Then
              Throw New ArgumentNullException("value")
           End If ' If value Is Nothing Then

           Me.m_sBez = New FixedString(Me.m_sBez.Length, value)
        End Set
     End Property ' sBez

     Public Property sSkizze() As FixedString
        Get
           Return Me.m_sSkizze
        End Get
        Set(ByVal value As FixedString)
           If value Is Nothing Then
              Throw New ArgumentNullException("value")
           End If ' If value Is Nothing Then

           ' The same rule applies to sSkizze at width 8.
           Me.m_sSkizze = New FixedString(Me.m_sSkizze.Length, value)
        End Set
     End Property ' sSkizze

     Public Property iPtrSprRi() As Int16
        Get
           Return Me.m_iPtrSprRi
        End Get
        Set(ByVal value As Int16)
           Me.m_iPtrSprRi = value
        End Set
     End Property ' iPtrSprRi

     Public Property iZptr() As Int16
        Get
           Return Me.m_iZptr
        End Get
        Set(ByVal value As Int16)
           Me.m_iZptr = value
        End Set
     End Property ' iZptr

     Public Property iZanz() As Int16
        Get
           Return Me.m_iZanz
        End Get
        Set(ByVal value As Int16)
           Me.m_iZanz = value
        End Set
     End Property ' iZanz

     Public Property iBrCheck() As Int16
        Get
           Return Me.m_iBrCheck
        End Get
        Set(ByVal value As Int16)
           Me.m_iBrCheck = value
        End Set
     End Property ' iBrCheck

     Public Property eBrMinMax() As Single()
        Get
           ' Returns the internal array, so callers can change its elements without going through
           ' the setter's checks.
           Return Me.m_eBrMinMax
        End Get
        Set(ByVal value() As Single)
           If value Is Nothing Then
              Throw New ArgumentNullException("value")
           End If ' If value Is Nothing Then

           ' Example: assigning New Single() {1.0F, 2.0F, 3.0F} gives 2 <> 3 and throws, while a
           ' two-element array is copied in.
           If Me.m_eBrMinMax.Length <> value.Length Then
              Throw New ArgumentOutOfRangeException("value")
           End If ' If Me.m_eBrMinMax.Length <> value.Length Then

           Array.Copy(value, Me.m_eBrMinMax, value.Length)
        End Set
     End Property ' eBrMinMax

     Public Property eZuBrZus() As Single
        Get
           Return Me.m_eZuBrZus
        End Get
        Set(ByVal value As Single)
           Me.m_eZuBrZus = value
        End Set
     End Property ' eZuBrZus

     Public Property eDicke() As Single()
        Get
           Return Me.m_eDicke
        End Get
        Set(ByVal value() As Single)
           If value Is Nothing Then
              Throw New ArgumentNullException("value")
           End If ' If value Is Nothing Then

           ' Example: eDicke needs four elements, so a two-element array fails with 4 <> 2.
           If Me.m_eDicke.Length <> value.Length Then
              Throw New ArgumentOutOfRangeException("value")
           End If ' If Me.m_eDicke.Length <> value.Length Then

           ' Copying into the existing array keeps references handed out earlier in step with the
           ' new values.
           Array.Copy(value, Me.m_eDicke, value.Length)
        End Set
     End Property ' eDicke

     Public Property sArtNrVor() As String
        Get
           Return Me.m_sArtNrVor
        End Get
        Set(ByVal value As String)
           If value Is Nothing Then
              Throw New ArgumentNullException("value")
           End If ' If value Is Nothing Then

           Me.m_sArtNrVor = value
        End Set
     End Property ' sArtNrVor

     Public Property sVersieg() As String
        Get
           Return Me.m_sVersieg
        End Get
        Set(ByVal value As String)
           If value Is Nothing Then
              Throw New ArgumentNullException("value")
           End If ' If value Is Nothing Then

           Me.m_sVersieg = value
        End Set
     End Property ' sVersieg

     Public Property sDicht() As String
        Get
           Return Me.m_sDicht
        End Get
        Set(ByVal value As String)
           If value Is Nothing Then
              Throw New ArgumentNullException("value")
           End If ' If value Is Nothing Then

           Me.m_sDicht = value
        End Set
     End Property ' sDicht

     Public Property sFormelDicke() As String()
        Get
           Return Me.m_sFormelDicke
        End Get
        Set(ByVal value() As String)
           If value Is Nothing Then
              Throw New ArgumentNullException("value")
           End If ' If value Is Nothing Then

           ' sFormelDicke also needs exactly four entries, matching eDicke's length.
           If Me.m_sFormelDicke.Length <> value.Length Then
              Throw New ArgumentOutOfRangeException("value")
           End If ' If Me.m_sFormelDicke.Length <> value.Length Then

           Array.Copy(value, Me.m_sFormelDicke, value.Length)
        End Set
     End Property ' sFormelDicke

     Public Property sDruckText() As String()
        Get
           Return Me.m_sDruckText
        End Get
        Set(ByVal value() As String)
           If value Is Nothing Then
              Throw New ArgumentNullException("value")
           End If ' If value Is Nothing Then

           If Me.m_sDruckText.Length <> value.Length Then
              Throw New ArgumentOutOfRangeException("value")
           End If ' If Me.m_sDruckText.Length <> value.Length Then

           Array.Copy(value, Me.m_sDruckText, value.Length)
        End Set
     End Property ' sDruckText
#End Region ' Properties

#Region "Methods"
     Public Function Clone() As THSsprossequer Implements ISimpleCloneable(Of THSsprossequer).Clone
        Dim clonedVersion As New THSsprossequer
        clonedVersion.bDickeBearbeitbar = Me.bDickeBearbeitbar
        clonedVersion.iKenn = Me.iKenn
        ' Each FixedString is cloned and then rewrapped at its field's width by the setter.
        clonedVersion.profnr = Me.profnr.Clone
        clonedVersion.sBez = Me.sBez.Clone
        clonedVersion.sSkizze = Me.sSkizze.Clone
        clonedVersion.iPtrSprRi = Me.iPtrSprRi
        clonedVersion.iZptr = Me.iZptr
        clonedVersion.iZanz = Me.iZanz
        clonedVersion.iBrCheck = Me.iBrCheck
        ' Array.Copy writes into the arrays the clone's constructor already holds. Single is a
        ' value type, so the clone's entries do not follow later changes to the original.
        Array.Copy(Me.eBrMinMax, clonedVersion.eBrMinMax, Me.eBrMinMax.Length)
        clonedVersion.eZuBrZus = Me.eZuBrZus
        Array.Copy(Me.eDicke, clonedVersion.eDicke, Me.eDicke.Length)
        clonedVersion.sArtNrVor = Me.sArtNrVor
        clonedVersion.sVersieg = Me.sVersieg
        clonedVersion.sDicht = Me.sDicht
        ' The string arrays go through Utility.Clone instead, which also copies into arrays the
        ' clone already owns.
        Utility.Clone(Me.sFormelDicke, clonedVersion.sFormelDicke)
        Utility.Clone(Me.sDruckText, clonedVersion.sDruckText)
        Clone = clonedVersion
     End Function ' Clone
#End Region ' Methods
  End Class
End Namespace
