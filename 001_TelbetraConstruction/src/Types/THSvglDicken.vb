' Holds a three-element Short array and a string. Clone copies both into a new instance.
Namespace Types

    Public NotInheritable Class THSvglDicken
        Implements ISimpleCloneable(Of THSvglDicken)

        ''' <summary>
        ''' Upper bound 2 means three elements. The setter keeps that length.
        ''' </summary>
        Private m_iFuellStaerke(2) As Short
        Private m_sVglTab As String = String.Empty

        Public Sub New()
            Initialize(iFuellStaerke, 0S)
        End Sub

        Public Property iFuellStaerke As Short()
            Get
                Return m_iFuellStaerke
            End Get
            Set(ByVal value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Any other length, such as two elements, throws. A matching array is copied into
                ' the existing one, so references from the getter stay valid.
                If m_iFuellStaerke.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iFuellStaerke, value.Length)
            End Set
        End Property

        Public Property sVglTab As String
            Get
                Return m_sVglTab
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sVglTab = value
            End Set
        End Property

        Public Function Clone() As THSvglDicken Implements ISimpleCloneable(Of THSvglDicken).Clone
            Dim _returnValue As New THSvglDicken
            ' Copies into the clone's live array returned by its getter, three elements, without
            ' going through the setter.
            Array.Copy(Me.iFuellStaerke, _returnValue.iFuellStaerke, Me.iFuellStaerke.Length)
            ' The string reference is shared, which is sufficient because .NET strings are
            ' immutable.
            _returnValue.sVglTab = Me.sVglTab
            Return _returnValue
        End Function
    End Class

End Namespace
