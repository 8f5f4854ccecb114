' Holds one pairing of two text identifiers with a Single maximum height. The strings start as
' String.Empty and their setters reject Nothing, and Clone builds a new instance through an object
' initializer that runs those same setters.
Namespace Types
    Public NotInheritable Class TRSkastenGrzPanzer
        Implements ISimpleCloneable(Of TRSkastenGrzPanzer)
        '------------------------------------------------------------------------------------------------------------------------
        Private m_sPanzerSys As String = String.Empty    ' Panzer-System
        Private m_sPanzer As String = String.Empty    ' Panzer
        ''' <summary>
        ''' Defaults to 0; the setter stores any Single, including negative values, unchecked.
        ''' </summary>
        Private m_eMaxHoehe As Single                     ' Panzer-Höhe
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sPanzerSys As String
            Get
                Return Me.m_sPanzerSys
            End Get
            Set(value As String)
                ' Nothing throws ArgumentNullException and keeps the old value; an empty string
                ' passes.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_sPanzerSys = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sPanzer As String
            Get
                Return Me.m_sPanzer
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_sPanzer = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eMaxHoehe As Single ' Panzer-Höhe
            Get
                Return Me.m_eMaxHoehe
            End Get
            Set(value As Single)
                Me.m_eMaxHoehe = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Function Clone() As TRSkastenGrzPanzer Implements ISimpleCloneable(Of TRSkastenGrzPanzer).Clone
            ' The With initializer assigns through the property setters after the constructor
            ' runs. The source strings can never be Nothing here, so no setter throws, and because
            ' .NET strings are immutable, sharing the references gives the copy the same
            ' independence as a deep copy.
            Return New TRSkastenGrzPanzer With
                   {
                       .sPanzerSys = Me.sPanzerSys,
                       .sPanzer = Me.sPanzer,
                       .eMaxHoehe = Me.eMaxHoehe
                   }
        End Function
    End Class
End Namespace
