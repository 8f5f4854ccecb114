Namespace Types
''' <summary>
''' Repräsentiert den Daten-Typ [tblEigenschaftenBlock].
''' </summary>
Public NotInheritable Class TEigenschaftenBlock
    Implements ISimpleCloneable(Of TEigenschaftenBlock)

    ''' <summary>
    ''' Anzahl der Einträge des Blockes.
    ''' </summary>
    Private m_iAnz As Int16

    ''' <summary>
    ''' Startposition innerhalb von tblEigenschaften.
    ''' </summary>
    Private m_iPtr As Int16

    ''' <summary>
    ''' Anzahl der Einträge des Blockes.
    ''' </summary>
    Public Property iAnz As Short
        Get
            Return m_iAnz
        End Get
        Set(value As Short)
            m_iAnz = value
        End Set
    End Property

    ''' <summary>
    ''' Startposition innerhalb von tblEigenschaften.
    ''' </summary>
    Public Property iPtr As Short
        Get
            Return m_iPtr
        End Get
        Set(value As Short)
            m_iPtr = value
        End Set
    End Property

    ''' <summary>
    ''' Erzeugt eine neue Instanz dieses Objekts.
    ''' </summary>
    Public Function Clone() As TEigenschaftenBlock Implements ISimpleCloneable(Of TEigenschaftenBlock).Clone
        ' Both fields are Int16 values, so the copy shares nothing with the source and neither
        ' field can go above 32767.
        Return New TEigenschaftenBlock With {
            .iAnz = Me.iAnz,
            .iPtr = Me.iPtr}
    End Function
End Class
End Namespace
