Namespace Types

    ''' <summary>
    ''' Kantendatenstruktur .
    ''' </summary>
    Public NotInheritable Class TKKeckverbindung
        Implements ISimpleCloneable(Of TKKeckverbindung)

        ''' <summary>Anzahl der Eckstirnflächendefinitionen im Feld tKeckverbEckstirn.</summary>
        Private m_iAnzStirn As Short

        ''' <summary>Formel-Nr.(aus der Datei GETEILE.ABM), nach welcher der Flächenverlauf und die Abmessung der betreffenden Eckstirnfläche beschrieben ist.</summary>
        Private m_iFormel As Short

        ''' <summary>Anzahl der Profil- bzw. Kantenverbindungen, in denen diese Eckverbindung enthalten ist.</summary>
        Private m_iAnzVb As Short

        ''' <summary>Pointer auf die erste Profil- bzw. Kantenverbindung <see cref="Telbetra.Construction.Types.TKKAnschluss">TKKAnschluss</see> in dieser Ecke.</summary>
        Private m_iPtrVb As Short

        ''' <summary>
        ''' Id-Nummer, Stamm-Nr. der Technologie (Anzahl) Schnittverlauf Profil/Technologie1 (Anzahl) Schnittverlauf Profil/Technologie2 (Anzahl) Schnittverlauf Profil/Technologie3;
        ''' Zähleinstufung der 9 Bearbeitungen: Bearbeitungs-Nr. auf Hauptprofil, Bearbeitungs-Nr. auf Nebenprofil links, Bearbeitungs Nr. auf Nebenprofil rechts.
        ''' </summary>
        Private m_iId(2, 2) As Short

        ''' <summary>Pointer der Bearbeitung. Technologie-Nr. für Profil-Längenbearbeitungen der beteiligten Profile am Knoten am Hauptprofil und links bzw. rechts des Hauptprofils.</summary>
        Private m_iPtrBearb(1) As Short

        ''' <summary>Gibt an, ob Profillänge fix oder elastisch ist.</summary>
        Private m_iFalzZugr(2) As Short

        ''' <summary>Standard- bzw. Sollwert der Parallelschnittwinkel.</summary>
        Private m_eStdWert As Single

        ''' <summary>Zugabewert für Parallelschnitte am Hauptprofil bzw. Soll-Parallelabstand zwischen den nicht parallel geschnittenen Seiten der Profile.</summary>
        Private m_eZugabe As Single

        ''' <summary>Effektiver Schnittwinkel in Schnitt- bzw. Falzebene  bzw. Effektiver Schnittwinkel Profilschenkelebene, wobei der Schnittwinkel Im Uhrzeigersinn gemessen wird.</summary>
        Private m_eSchnittwink As Single

        ''' <summary>Klartext der aktuellen Kantenbezeichnung.</summary>
        Private m_sKbez As String = String.Empty

        ''' <summary>
        ''' The arrays get their sizes from the field declarations: iId is 3 x 3 (9 elements),
        ''' iPtrBearb has 2 elements and iFalzZugr has 3.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(iId, 0S)
            Utility.Initialize(iPtrBearb, 0S)
            Utility.Initialize(iFalzZugr, 0S)
        End Sub

        ''' <summary>
        ''' Anzahl der Eckstirnflächendefinitionen im Feld tKeckverbEckstirn.
        ''' </summary>
        Public Property iAnzStirn() As Short
            Get
                Return m_iAnzStirn
            End Get
            Set(ByVal Value As Short)
                m_iAnzStirn = Value
            End Set
        End Property

        ''' <summary>
        ''' Formel-Nr.(aus der Datei GETEILE.ABM), nach welcher der Flächenverlauf und die Abmessung der betreffenden Eckstirnfläche beschrieben ist.
        ''' </summary>
        Public Property iFormel() As Short
            Get
                Return m_iFormel
            End Get
            Set(ByVal Value As Short)
                m_iFormel = Value
            End Set
        End Property

        ''' <summary>
        ''' Anzahl der Profil- bzw. Kantenverbindungen, in denen diese Eckverbindung enthalten ist.
        ''' </summary>
        Public Property iAnzVb() As Short
            Get
                Return m_iAnzVb
            End Get
            Set(ByVal Value As Short)
                m_iAnzVb = Value
            End Set
        End Property

        ''' <summary>
        ''' Pointer auf die erste Profil- bzw. Kantenverbindung in dieser Ecke.
        ''' </summary>
        Public Property iPtrVb() As Short
            Get
                Return m_iPtrVb
            End Get
            Set(ByVal Value As Short)
                m_iPtrVb = Value
            End Set
        End Property

        ''' <summary>
        ''' Id-Nummer, Stamm-Nr. der Technologie (Anzahl) Schnittverlauf Profil/Technologie1 (Anzahl) Schnittverlauf Profil/Technologie2 (Anzahl) Schnittverlauf Profil/Technologie3;
        ''' Zähleinstufung der 9 Bearbeitungen: Bearbeitungs-Nr. auf Hauptprofil, Bearbeitungs-Nr. auf Nebenprofil links, Bearbeitungs Nr. auf Nebenprofil rechts.
        ''' </summary>
        ''' <exception cref="System.ArgumentNullException">Value is Nothing</exception>
        ''' <exception cref="System.ArgumentOutOfRangeException">Value.Length and iId.Length not equal</exception>
        Public Property iId() As Short(,)
            Get
                ' Returns the live array; element writes such as iId(1, 2) = 4 change this record
                ' directly and skip the setter checks.
                Return m_iId
            End Get
            Set(ByVal Value As Short(,))
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                ElseIf m_iId.Length <> Value.Length Then
                    ' Length of a Short(,) counts all elements, 9 here, not the size of one
                    ' dimension.
                    Throw New ArgumentOutOfRangeException("value")
                Else
                    ' Array.Copy treats both arrays as one row-major run of elements. A 1 x 9
                    ' value therefore passes the length check and fills row 0 first; e.g. value(0,
                    ' 4) lands in iId(1, 1). A value of a different rank throws instead.
                    Array.Copy(Value, m_iId, Value.Length)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Pointer der Bearbeitung. Technologie-Nr. für Profil-Längenbearbeitungen der beteiligten Profile am Knoten am Hauptprofil und links bzw. rechts des Hauptprofils.
        ''' </summary>
        ''' <exception cref="System.ArgumentNullException">Value is Nothing</exception>
        ''' <exception cref="System.ArgumentOutOfRangeException">Value.Length and iId.Length not equal</exception>
        Public Property iPtrBearb() As Short()
            Get
                ' Live array; element writes bypass the length check.
                Return m_iPtrBearb
            End Get
            Set(ByVal Value As Short())
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                ElseIf m_iPtrBearb.Length <> Value.Length Then
                    ' iPtrBearb is declared with (1), indices 0 and 1, so exactly two elements are
                    ' accepted.
                    Throw New ArgumentOutOfRangeException("value")
                Else
                    ' Copies into the existing array; earlier references to iPtrBearb see the new
                    ' values.
                    Array.Copy(Value, m_iPtrBearb, Value.Length)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gibt an, ob Profillänge fix oder elastisch ist. a) 1/Falzart (Quadrat)bzw. K_kompart_1ebene ; Ecktyp/Falzart für Kanten gleicher Schnittart
        ''' </summary>
        Public Property iFalzZugr() As Short()
            Get
                Return m_iFalzZugr
            End Get
            Set(ByVal Value As Short())
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                ElseIf m_iFalzZugr.Length <> Value.Length Then
                    ' iFalzZugr is declared with (2), so exactly three elements are accepted.
                    Throw New ArgumentOutOfRangeException("value")
                Else
                    Array.Copy(Value, m_iFalzZugr, Value.Length)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Standard- bzw. Sollwert der Parallelschnittwinkel.
        ''' </summary>
        Public Property eStdWert() As Single
            Get
                Return m_eStdWert
            End Get
            Set(ByVal Value As Single)
                m_eStdWert = Value
            End Set
        End Property

        ''' <summary>
        ''' Zugabewert für Parallelschnitte am Hauptprofil bzw. Soll-Parallelabstand zwischen den nicht parallel geschnittenen Seiten der Profile.
        ''' </summary>
        Public Property eZugabe() As Single
            Get
                Return m_eZugabe
            End Get
            Set(ByVal Value As Single)
                m_eZugabe = Value
            End Set
        End Property

        ''' <summary>
        ''' Effektiver Schnittwinkel in Schnitt- bzw. Falzebene  bzw. Effektiver Schnittwinkel Profilschenkelebene, wobei der Schnittwinkel Im Uhrzeigersinn gemessen wird.
        ''' </summary>
        Public Property eSchnittwink() As Single
            Get
                Return m_eSchnittwink
            End Get
            Set(ByVal Value As Single)
                m_eSchnittwink = Value
            End Set
        End Property

        ''' <summary>
        ''' Klartext der aktuellen Kantenbezeichnung.
        ''' </summary>
        ''' <exception cref="System.ArgumentNullException">Value is Nothing</exception>
        Public Property sKbez() As String
            Get
                Return m_sKbez
            End Get
            Set(ByVal Value As String)
                ' Only Nothing is rejected; an empty string is allowed. Since the field starts as
                ' String.Empty, sKbez never returns Nothing.
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sKbez = Value
            End Set
        End Property


        ''' <summary>
        ''' Erstellt eine Kopie der aktuellen Instanz.
        ''' </summary>
        ''' <returns>
        ''' Neue Instanz, Kopie der aktuellen Instanz.
        '''</returns>
        Public Function Clone() As TKKeckverbindung Implements ISimpleCloneable(Of TKKeckverbindung).Clone
            ' Scalars and the string go through the setters of the new instance. The three arrays
            ' are copied element by element into the arrays it already owns, so the copy shares no
            ' array with this joint.
            Dim res As New TKKeckverbindung
            res.iAnzStirn = iAnzStirn
            res.iFormel = iFormel
            res.iAnzVb = iAnzVb
            res.iPtrVb = iPtrVb
            Array.Copy(Me.iId, res.iId, Me.iId.Length)
            Array.Copy(Me.iPtrBearb, res.iPtrBearb, Me.iPtrBearb.Length)
            Array.Copy(Me.iFalzZugr, res.iFalzZugr, Me.iFalzZugr.Length)
            res.eStdWert = eStdWert
            res.eZugabe = eZugabe
            res.eSchnittwink = eSchnittwink
            ' Strings are immutable, so sharing the same instance with the copy is enough.
            res.sKbez = sKbez

            Return res
        End Function

    End Class

End Namespace
