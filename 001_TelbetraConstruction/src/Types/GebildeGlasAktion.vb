' Holds a mutable record of a two-slot punkt array, a Single, a two-slot Short array, three Short
' numbers, a two-slot Boolean array and a String, and copies it into a new instance through Clone.
' The constructor hands each array to Utility.Initialize. After that the arrays are never
' replaced, only overwritten by setters that check for Nothing and an exact length of two. The
' String starts empty and cannot be set to Nothing. Clone fills a fresh instance member by member.
Imports Telbetra.Construction.Gateways

Namespace Types

    Public NotInheritable Class GebildeGlasAktion
        Implements ISimpleCloneable(Of GebildeGlasAktion)

        ''' <summary>
        ''' Holds two slots, indices 0 and 1, as do m_iVbSnr and m_bAusSchnitt, so the same index
        ''' works for each of the three arrays.
        ''' </summary>
        Private m_tAchse As punkt() = New punkt(1) {}
        Private m_eRadius As Single
        Private m_iVbSnr As Short() = New Short(1) {}
        Private m_iPtrAkt As Short
        Private m_iSprNr As Short
        Private m_iKorbNr As Short
        Private m_bAusSchnitt As Boolean() = New Boolean(1) {}
        Private m_sKurs As String = String.Empty

        Public Sub New()
            ' The punkt array is passed without a fill value, the Short and Boolean arrays with 0S
            ' and False.
            Utility.Initialize(Of punkt)(tAchse)
            Utility.Initialize(Of Short)(iVbSnr, 0S)
            Utility.Initialize(Of Boolean)(bAusSchnitt, False)
        End Sub

        Public Property tAchse As punkt()
            Get
                Return m_tAchse
            End Get
            Set(value As punkt())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' An array of any length other than two raises ArgumentOutOfRangeException before
                ' anything is copied, so a failed assignment leaves the old points in place.
                If m_tAchse.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_tAchse, value.Length)
            End Set
        End Property

        Public Property eRadius As Single
            Get
                Return m_eRadius
            End Get
            Set(value As Single)
                m_eRadius = value
            End Set
        End Property

        Public Property iVbSnr As Short()
            Get
                Return m_iVbSnr
            End Get
            Set(value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iVbSnr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iVbSnr, value.Length)
            End Set
        End Property

        Public Property iPtrAkt As Short
            Get
                Return m_iPtrAkt
            End Get
            Set(value As Short)
                m_iPtrAkt = value
            End Set
        End Property

        Public Property iSprNr As Short
            Get
                Return m_iSprNr
            End Get
            Set(value As Short)
                m_iSprNr = value
            End Set
        End Property

        Public Property iKorbNr As Short
            Get
                Return m_iKorbNr
            End Get
            Set(value As Short)
                m_iKorbNr = value
            End Set
        End Property

        Public Property bAusSchnitt As Boolean()
            Get
                Return m_bAusSchnitt
            End Get
            Set(value As Boolean())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_bAusSchnitt.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_bAusSchnitt, value.Length)
            End Set
        End Property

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

#Region "Implementation of ISimpleCloneable(Of GebildeGlasAktion)"

        Public Function Clone() As GebildeGlasAktion Implements ISimpleCloneable(Of GebildeGlasAktion).Clone

            Dim copy As New GebildeGlasAktion()
            With copy

                ' Unlike GebildeAktion, this punkt array is copied with Array.Copy into the copy's
                ' own two-slot array rather than through Utility.Clone.
                Array.Copy(tAchse, .tAchse, tAchse.Length)

                .eRadius = eRadius

                Array.Copy(iVbSnr, .iVbSnr, iVbSnr.Length)

                .iPtrAkt = iPtrAkt
                .iSprNr = iSprNr
                .iKorbNr = iKorbNr

                ' Both flags land in the copy's own array, so changing copy.bAusSchnitt(1)
                ' afterwards leaves this object's flags as they were.
                Array.Copy(bAusSchnitt, .bAusSchnitt, bAusSchnitt.Length)

                ' Assigned last through the null-checking setter, which cannot throw here because
                ' sKurs is never Nothing.
                .sKurs = sKurs

            End With

            Return copy

        End Function

#End Region

    End Class

End Namespace
