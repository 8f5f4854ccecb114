Namespace Types
''' <summary>
''' Repräsentiert den Daten-Typ [tblDueberblick_Obj].
''' </summary>
Public NotInheritable Class Tbldueberblick
    Implements ISimpleCloneable(Of Tbldueberblick)

    ''' <summary>
    ''' Zeiger auf das System-AFGruppen-Objekt.
    ''' </summary>
    Private m_iPtrSys As Int16

    ''' <summary>
    ''' Zeiger auf AngBaugruppe-Objekt.
    ''' </summary>
    Private m_ptr As Int16

    ''' <summary>
    ''' Anzahl an Maßen zur Zuordnung.
    ''' </summary>
    Private m_anz As Int16

    ''' <summary>
    ''' Glasdicke.
    ''' </summary>
    Private m_eGlasdicke As Single() = New Single(2) {}

    ''' <summary>
    ''' Stulp drehen [ja/nein].
    ''' </summary>
    Private m_bStulpDrehen As Boolean

    ''' <summary>
    ''' Zu berücksichtigender Profilbereich (von).
    ''' </summary>
    Private m_webvon As Char

    ''' <summary>
    ''' Zu berücksichtigender Profilbereich (bis).
    ''' </summary>
    Private m_webbis As Char

    ''' <summary>
    ''' Zu berücksichtigender Sprossenbereich(von).
    ''' </summary>
    Private m_sebvon As Char

    ''' <summary>
    ''' Zu berücksichtigender Sprossenbereich (bis).
    ''' </summary>
    Private m_sebbis As Char

    ''' <summary>
    ''' Nummer der Sprosse.
    ''' </summary>
    Private m_sIdNr As Byte() = New Byte(4) {}

    ''' <summary>
    ''' Winkel der Sprosse.
    ''' </summary>
    Private m_sIdWo As Byte() = New Byte(4) {}

    ''' <summary>
    ''' Erzeugt eine neue Instanz der <see cref="Tbldueberblick" />-Klasse.
    ''' </summary>
    Public Sub New()
        ' The three arrays get fixed lengths in their declarations: 3 singles for eGlasdicke, and
        ' 5 bytes each for sIdNr and sIdWo, because VB array bounds are upper indices. The arrays
        ' are never replaced afterwards, because the setters only copy into them.
        Utility.Initialize(m_eGlasdicke, 0.0F)
        Utility.Initialize(m_sIdNr, CByte(0))
        Utility.Initialize(m_sIdWo, CByte(0))
    End Sub

    ''' <summary>
    ''' Zeiger auf das System-AFGruppen-Objekt.
    ''' </summary>
    Public Property iPtrSys As Short
        Get
            Return m_iPtrSys
        End Get
        Set(value As Short)
            m_iPtrSys = value
        End Set
    End Property

    ''' <summary>
    ''' Zeiger auf AngBaugruppe-Objekt.
    ''' </summary>
    Public Property ptr As Short
        Get
            Return m_ptr
        End Get
        Set(value As Short)
            m_ptr = value
        End Set
    End Property

    ''' <summary>
    ''' Anzahl an Maßen zur Zuordnung.
    ''' </summary>
    Public Property anz As Short
        Get
            Return m_anz
        End Get
        Set(value As Short)
            m_anz = value
        End Set
    End Property

    ''' <summary>
    ''' Glasdicke.
    ''' </summary>
    Public Property eGlasdicke As Single()
        Get
            ' The getter returns the live array, so writing an element through it changes this
            ' record directly.
            Return m_eGlasdicke
        End Get
        Set(value As Single())
            ' A null array or one of a different length is rejected before anything is copied, so
            ' on failure the field keeps its old contents.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            ' Only an array of exactly 3 elements passes this check. For example, assigning a
            ' 2-element array throws ArgumentOutOfRangeException.
            If m_eGlasdicke.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            Array.Copy(value, m_eGlasdicke, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Stulp drehen [ja/nein].
    ''' </summary>
    Public Property bStulpDrehen As Boolean
        Get
            Return m_bStulpDrehen
        End Get
        Set(value As Boolean)
            m_bStulpDrehen = value
        End Set
    End Property

    ''' <summary>
    ''' Zu berücksichtigender Profilbereich (von).
    ''' </summary>
    Public Property webvon As Char
        Get
            ' A Char field that has never been set holds ChrW(0), so an empty range shows up as
            ' that value rather than as Nothing.
            Return m_webvon
        End Get
        Set(value As Char)
            m_webvon = value
        End Set
    End Property

    ''' <summary>
    ''' Zu berücksichtigender Profilbereich (bis).
    ''' </summary>
    Public Property webbis As Char
        Get
            Return m_webbis
        End Get
        Set(value As Char)
            m_webbis = value
        End Set
    End Property

    ''' <summary>
    ''' Zu berücksichtigender Sprossenbereich(von).
    ''' </summary>
    Public Property sebvon As Char
        Get
            Return m_sebvon
        End Get
        Set(value As Char)
            m_sebvon = value
        End Set
    End Property

    ''' <summary>
    ''' Zu berücksichtigender Sprossenbereich (bis).
    ''' </summary>
    Public Property sebbis As Char
        Get
            Return m_sebbis
        End Get
        Set(value As Char)
            m_sebbis = value
        End Set
    End Property

    ''' <summary>
    ''' Nummer der Sprosse.
    ''' </summary>
    Public Property sIdNr As Byte()
        Get
            Return m_sIdNr
        End Get
        Set(value As Byte())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            ' Only arrays of exactly 5 bytes pass this check. The same rule applies to sIdWo.
            If m_sIdNr.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            Array.Copy(value, m_sIdNr, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Winkel der Sprosse.
    ''' </summary>
    Public Property sIdWo As Byte()
        Get
            Return m_sIdWo
        End Get
        Set(value As Byte())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            If m_sIdWo.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            Array.Copy(value, m_sIdWo, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Erzeugt eine neue Instanz dieses Objekts.
    ''' </summary>
    Public Function Clone() As Tbldueberblick Implements ISimpleCloneable(Of Tbldueberblick).Clone
        ' The new instance builds its own arrays in its constructor, so the Array.Copy calls below
        ' fill those arrays instead of sharing this record's arrays.
        Dim clonedInstance As New Tbldueberblick
        clonedInstance.iPtrSys = iPtrSys
        clonedInstance.ptr = ptr
        clonedInstance.anz = anz
        ' After this copy, changing an element in one record's arrays does not affect the other
        ' record.
        Array.Copy(eGlasdicke, clonedInstance.eGlasdicke, eGlasdicke.Length)
        clonedInstance.bStulpDrehen = bStulpDrehen
        clonedInstance.webvon = webvon
        clonedInstance.webbis = webbis
        clonedInstance.sebvon = sebvon
        clonedInstance.sebbis = sebbis
        Array.Copy(sIdNr, clonedInstance.sIdNr, sIdNr.Length)
        Array.Copy(sIdWo, clonedInstance.sIdWo, sIdWo.Length)

        Return clonedInstance
    End Function
End Class
End Namespace
