Imports Telbetra.Framework

Namespace Types
''' <summary>
''' Zu vergleichende Datei bei der Positionieren eines Profils
''' </summary>
''' <remarks>Aufgrund der Abfolge(Sprossen etc) ist es hierbei wichtig dass die iFixNr
''' aus der Datei Fix__ zugewiesen wird. Und somit nicht darf sie nicht konstruiert 
''' sein(äußeres Profil ist immer das erste Profil was konstruiert wird und enthält
''' somit den Index=0 für das äußerste Profil
''' </remarks>
Public NotInheritable Class ZuVergleichendeDateien
    Implements ISimpleCloneable(Of ZuVergleichendeDateien)

    ''' <summary>
    ''' New Boolean(2) gives three flags, indices 0 to 2. The setter only accepts arrays of exactly
    ''' that length.
    ''' </summary>
    Private m_bIstDa As Boolean() = New Boolean(2) {}
    Private m_sEndung As String = String.Empty

    Sub New()
        Call Utility.Initialize(bIstDa, False)
    End Sub

    Public Property bIstDa As Boolean()
        Get
            Return m_bIstDa
        End Get
        Set(value As Boolean())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_bIstDa.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' Copies the values, so the caller's array stays separate from this object.
            Array.Copy(value, m_bIstDa, value.Length)
        End Set
    End Property

    '''<summary>Extension wie zB ".Spr" für die jeweiligen Dateien</summary>
    Public Property sEndung As String
        Get
            Return m_sEndung
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sEndung = value
        End Set
    End Property

    ''' <summary>
    ''' Klon erzeugen und selbigen zurückliefern
    ''' </summary>
    Public Function Clone() As ZuVergleichendeDateien Implements ISimpleCloneable(Of ZuVergleichendeDateien).Clone
        Dim copy As New ZuVergleichendeDateien()
        ' The clone gets its own flag array, and changes to one object's flags do not affect the
        ' other.
        Array.Copy(bIstDa, copy.bIstDa, bIstDa.Length)
        ' Sharing the string is enough because .NET strings cannot be changed.
        copy.sEndung = sEndung
        Return copy
    End Function

End Class
End Namespace
