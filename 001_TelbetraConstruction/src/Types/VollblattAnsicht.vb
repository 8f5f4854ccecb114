' Holds a picture index, four Single offsets and a format string, and Clone gives an independent
' copy. The offset array is fixed at four entries. The getter exposes it for in-place edits, and
' the setter copies into it.
Namespace Types

    ''' <summary>
    ''' Verkleinerte Wiedergabe des BEL von OMS2 in VOLLBLATT ???
    ''' </summary>
    Public NotInheritable Class VollblattAnsicht
        Implements ISimpleCloneable(Of VollblattAnsicht)


        Public Property iPtrBild As Short

        ''' <summary>
        ''' m_eOffset is declared below, but its initializer runs before this body. The array
        ''' therefore already exists when Utility.Initialize gives it the start value 0.0F.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(eOffset, 0.0F)
        End Sub

        Private m_eOffset(3) As Single

        Public Property eOffset As Single()
            Get
                Return m_eOffset
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eOffset.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eOffset, value.Length)
            End Set
        End Property

        Private m_sFormat As String = String.Empty

        Public Property sFormat As String
            Get
                Return m_sFormat
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sFormat = value
            End Set
        End Property

        Public Function Clone() As VollblattAnsicht Implements ISimpleCloneable(Of VollblattAnsicht).Clone
            Dim t As New VollblattAnsicht
            t.iPtrBild = iPtrBild
            ' Copies into the clone's own array, so the two instances do not share offsets.
            Array.Copy(eOffset, t.eOffset, eOffset.Length)
            t.sFormat = sFormat
            Return t
        End Function
    End Class

End Namespace
