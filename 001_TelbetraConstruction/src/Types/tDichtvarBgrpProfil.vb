Namespace Types
''' <summary>
''' Repräsentiert den Daten-Typ [tblDichtvarBgrpProfil].
''' </summary>
Public NotInheritable Class TDichtvarBgrpProfil
    Implements ISimpleCloneable(Of TDichtvarBgrpProfil)

    ''' <summary>
    ''' Laufende Nummer.
    ''' </summary>
    Private m_iLfdNr As Int16

    ''' <summary>
    ''' Zeiger auf eine D-Variante im dichtvar_obj.dyn
    ''' </summary>
    Private m_iPtrDV As Int16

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
    ''' Zeiger auf eine D-Variante im dichtvar_obj.dyn
    ''' </summary>
    Public Property iPtrDV As Short
        Get
            Return m_iPtrDV
        End Get
        Set(value As Short)
            m_iPtrDV = value
        End Set
    End Property

    ''' <summary>
    ''' Erzeugt eine neue Instanz dieses Objekts.
    ''' </summary>
    Public Function Clone() As TDichtvarBgrpProfil Implements ISimpleCloneable(Of TDichtvarBgrpProfil).Clone
        ' Both fields are Int16 values, so the copy shares nothing with the source.
        Return New TDichtvarBgrpProfil With {
            .iLfdNr = Me.iLfdNr,
            .iPtrDV = Me.iPtrDV}
    End Function
End Class
End Namespace
