Namespace Types
''' <summary>
''' Repräsentiert den Daten-Typ [tblDichtEABgrpProfil].
''' </summary>
Public NotInheritable Class TDichtEABgrpProfil
    Implements ISimpleCloneable(Of TDichtEABgrpProfil)

    ''' <summary>
    ''' Laufende Nummer.
    ''' </summary>
    Private m_iLfdNr As Int16

    ''' <summary>
    ''' Zeiger auf den Einarbeiten-Block.
    ''' </summary>
    Private m_iPtrEA As Int16

    ''' <summary>
    ''' Laufende Nummer.
    ''' </summary>
    Public Property iLfdNr As Short
        Get
            Return m_iLfdNr
        End Get
        Set(value As Short)
            m_iLfdNr = value
        End Set
    End Property

    ''' <summary>
    ''' Zeiger auf den Einarbeiten-Block.
    ''' </summary>
    Public Property iPtrEA As Short
        Get
            Return m_iPtrEA
        End Get
        Set(value As Short)
            m_iPtrEA = value
        End Set
    End Property

    ''' <summary>
    ''' Erzeugt eine neue Instanz dieses Objekts.
    ''' </summary>
    Public Function Clone() As TDichtEABgrpProfil Implements ISimpleCloneable(Of TDichtEABgrpProfil).Clone
        ' Both fields are Int16 values, so the copy shares nothing with the source.
        Return New TDichtEABgrpProfil With {
            .iLfdNr = Me.iLfdNr,
            .iPtrEA = Me.iPtrEA}
    End Function
End Class
End Namespace
