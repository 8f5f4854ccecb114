Namespace Types
''' <summary>
''' Repräsentiert den Daten-Typ [Tbldzusatzprofil_Obj].
''' </summary>
Public NotInheritable Class Tbldzusatzprofil
    Implements ISimpleCloneable(Of Tbldzusatzprofil)

    ''' <summary>
    ''' Profilbreite.
    ''' </summary>
    Private m_eBreite As Single

    ''' <summary>
    ''' Zeiger auf ein Profil.
    ''' </summary>
    Private m_iStdPtr As Int16

    ''' <summary>
    ''' Lieferart.
    ''' </summary>
    Private m_iLieferArt As Int16

    ''' <summary>
    ''' Operator des >sFormel<.
    ''' </summary>
    Private m_iOperator As Int16

    ''' <summary>
    ''' Lage.
    ''' </summary>
    Private m_yLage As Byte

    ''' <summary>
    ''' Winkel der Anarbeitung.
    ''' </summary>
    Private m_yWinkel As Byte

    ''' <summary>
    ''' Kennzeichen hinzugefügt, gelöscht, geändert.
    ''' </summary>
    Private m_sKz As Char

    ''' <summary>
    ''' Zusatzprofilart.
    ''' </summary>
    Private m_sProfArt As Char

    ''' <summary>
    ''' Formel zum Verhalten des Profils aus Sicht der Online-Berechnung (Füllfaktoren)
    ''' </summary>
    Private m_sOnline As String = String.Empty

    ''' <summary>
    ''' Speichert eine numerische Formel.
    ''' </summary>
    Private m_sFormel As String = String.Empty

    ''' <summary>
    ''' Profilschlüssel, für die Eigenprofile.
    ''' </summary>
    Private m_sEigenKey As String = String.Empty

    ''' <summary>
    ''' Wert, für die Eigenprofile.
    ''' </summary>
    Private m_sEigenWert As String = String.Empty

    ''' <summary>
    ''' Von-Parameter bei Kantenbereich.
    ''' </summary>
    Private m_sWebVon As Char

    ''' <summary>
    ''' Bis-Parameter bei Kantenbereich.
    ''' </summary>
    Private m_sWebBis As Char

    ''' <summary>
    ''' Von-Parameter bei Sprossenbereich.
    ''' </summary>
    Private m_sSebVon As Char

    ''' <summary>
    ''' Bis-Parameter bei Sprossenbereich.
    ''' </summary>
    Private m_sSebBis As Char

    ''' <summary>
    ''' Profilbreite.
    ''' </summary>
    Public Property eBreite As Single
        Get
            Return m_eBreite
        End Get
        Set(value As Single)
            ' No range check is made, so zero or negative widths are stored as given.
            m_eBreite = value
        End Set
    End Property

    ''' <summary>
    ''' Zeiger auf ein Profil.
    ''' </summary>
    Public Property iStdPtr As Short
        Get
            Return m_iStdPtr
        End Get
        Set(value As Short)
            m_iStdPtr = value
        End Set
    End Property

    ''' <summary>
    ''' Lieferart.
    ''' </summary>
    Public Property iLieferArt As Short
        Get
            Return m_iLieferArt
        End Get
        Set(value As Short)
            m_iLieferArt = value
        End Set
    End Property

    ''' <summary>
    ''' Operator des >sFormel<.
    ''' </summary>
    Public Property iOperator As Short
        Get
            Return m_iOperator
        End Get
        Set(value As Short)
            m_iOperator = value
        End Set
    End Property

    ''' <summary>
    ''' Lage.
    ''' </summary>
    Public Property yLage As Byte
        Get
            Return m_yLage
        End Get
        Set(value As Byte)
            m_yLage = value
        End Set
    End Property

    ''' <summary>
    ''' Winkel der Anarbeitung.
    ''' </summary>
    Public Property yWinkel As Byte
        Get
            Return m_yWinkel
        End Get
        Set(value As Byte)
            m_yWinkel = value
        End Set
    End Property

    ''' <summary>
    ''' Kennzeichen hinzugefügt, gelöscht, geändert.
    ''' </summary>
    Public Property sKz As Char
        Get
            ' If sKz has not been set, it holds ChrW(0).
            Return m_sKz
        End Get
        Set(value As Char)
            m_sKz = value
        End Set
    End Property

    ''' <summary>
    ''' Zusatzprofilart.
    ''' </summary>
    Public Property sProfArt As Char
        Get
            Return m_sProfArt
        End Get
        Set(value As Char)
            m_sProfArt = value
        End Set
    End Property

    ''' <summary>
    ''' Formel zum Verhalten des Profils aus Sicht der Online-Berechnung (Füllfaktoren)
    ''' </summary>
    Public Property sOnline As String
        Get
            Return m_sOnline
        End Get
        Set(value As String)
            ' Null is refused so the string fields are never Nothing. They start as String.Empty,
            ' so readers can use Length or compare them without a null check.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sOnline = value
        End Set
    End Property

    ''' <summary>
    ''' Speichert eine numerische Formel.
    ''' </summary>
    Public Property sFormel As String
        Get
            Return m_sFormel
        End Get
        Set(value As String)
            ' The same null rule applies to sFormel. An empty formula stays String.Empty, not
            ' Nothing.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sFormel = value
        End Set
    End Property

    ''' <summary>
    ''' Profilschlüssel, für die Eigenprofile.
    ''' </summary>
    Public Property sEigenKey As String
        Get
            Return m_sEigenKey
        End Get
        Set(value As String)
            ' The same null rule applies to sEigenKey and sEigenWert.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sEigenKey = value
        End Set
    End Property

    ''' <summary>
    ''' Wert, für die Eigenprofile.
    ''' </summary>
    Public Property sEigenWert As String
        Get
            Return m_sEigenWert
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sEigenWert = value
        End Set
    End Property

    ''' <summary>
    ''' Von-Parameter bei Kantenbereich.
    ''' </summary>
    Public Property sWebVon As Char
        Get
            Return m_sWebVon
        End Get
        Set(value As Char)
            m_sWebVon = value
        End Set
    End Property

    ''' <summary>
    ''' Bis-Parameter bei Kantenbereich.
    ''' </summary>
    Public Property sWebBis As Char
        Get
            Return m_sWebBis
        End Get
        Set(value As Char)
            m_sWebBis = value
        End Set
    End Property

    ''' <summary>
    ''' Von-Parameter bei Sprossenbereich.
    ''' </summary>
    Public Property sSebVon As Char
        Get
            Return m_sSebVon
        End Get
        Set(value As Char)
            m_sSebVon = value
        End Set
    End Property

    ''' <summary>
    ''' Bis-Parameter bei Sprossenbereich.
    ''' </summary>
    Public Property sSebBis As Char
        Get
            Return m_sSebBis
        End Get
        Set(value As Char)
            m_sSebBis = value
        End Set
    End Property

    ''' <summary>
    ''' Erzeugt eine neue Instanz dieses Objekts.
    ''' </summary>
    Public Function Clone() As Tbldzusatzprofil Implements ISimpleCloneable(Of Tbldzusatzprofil).Clone
        ' Clone goes through the public setters, so the null checks run again. They cannot fail
        ' here, because the source strings are never Nothing. Strings are immutable in .NET, so it
        ' is harmless for source and copy to share the same string instances. The initializer
        ' assigns fields in a different order from their declarations; the order does not matter,
        ' because each setter touches only its own field. A field added to the class must also be
        ' added here, or copies silently get its default value.
        Return New Tbldzusatzprofil With {
            .eBreite = eBreite,
            .iStdPtr = iStdPtr,
            .iLieferArt = iLieferArt,
            .iOperator = iOperator,
            .yLage = yLage,
            .yWinkel = yWinkel,
            .sKz = sKz,
            .sProfArt = sProfArt,
            .sOnline = sOnline,
            .sFormel = sFormel,
            .sWebVon = sWebVon,
            .sWebBis = sWebBis,
            .sSebVon = sSebVon,
            .sSebBis = sSebBis,
            .sEigenKey = sEigenKey,
            .sEigenWert = sEigenWert}
    End Function
End Class
End Namespace
