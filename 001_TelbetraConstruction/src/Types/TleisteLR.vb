' Holds index and position values as Int16, three Single measures and a pair of TKKeckverbindung
' entries, and can clone itself. The pair is a fixed two-slot array. The constructor passes it to
' Initialize, and the setter only copies elements into it after a length check. Clone hands the
' pair to Utility.Clone to fill the new instance's own array. A field added to the class must also
' be added to Clone, or the copy keeps its default value.
Option Explicit On
Option Strict On


Namespace Types

    Public NotInheritable Class TleisteLR
        Implements ISimpleCloneable(Of TleisteLR)

        Private m_iIdx As Int16
        Private m_iIdLR As Int16
        Private m_iLage As Int16
        Private m_iLageFuehrung As Int16
        Private m_eDicke As Single
        Private m_eLaenge As Single
        Private m_eEinstZusatz As Single
        ''' <summary>
        ''' Upper bound 1 gives exactly two slots.
        ''' </summary>
        Private m_tEckVb(1) As TKKeckverbindung


        Public Sub New()
            Initialize(Of TKKeckverbindung)(tEckVb)
        End Sub


        Public Property iIdx() As Int16
            Get
                Return m_iIdx
            End Get
            Set(ByVal value As Int16)
                m_iIdx = value
            End Set
        End Property

        Public Property iIdLR() As Int16
            Get
                Return m_iIdLR
            End Get
            Set(ByVal value As Int16)
                m_iIdLR = value
            End Set
        End Property

        Public Property iLage() As Int16
            Get
                Return m_iLage
            End Get
            Set(ByVal value As Int16)
                m_iLage = value
            End Set
        End Property

        Public Property iLageFuehrung() As Int16
            Get
                Return m_iLageFuehrung
            End Get
            Set(ByVal value As Int16)
                m_iLageFuehrung = value
            End Set
        End Property

        Public Property eDicke() As Single
            Get
                Return m_eDicke
            End Get
            Set(ByVal value As Single)
                m_eDicke = value
            End Set
        End Property

        Public Property eLaenge() As Single
            Get
                Return m_eLaenge
            End Get
            Set(ByVal value As Single)
                m_eLaenge = value
            End Set
        End Property

        Public Property eEinstZusatz() As Single
            Get
                Return m_eEinstZusatz
            End Get
            Set(ByVal value As Single)
                m_eEinstZusatz = value
            End Set
        End Property

        Public Property tEckVb() As [TKKeckverbindung]()
            Get
                ' Returns the stored two-slot array, so callers can replace either entry in place.
                Return m_tEckVb
            End Get
            Set(ByVal value() As [TKKeckverbindung])
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Any length other than 2 throws. Array.Copy copies only the elements, so the
                ' stored array object itself is never replaced.
                If (m_tEckVb.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Array kopieren
                Array.Copy(value, m_tEckVb, value.Length)
            End Set
        End Property


        ''' <summary>
        ''' Erstellt eine Duplikat des aktuellen Objekts.
        ''' </summary>
        Public Function Clone() As TleisteLR Implements ISimpleCloneable(Of TleisteLR).Clone
            Dim returnValue As New TleisteLR

            With returnValue
                .iIdx = iIdx
                .iIdLR = iIdLR
                .iLage = iLage
                .iLageFuehrung = iLageFuehrung
                .eDicke = eDicke
                .eLaenge = eLaenge
                .eEinstZusatz = eEinstZusatz
                ' Uses Utility.Clone instead of the setter's plain Array.Copy, filling the array
                ' that the new instance's constructor already set up.
                Utility.Clone(Of TKKeckverbindung)(tEckVb, .tEckVb)
            End With 'returnValue

            Return (returnValue)
        End Function

    End Class

End Namespace
