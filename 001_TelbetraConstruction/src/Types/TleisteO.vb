' Holds two Int16 identifiers, a length, an echtkoord value and a pair of TKKeckverbindung
' entries, and can clone itself. The tKoord setter stores the given object by reference, so Clone
' calls tKoord.Clone() to keep the copy from sharing it. The pair follows the same fixed two-slot
' rule as in TleisteLR.
Option Explicit On
Option Strict On


Namespace Types

    Public NotInheritable Class TleisteO
        Implements ISimpleCloneable(Of TleisteO)

        Private m_iIdx As Int16
        Private m_iIdOben As Int16
        Private m_eLaenge As Single
        ''' <summary>
        ''' Created here so tKoord never returns Nothing. The setter keeps that rule by rejecting
        ''' Nothing.
        ''' </summary>
        Private m_tKoord As New Telbetra.Construction.Types.echtkoord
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

        Public Property iIdOben() As Int16
            Get
                Return m_iIdOben
            End Get
            Set(ByVal value As Int16)
                m_iIdOben = value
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

        Public Property tKoord() As Telbetra.Construction.Types.echtkoord
            Get
                Return m_tKoord
            End Get
            Set(ByVal value As Telbetra.Construction.Types.echtkoord)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Stores the given object itself, not a copy, so later changes made through the
                ' caller's reference show up here.
                m_tKoord = value
            End Set
        End Property

        Public Property tEckVb() As [TKKeckverbindung]()
            Get
                Return m_tEckVb
            End Get
            Set(ByVal value() As [TKKeckverbindung])
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Only a two-element array is accepted. Its elements are copied into the existing
                ' pair.
                If (m_tEckVb.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Array kopieren
                Array.Copy(value, m_tEckVb, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Erstellt eine Duplikat des aktuellen Objekts.
        ''' </summary>
        Public Function Clone() As TleisteO Implements ISimpleCloneable(Of TleisteO).Clone
            Dim returnValue As New TleisteO

            With returnValue
                .iIdx = iIdx
                .iIdOben = iIdOben
                .eLaenge = eLaenge
                ' Cloning before assignment matters because the setter keeps the reference it is
                ' given. Without the clone, both objects would share one echtkoord.
                .tKoord = tKoord.Clone()
                Utility.Clone(Of TKKeckverbindung)(tEckVb, .tEckVb)
            End With 'returnValue

            Return (returnValue)
        End Function

    End Class

End Namespace
