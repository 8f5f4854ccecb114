Option Strict On
Option Explicit On

Namespace Types

    ''' <summary>
    ''' Bei einer Transmation gibt es zwei unterschiedliche Aufdopplungskoordinaten. Die einen sind die WirkAufdopplungen, die nur rein wirken, daß Kantenanschläge
    ''' verschoben werden. Die anderen sind die echten Aufdopplungen (eine Art Puffer im Kopplungsfeld). Das Auf und Abdoppeln ist politisch unerwünscht. Daher muß die folgende
    ''' Datenstruktur eine Aufdopplung in eine Wirkaufdopplung umwandeln und eine überflüssige Wirkaufdopplung neutralisieren.
    ''' Baustelle: Transmationsproblem. Bei der Transmation auftreten. Wirkaufdopplung die im Punkt K1 und Schicht 1 wirken bezüglich des Programminternen Kopplungsfeldes.
    ''' Verschiebt man jedoch nur Kante Schicht 1, so bewegt man nur die ECHTE Aufdopplung. Daher muß man zum Punkt K1 bezüglich der ECHTEN Aufdopplung das gleiche Gegeneinander machen.
    ''' Dafür sollte man in der Tat eine eigene Datenstruktur schaffen.
    ''' </summary>
    Public NotInheritable Class TkopplungReparatur
        Implements ISimpleCloneable(Of TkopplungReparatur)

        'Entnommen aus tkopplungkoordinaten.aufd und tKopplungKoordinaten.iZwNr

        Private m_iPnr As Short
        ''' <summary>
        ''' m_iSnr is declared with (2), i.e. three elements, indices 0 to 2.
        ''' </summary>
        Private m_iSnr(2) As Short
        Private m_tKoord As New echtkoord

        Public Sub New()
            Utility.Initialize(Me.iSnr, 0S)
        End Sub

        Public Property iPnr() As Short
            Get
                Return Me.m_iPnr
            End Get
            Set(ByVal Value As Short)
                Me.m_iPnr = Value
            End Set
        End Property

        Public Property iSnr() As Short()
            Get
                Return Me.m_iSnr
            End Get
            Set(ByVal Value As Short())
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                ElseIf Me.m_iSnr.Length <> Value.Length Then
                    ' Exactly three elements are accepted; shorter or longer arrays are rejected
                    ' rather than truncated.
                    Throw New ArgumentOutOfRangeException("value")
                Else
                    Array.Copy(Value, Me.m_iSnr, Value.Length)
                End If
            End Set
        End Property

        Public Property tKoord() As echtkoord
            Get
                Return Me.m_tKoord
            End Get
            Set(ByVal Value As echtkoord)
                ' Stores the given reference, so the caller and this record then share the same
                ' echtkoord.
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                Else
                    Me.m_tKoord = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Unlike the coupling records it is built from, this class does not implement
        ''' ITransformable and has no byte form. Clone is the only way to copy it.
        ''' </summary>
        Public Function Clone() As TkopplungReparatur Implements ISimpleCloneable(Of TkopplungReparatur).Clone
            Dim res As New TkopplungReparatur
            res.iPnr = Me.iPnr
            Array.Copy(Me.iSnr, res.iSnr, Me.iSnr.Length)
            ' tKoord is cloned because the setter keeps references; assigning Me.tKoord would
            ' share it.
            res.tKoord = Me.tKoord.Clone

            Return res
        End Function

    End Class

End Namespace
