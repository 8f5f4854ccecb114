' Holds an edge insert as a short plus a fixed pair of coordinates. The array is allocated once
' and its length never changes. Clone copies the short and fills the new instance's own array
' through Utility.Clone.
Namespace Types
    Public NotInheritable Class KanteEinleger
        Implements ISimpleCloneable(Of KanteEinleger)

#Region "Variables"

        ''' <summary>
        ''' New echtkoord(1) {} allocates two slots, at indices 0 and 1.
        ''' </summary>
        Private m_tKoord As echtkoord() = New echtkoord(1) {}

#End Region

#Region "Properties"

        Public Property iPtr As Short

        Public Property tKoord As echtkoord()
            Get
                Return m_tKoord
            End Get
            Set(value As echtkoord())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Assignment must supply exactly two entries; their references are copied into the
                ' existing array instead of replacing it.
                If m_tKoord.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_tKoord, value.Length)
            End Set
        End Property

#End Region

#Region "Constructors"

        Public Sub New()
            Utility.Initialize(tKoord)
        End Sub

#End Region

#Region "ISimpleCloneable(Of KanteEinleger) Members"

        Public Function Clone() As KanteEinleger Implements ISimpleCloneable(Of KanteEinleger).Clone
            Dim neu As New KanteEinleger()

            neu.iPtr = iPtr
            Utility.Clone(tKoord, neu.tKoord)

            Return neu
        End Function

#End Region

    End Class
End Namespace
