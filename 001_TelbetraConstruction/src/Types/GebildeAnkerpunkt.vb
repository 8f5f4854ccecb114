' Holds a small mutable record of four Singles, two scalar Shorts, one flag and two fixed Short
' arrays of three and two slots, and copies it into a new instance through Clone. The scalars are
' plain get/set pairs. Each array is allocated once and filled by the constructor through
' Utility.Initialize with 0S. After that it is only written into by a setter that checks for
' Nothing and a matching length. Clone copies values into the fresh instance's own arrays, so
' source and copy never share an array.
Imports Telbetra.Construction.Gateways

Namespace Types

    Public NotInheritable Class GebildeAnkerpunkt
        Implements ISimpleCloneable(Of GebildeAnkerpunkt)

        Private m_eRelX As Single
        Private m_eRelY As Single
        Private m_ex As Single
        Private m_ey As Single
        Private m_iMassBestimmt As Short
        Private m_bKlinkschnitt As Boolean
        Private m_iAnzAkt As Short
        ''' <summary>
        ''' Holds three slots (indices 0 to 2), while m_iSchnittMitAkt below has only two (0 and 1),
        ''' so an array fitting one setter is rejected by the other.
        ''' </summary>
        Private m_iBetAkt As Short() = New Short(2) {}
        Private m_iSchnittMitAkt As Short() = New Short(1) {}

        Public Sub New()
            ' The field initializers have already run, so both arrays exist with their final
            ' lengths when they reach Utility.Initialize.
            Utility.Initialize(Of Short)(iBetAkt, 0S)
            Utility.Initialize(Of Short)(iSchnittMitAkt, 0S)
        End Sub

        Public Property eRelX As Single
            Get
                Return m_eRelX
            End Get
            Set(value As Single)
                m_eRelX = value
            End Set
        End Property

        Public Property eRelY As Single
            Get
                Return m_eRelY
            End Get
            Set(value As Single)
                m_eRelY = value
            End Set
        End Property

        Public Property ex As Single
            Get
                Return m_ex
            End Get
            Set(value As Single)
                m_ex = value
            End Set
        End Property

        Public Property ey As Single
            Get
                Return m_ey
            End Get
            Set(value As Single)
                m_ey = value
            End Set
        End Property

        Public Property iMassBestimmt As Short
            Get
                Return m_iMassBestimmt
            End Get
            Set(value As Short)
                m_iMassBestimmt = value
            End Set
        End Property

        Public Property bKlinkschnitt As Boolean
            Get
                Return m_bKlinkschnitt
            End Get
            Set(value As Boolean)
                m_bKlinkschnitt = value
            End Set
        End Property

        Public Property iAnzAkt As Short
            Get
                Return m_iAnzAkt
            End Get
            Set(value As Short)
                m_iAnzAkt = value
            End Set
        End Property

        Public Property iBetAkt As Short()
            Get
                Return m_iBetAkt
            End Get
            Set(value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' A two-element array is rejected here with ArgumentOutOfRangeException, because
                ' the length must equal 3 exactly.
                If m_iBetAkt.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Values are copied into the existing array, so a reference returned earlier by
                ' the getter keeps reflecting this object.
                Array.Copy(value, m_iBetAkt, value.Length)
            End Set
        End Property

        Public Property iSchnittMitAkt As Short()
            Get
                Return m_iSchnittMitAkt
            End Get
            Set(value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iSchnittMitAkt.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iSchnittMitAkt, value.Length)
            End Set
        End Property

#Region "Implementation of ISimpleCloneable(Of GebildeAnkerpunkt)"

        Public Function Clone() As GebildeAnkerpunkt Implements ISimpleCloneable(Of GebildeAnkerpunkt).Clone

            Dim copy As New GebildeAnkerpunkt()
            With copy

                .eRelX = eRelX
                .eRelY = eRelY
                .ex = ex
                .ey = ey
                .iMassBestimmt = iMassBestimmt
                .bKlinkschnitt = bKlinkschnitt
                .iAnzAkt = iAnzAkt

                ' Copies into the clone's own arrays, so writing copy.iBetAkt(0) later leaves this
                ' object's value unchanged.
                Array.Copy(iBetAkt, .iBetAkt, iBetAkt.Length)
                Array.Copy(iSchnittMitAkt, .iSchnittMitAkt, iSchnittMitAkt.Length)

            End With

            Return copy

        End Function

#End Region

    End Class

End Namespace
