' Three record classes hold Short counters and positions plus one Single amount, and each can
' produce a copy of itself through Clone. TASverbindersetCheck owns a fixed array of nine
' TASverbindersetCheckVerbinder entries, so the check record and its per-entry records are copied
' together as one unit. Scalar setters store values without checks, and only the array property
' enforces null and length rules. A new TASverbindersetCheck passes its array to
' Utility.Initialize in the constructor, and Clone depends on that because it writes the copied
' entries into the array the new instance already owns.
Namespace Types

    ''' <summary>
    ''' Holds three Short values, and no member checks range or sign, so negative or zero values are
    ''' stored as given.
    ''' </summary>
    Public NotInheritable Class TASverbindersetAusgabe
        Implements ISimpleCloneable(Of TASverbindersetAusgabe)

        Private m_iPtr As Short

        Public Property iPtr() As Short
            Get
                Return m_iPtr
            End Get
            Set(value As Short)
                m_iPtr = value
            End Set
        End Property

        Private m_iZptr As Short

        Public Property iZptr() As Short
            Get
                Return m_iZptr
            End Get
            Set(value As Short)
                m_iZptr = value
            End Set
        End Property

        Private m_iZanz As Short

        Public Property iZanz() As Short
            Get
                Return m_iZanz
            End Get
            Set(value As Short)
                m_iZanz = value
            End Set
        End Property

        ''' <summary>
        ''' All three fields are value types copied one by one, so the copy shares no state with the
        ''' original.
        ''' </summary>
        Public Function Clone() As TASverbindersetAusgabe Implements ISimpleCloneable(Of TASverbindersetAusgabe).Clone
            Return New TASverbindersetAusgabe() With {.iPtr = iPtr, .iZptr = iZptr, .iZanz = iZanz}
        End Function
    End Class

    ''' <summary>
    ''' This type is the element type of TASverbindersetCheck.tVerb and follows the same copy rules
    ''' as TASverbindersetAusgabe.
    ''' </summary>
    Public NotInheritable Class TASverbindersetCheckVerbinder
        Implements ISimpleCloneable(Of TASverbindersetCheckVerbinder)

        Private m_iPtr As Short

        Public Property iPtr() As Short
            Get
                Return m_iPtr
            End Get
            Set(value As Short)
                m_iPtr = value
            End Set
        End Property

        Private m_iIdx As Short

        Public Property iIdx() As Short
            Get
                Return m_iIdx
            End Get
            Set(value As Short)
                m_iIdx = value
            End Set
        End Property

        Private m_iVerteilt As Short

        Public Property iVerteilt() As Short
            Get
                Return m_iVerteilt
            End Get
            Set(value As Short)
                m_iVerteilt = value
            End Set
        End Property

        Public Function Clone() As TASverbindersetCheckVerbinder Implements ISimpleCloneable(Of TASverbindersetCheckVerbinder).Clone
            Return New TASverbindersetCheckVerbinder() With {.iPtr = iPtr, .iIdx = iIdx, .iVerteilt = iVerteilt}
        End Function
    End Class

    Public NotInheritable Class TASverbindersetCheck
        Implements ISimpleCloneable(Of TASverbindersetCheck)

        Private m_ePreisOffen As Single

        Public Property ePreisOffen() As Single
            Get
                Return m_ePreisOffen
            End Get
            Set(value As Single)
                m_ePreisOffen = value
            End Set
        End Property

        Private m_iPtr As Short

        Public Property iPtr() As Short
            Get
                Return m_iPtr
            End Get
            Set(value As Short)
                m_iPtr = value
            End Set
        End Property

        Private m_iAnzV As Short

        Public Property iAnzV() As Short
            Get
                Return m_iAnzV
            End Get
            Set(value As Short)
                m_iAnzV = value
            End Set
        End Property

        Private m_iOffen As Short

        Public Property iOffen() As Short
            Get
                Return m_iOffen
            End Get
            Set(value As Short)
                m_iOffen = value
            End Set
        End Property

        ''' <summary>
        ''' The upper bound of 8 gives the array 9 slots, indexes 0 to 8, and this length stays
        ''' fixed for the life of the object.
        ''' </summary>
        Private m_tVerb As TASverbindersetCheckVerbinder() = New TASverbindersetCheckVerbinder(8) {}

        Public Property tVerb() As TASverbindersetCheckVerbinder()
            Get
                ' Returns the owned array itself, so callers can replace or change entries in
                ' place without the setter's checks.
                Return m_tVerb
            End Get
            Set(value As TASverbindersetCheckVerbinder())
                ' The setter rejects Nothing and any length other than 9, then copies the elements
                ' into the existing array instead of keeping the caller's array; for example, a
                ' 9-entry array is accepted and an 8-entry one throws ArgumentOutOfRangeException.
                ' Array.Copy copies only element references here, so the entries themselves are
                ' shared with the caller's array.
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                If m_tVerb.Length <> value.Length Then Throw New System.ArgumentOutOfRangeException("value")
                System.Array.Copy(value, m_tVerb, value.Length)
            End Set
        End Property

        Public Sub New()
            ' This runs for every new instance, including the one Clone creates, so each nine-slot
            ' array goes through Utility.Initialize before use.
            Utility.Initialize(Of TASverbindersetCheckVerbinder)(tVerb)
        End Sub

        Public Function Clone() As TASverbindersetCheck Implements ISimpleCloneable(Of TASverbindersetCheck).Clone
            Dim r As New TASverbindersetCheck()
            r.ePreisOffen = ePreisOffen
            r.iPtr = iPtr
            r.iAnzV = iAnzV
            r.iOffen = iOffen
            ' The new instance's own array is passed as the destination, so the copy keeps a
            ' separate nine-slot array rather than sharing this one.
            Utility.Clone(tVerb, r.tVerb)
            Return r
        End Function
    End Class

End Namespace
