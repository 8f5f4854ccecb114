' Carries record numbers, counters and two three-slot string arrays, one for paths and one for
' order numbers. The arrays are created once per instance and never replaced. The getters hand out
' the live arrays and the setters copy into them, so a caller can edit single slots in place.
' Clone copies the scalar properties and then calls Utility.Clone with the new instance's own
' arrays as targets.
Namespace Types

    ''' <summary>
    ''' Enthält sämtliche Pfade, Aufträge und Miscellaneous Daten.
    ''' </summary>
    Public NotInheritable Class VergleichsDaten
        Implements ISimpleCloneable(Of VergleichsDaten)

        Public Property lSatzNrVgl As Integer

        Public Property lSatzNrNeu As Integer

        Public Property bKopfMitSatzNrAusgeben As Boolean

        ''' <summary>
        ''' HGT,BGT,..., RGT        /gefunden als 'Position'
        ''' </summary>
        Public Property iAnzPos As Short

        ''' <summary>
        ''' gefunden als "#IND,"
        ''' </summary>
        Public Property iPosind As Short

        ''' <summary>
        ''' 'CMD','TXT','GLC'      /gefunden als 'Datenzeilen'
        ''' </summary>
        Public Property iAnzDat As Short

        Public Property iAnz94 As Short

        ''' <summary>
        ''' Dim (2) gives indices 0 to 2, so each array holds three entries; the setters below
        ''' depend on that length.
        ''' </summary>
        Private m_sPfad(2) As String
        Private m_sAuftrNr(2) As String

        ''' <summary>
        ''' Both arrays already exist here because field initializers run before the constructor
        ''' body; Utility.Initialize gets String.Empty as their start value.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(sPfad, String.Empty)
            Utility.Initialize(sAuftrNr, String.Empty)
        End Sub

        Public Property sPfad As String()
            Get
                Return m_sPfad
            End Get
            Set(value As String())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Only a three-element array is accepted. For example, a two-element array throws
                ' ArgumentOutOfRangeException and leaves the stored values unchanged.
                If m_sPfad.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_sPfad, value.Length)
            End Set
        End Property

        Public Property sAuftrNr As String()
            Get
                Return m_sAuftrNr
            End Get
            Set(value As String())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_sAuftrNr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_sAuftrNr, value.Length)
            End Set
        End Property

        Public Function Clone() As VergleichsDaten Implements ISimpleCloneable(Of VergleichsDaten).Clone
            Dim t As New VergleichsDaten
            t.lSatzNrVgl = lSatzNrVgl
            t.lSatzNrNeu = lSatzNrNeu
            t.bKopfMitSatzNrAusgeben = bKopfMitSatzNrAusgeben
            t.iAnzPos = iAnzPos
            t.iPosind = iPosind
            t.iAnzDat = iAnzDat
            t.iAnz94 = iAnz94
            Utility.Clone(sPfad, t.sPfad)
            Utility.Clone(sAuftrNr, t.sAuftrNr)
            Return t
        End Function
    End Class

End Namespace
