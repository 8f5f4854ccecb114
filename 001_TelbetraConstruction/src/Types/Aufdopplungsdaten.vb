Namespace Types

    ''' <summary>
    ''' Allgemeine Aufdopplungsdaten eines Fensters.
    ''' </summary>
    Public NotInheritable Class Aufdopplungsdaten
        Implements ISimpleCloneable(Of Aufdopplungsdaten)

        ''' <summary>
        ''' New Single(2) gives three elements, indices 0 to 2, one per point P1 to P3.
        ''' </summary>
        Private m_ePx As Single() = New Single(2) {}
        Private m_ePy As Single() = New Single(2) {}
        Private m_sKurs As String = String.Empty

        Public Sub New()
            Utility.Initialize(Me.ePx, 0.0F)
            Utility.Initialize(Me.ePy, 0.0F)
        End Sub

        ''' <summary>
        ''' Delta x der Punkte P1-P3 zur Konturberechnung.
        ''' </summary>
        Public Property ePx As Single()
            Get
                ' Returns the internal array itself; writing an element through it changes this
                ' object.
                Return m_ePx
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Only arrays with exactly three elements are accepted. The values are copied into
                ' the existing array, so the caller's array is not kept and the reference handed
                ' out by the getter stays the same.
                If m_ePx.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_ePx, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Delta y der Punkte P1-P3 zur Konturberechnung.
        ''' </summary>
        Public Property ePy As Single()
            Get
                Return m_ePy
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_ePy.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_ePy, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Aufdopplungsverbindung.
        ''' 0=Stumpf
        ''' 1=Gehrung
        ''' 2=Hammerkopf bzw. Verkürzung
        ''' kann größer sein je nach Profilstatus
        ''' </summary>
        Public Property iVerbSnr As Short

        ''' <summary>
        ''' Gehrungsverbindung vorhanden.
        ''' </summary>
        Public Property bGehrung As Boolean

        ''' <summary>
        ''' Ist der Winkel zwischen 90 und 180 Grad bestehen unter Umständen Probleme bei 
        ''' der Berechnung im Segment-Modul.
        ''' </summary>
        Public Property bOfwGr180 As Boolean

        ''' <summary>
        ''' Füllung des Ofw Profils.
        ''' </summary>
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

#Region "ISimpleCloneable(Of Aufdopplungsdaten) Member"
        Public Function Clone() As Aufdopplungsdaten Implements ISimpleCloneable(Of Aufdopplungsdaten).Clone
            Dim result As New Aufdopplungsdaten
            ' Copies element by element into the new object's own arrays, so the clone shares no
            ' array with the original.
            Array.Copy(Me.ePx, result.ePx, Me.ePx.Length)
            Array.Copy(Me.ePy, result.ePy, Me.ePy.Length)
            result.iVerbSnr = Me.iVerbSnr
            result.bGehrung = Me.bGehrung
            result.bOfwGr180 = Me.bOfwGr180
            ' sKurs can be shared because strings are immutable.
            result.sKurs = Me.sKurs
            Return result
        End Function
#End Region

    End Class
End Namespace
