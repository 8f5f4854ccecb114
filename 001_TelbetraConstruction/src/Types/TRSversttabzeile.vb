' Holds one Int16 and one Single and copies both into a new instance in Clone.
Namespace Types

    Public NotInheritable Class TRSversttabzeile
        Implements ISimpleCloneable(Of TRSversttabzeile)

        Private m_iStdPtr As Int16
        Public Property iStdPtr As Int16
            Get
                Return m_iStdPtr
            End Get
            Set(value As Int16)
                m_iStdPtr = value
            End Set
        End Property

        ''' <summary>
        ''' eLgBis accepts any Single, including negatives, zero and NaN; nothing here checks its
        ''' value.
        ''' </summary>
        Private m_eLgBis As Single
        Public Property eLgBis As Single
            Get
                Return m_eLgBis
            End Get
            Set(value As Single)
                m_eLgBis = value
            End Set
        End Property

        ''' <summary>
        ''' Both members are value types, so the clone shares no state with the source.
        ''' </summary>
        Public Function Clone() As TRSversttabzeile Implements ISimpleCloneable(Of TRSversttabzeile).Clone
            Return New TRSversttabzeile With { _
                .iStdPtr = iStdPtr, _
                .eLgBis = eLgBis _
            }
        End Function

    End Class

End Namespace
