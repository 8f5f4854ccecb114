' Holds four Single values, four Short values, five String properties and a two-element String
' array, and Clone produces a copy of them. Every string field starts as String.Empty, and its
' setter throws on Nothing, so these properties never read as Nothing. The constructor passes sBez
' to Utility.Initialize before any caller can read it. Clone assigns scalars and strings directly
' and passes both sBez arrays to Utility.Clone.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class TJSbedienart
    Implements ISimpleCloneable(Of TJSbedienart)

#Region " Constructors "

    Public Sub New()
        MyBase.New()
        ' Elements of a new String array start as Nothing; this call passes String.Empty as the
        ' value for the two elements of sBez.
        Utility.Initialize(Me.sBez, String.Empty)
    End Sub

#End Region

#Region " Public Properties "

    Public Property eBrMax As Single

    Public Property eHoMax As Single

    Public Property eQmMax As Single

    Public Property eKorrMassBedienSeite As Single

    Public Property iBedienGrp As Short

    Public Property iBreiteSkizze As Short

    Public Property iHoeheSkizze As Short

    Public Property iLageSkizze As Short

    ''' <summary>
    ''' Starts as String.Empty and rejects Nothing in its setter. sKbez, sPreisFormel, sArtNr and
    ''' sArtNrFormel follow the same rule.
    ''' </summary>
    Private m_sSkizze As String = String.Empty
    Public Property sSkizze As String
        Get
            Return Me.m_sSkizze
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            Me.m_sSkizze = value
        End Set
    End Property

    Private m_sKbez As String = String.Empty
    Public Property sKbez As String
        Get
            Return Me.m_sKbez
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            Me.m_sKbez = value
        End Set
    End Property

    ''' <summary>
    ''' Length 2. The setter checks only the array itself and not its elements, so an array such as
    ''' {"a", Nothing} is accepted and copied as it stands.
    ''' </summary>
    Private m_sBez(1) As String
    Public Property sBez As String()
        Get
            Return Me.m_sBez
        End Get
        Set(value As String())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            ElseIf Me.m_sBez.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            Array.Copy(value, 0, Me.m_sBez, 0, value.Length)
        End Set
    End Property

    Private m_sPreisFormel As String = String.Empty
    Public Property sPreisFormel As String
        Get
            Return Me.m_sPreisFormel
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            Me.m_sPreisFormel = value
        End Set
    End Property

    Private m_sArtNr As String = String.Empty
    Public Property sArtNr As String
        Get
            Return Me.m_sArtNr
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            Me.m_sArtNr = value
        End Set
    End Property

    Private m_sArtNrFormel As String = String.Empty
    Public Property sArtNrFormel As String
        Get
            Return Me.m_sArtNrFormel
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            Me.m_sArtNrFormel = value
        End Set
    End Property

#End Region

#Region " ISimpleCloneable "

    Public Function Clone() As TJSbedienart Implements ISimpleCloneable(Of TJSbedienart).Clone
        Dim result As New TJSbedienart
        result.eBrMax = Me.eBrMax
        result.eHoMax = Me.eHoMax
        result.eQmMax = Me.eQmMax
        result.eKorrMassBedienSeite = Me.eKorrMassBedienSeite
        result.iBedienGrp = Me.iBedienGrp
        result.iBreiteSkizze = Me.iBreiteSkizze
        result.iHoeheSkizze = Me.iHoeheSkizze
        result.iLageSkizze = Me.iLageSkizze
        ' Strings are immutable, so sharing the reference gives a full copy. Assigning through the
        ' setters also keeps the rule against Nothing.
        result.sSkizze = Me.sSkizze
        result.sKbez = Me.sKbez
        ' The new instance keeps its own sBez array even after this call, because the sBez setter
        ' copies values in and never swaps the array.
        Utility.Clone(Me.sBez, result.sBez)
        result.sPreisFormel = Me.sPreisFormel
        result.sArtNr = Me.sArtNr
        result.sArtNrFormel = Me.sArtNrFormel
        Return result
    End Function

#End Region

End Class
End Namespace
