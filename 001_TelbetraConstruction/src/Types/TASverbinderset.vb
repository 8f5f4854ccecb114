' One record combines two Single amounts, four Short values, four strings and a two-entry string
' array, and its Clone returns a copy that owns its own array. Every string property starts as
' String.Empty and rejects Nothing. The array property keeps its length of 2 by copying into the
' existing array instead of replacing it. The constructor hands sDruckText to Utility.Initialize
' with String.Empty before any caller sees the object, and Clone relies on the new instance having
' gone through that constructor.
Namespace Types

    Public NotInheritable Class TASverbinderset
        Implements ISimpleCloneable(Of TASverbinderset)

        ''' <summary>
        ''' Single holds about seven significant digits, so amounts stored here can lose precision
        ''' compared with Double or Decimal.
        ''' </summary>
        Private m_ePreis As Single

        Public Property ePreis() As Single
            Get
                Return m_ePreis
            End Get
            Set(value As Single)
                m_ePreis = value
            End Set
        End Property

        Private m_eRabatt As Single

        Public Property eRabatt() As Single
            Get
                Return m_eRabatt
            End Get
            Set(value As Single)
                m_eRabatt = value
            End Set
        End Property

        Private m_iVptr As Short

        Public Property iVptr() As Short
            Get
                Return m_iVptr
            End Get
            Set(value As Short)
                m_iVptr = value
            End Set
        End Property

        ''' <summary>
        ''' No member ties iVanz or iZanz to iVptr or iZptr; each setter accepts any Short.
        ''' </summary>
        Private m_iVanz As Short

        Public Property iVanz() As Short
            Get
                Return m_iVanz
            End Get
            Set(value As Short)
                m_iVanz = value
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

        Private m_sKbez As String = String.Empty

        Public Property sKbez() As String
            Get
                Return m_sKbez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_sKbez = value
            End Set
        End Property

        Private m_sBez As String = String.Empty

        Public Property sBez() As String
            Get
                Return m_sBez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_sBez = value
            End Set
        End Property

        Private m_sBestellNr As String = String.Empty

        Public Property sBestellNr() As String
            Get
                Return m_sBestellNr
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_sBestellNr = value
            End Set
        End Property

        Private m_sRabattGrp As String = String.Empty

        Public Property sRabattGrp() As String
            Get
                Return m_sRabattGrp
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_sRabattGrp = value
            End Set
        End Property

        ''' <summary>
        ''' The upper bound of 1 gives exactly two entries, index 0 and index 1.
        ''' </summary>
        Private m_sDruckText As String() = New String(1) {}

        Public Property sDruckText() As String()
            Get
                Return m_sDruckText
            End Get
            Set(value As String())
                ' Only an array of exactly two entries is accepted; a three-entry array, for
                ' example, throws ArgumentOutOfRangeException and leaves the current texts
                ' unchanged, because both checks run before the copy.
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                If m_sDruckText.Length <> value.Length Then Throw New System.ArgumentOutOfRangeException("value")
                System.Array.Copy(value, m_sDruckText, value.Length)
            End Set
        End Property

        Public Sub New()
            ' Both entries of sDruckText are passed to Utility.Initialize with String.Empty as the
            ' starting value.
            Utility.Initialize(Of String)(sDruckText, String.Empty)
        End Sub

        Public Function Clone() As TASverbinderset Implements ISimpleCloneable(Of TASverbinderset).Clone
            Dim r As New TASverbinderset()
            r.ePreis = ePreis
            r.eRabatt = eRabatt
            r.iVptr = iVptr
            r.iVanz = iVanz
            r.iZptr = iZptr
            r.iZanz = iZanz
            r.sKbez = sKbez
            r.sBez = sBez
            r.sBestellNr = sBestellNr
            r.sRabattGrp = sRabattGrp
            ' Writes into the array owned by r, so the copy and the original do not share one
            ' sDruckText array.
            Utility.Clone(sDruckText, r.sDruckText)
            Return r
        End Function
    End Class

End Namespace
