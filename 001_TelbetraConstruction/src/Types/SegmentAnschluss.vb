' Holds four values for one segment connection: two Single values and two strings. Clone returns
' an independent copy. Only ISimpleCloneable is implemented, so this type has no byte
' serialization of its own.
Namespace Types
    Public NotInheritable Class SegmentAnschluss
        Implements ISimpleCloneable(Of SegmentAnschluss)
        
        Private m_eMz As Single
        Private m_eZuschnittZugabe As Single
        ''' <summary>
        ''' Both strings start as String.Empty and their setters reject Nothing, so sSegmEnd and
        ''' sSegmPrgnr never return Nothing.
        ''' </summary>
        Private m_sSegmEnd As String = String.Empty
        Private m_sSegmPrgnr As String = String.Empty

        Public Property eMz As Single
            Get
                Return m_eMz
            End Get
            Set(value As Single)
                m_eMz = value
            End Set
        End Property

        Public Property eZuschnittZugabe As Single
            Get
                Return m_eZuschnittZugabe
            End Get
            Set(value As Single)
                m_eZuschnittZugabe = value
            End Set
        End Property

        Public Property sSegmEnd As String
            Get
                Return m_sSegmEnd
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sSegmEnd = value
            End Set
        End Property

        Public Property sSegmPrgnr As String
            Get
                Return m_sSegmPrgnr
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sSegmPrgnr = value
            End Set
        End Property

        ''' <summary>
        ''' Each Single is copied by value, and strings are immutable, so sharing the string
        ''' references cannot let the copy and the source affect each other. Assigning through the
        ''' setters keeps the null checks active, even though the source values are never Nothing.
        ''' </summary>
        Public Function Clone() As SegmentAnschluss Implements ISimpleCloneable(Of SegmentAnschluss).Clone
            Dim copy As New SegmentAnschluss
            copy.eMz = eMz
            copy.eZuschnittZugabe = eZuschnittZugabe
            copy.sSegmEnd = sSegmEnd
            copy.sSegmPrgnr = sSegmPrgnr
            Return copy
        End Function
    End Class
End Namespace
