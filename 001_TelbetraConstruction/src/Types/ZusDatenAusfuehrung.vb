Imports Telbetra.Framework

Namespace Types
''' <summary>Enthält die aktuell festgelegten zusätzlichen Profilinformationen zum Rahmenprofil </summary>
''' <remarks>Wird als Zwischenspeicher verwendet bis die Daten in den Justler geschrieben wurden. 
'''         Siehe dazu auch Module "Bu_Memory" für die einzelnen Additive. (Der Id-Nr kann daher durch
'''         Änderungen in Justler abweichen. (Ident-Nr nur in diesem Module solange interprätiert. Falls
'''         von anderer Seite aus darauf zugegriffen werden sollte entspricht die ident-nr. dem, was in 
'''         Justler gerade aktuell ist.)</remarks>
Public NotInheritable Class ZusDatenAusfuehrung
    Implements ISimpleCloneable(Of ZusDatenAusfuehrung)

    ''' <summary>
    ''' No default and no check in the setter. A new instance holds ChrW(0) until a value is set.
    ''' </summary>
    Private m_sProfArt As Char
    ''' <summary>
    ''' The string fields start empty, and their setters reject Nothing. So the string properties
    ''' never return Nothing.
    ''' </summary>
    Private m_sProfNr As String = String.Empty
    Private m_iAusfNr As Short
    Private m_sAusf As String = String.Empty
    Private m_sAusfText As String = String.Empty
    ''' <summary>
    ''' Starts with its own instance, and the setter rejects Nothing. Clone can therefore call
    ''' tAusf.Clone without a null check.
    ''' </summary>
    Private m_tAusf As New DatenAusfuehrung

    ''' <summary>
    ''' Enthält die Profilart H R oder F
    ''' </summary>
    Public Property sProfArt As Char
        Get
            Return m_sProfArt
        End Get
        Set(value As Char)
            m_sProfArt = value
        End Set
    End Property
    ''' <summary>
    ''' Enthält die Profilnr des Rahmens Bx___
    ''' </summary>
    Public Property sProfNr As String
        Get
            Return m_sProfNr
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sProfNr = value
        End Set
    End Property
    ''' <summary>
    ''' Enthält die Ausführungsnummer des Rahmens
    ''' </summary>
    Public Property iAusfNr As Short
        Get
            Return m_iAusfNr
        End Get
        Set(value As Short)
            m_iAusfNr = value
        End Set
    End Property
    ''' <summary>
    ''' Enthält die Ausführung des Profils z.b. H___0601 oder R___0602
    ''' </summary>
    Public Property sAusf As String
        Get
            Return m_sAusf
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sAusf = value
        End Set
    End Property
    ''' <summary>
    ''' Enthält den Text der Ausführung H___0601 oder R___0602
    ''' </summary>
    Public Property sAusfText As String
        Get
            Return m_sAusfText
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sAusfText = value
        End Set
    End Property
    ''' <summary>
    ''' Enthält die Dateien Bx___H bzw R oder ___0
    ''' </summary>
    Public Property tAusf As DatenAusfuehrung
        Get
            Return m_tAusf
        End Get
        Set(value As DatenAusfuehrung)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Stores the reference as given, so the caller's DatenAusfuehrung stays shared with
            ' this object.
            m_tAusf = value
        End Set
    End Property

    ''' <summary>
    ''' The strings are shared, which is harmless since they cannot change. tAusf is cloned, so the
    ''' copy's details are separate from the original.
    ''' </summary>
    Public Function Clone() As ZusDatenAusfuehrung Implements ISimpleCloneable(Of ZusDatenAusfuehrung).Clone
        Return New ZusDatenAusfuehrung With {
                .sProfArt = Me.sProfArt,
                .sProfNr = Me.sProfNr,
                .iAusfNr = Me.iAusfNr,
                .sAusf = Me.sAusf,
                .sAusfText = Me.sAusfText,
                .tAusf = Me.tAusf.Clone
            }
    End Function

End Class
End Namespace
