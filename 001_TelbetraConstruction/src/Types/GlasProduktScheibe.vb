' Holds one record made of scalars, seven strings, a three-element Int16 array, a two-element
' string array and a nine-element array of GlasProduktVerbundElement. The constructor prepares
' each field: strings become String.Empty, and the three arrays go to Utility.Initialize. Setters
' keep the strings non-Nothing and the arrays at their fixed lengths by copying into the existing
' arrays. Clone copies scalars and strings through the setters, copies iRGB element by element,
' and passes the other two arrays to Utility.Clone with the new instance's arrays as targets.
Namespace Types

    Public NotInheritable Class GlasProduktScheibe
        Implements ISimpleCloneable(Of GlasProduktScheibe)


        ''' <summary>
        ''' 0S has the Int16 type of the elements in m_iRGB.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Me.m_iRGB, 0S)
            Me.m_sKbez = String.Empty
            Me.m_sBez = String.Empty
            Me.m_sPreisGrp = String.Empty
            Me.m_sSkizze = String.Empty
            Me.m_sFarbe = String.Empty
            Me.m_sFarbeBez = String.Empty
            Me.m_sFarbeRal = String.Empty
            Utility.Initialize(Me.m_sDruckText, String.Empty)
            ' This is the one-argument form of Utility.Initialize, called with the element array
            ' and no default value.
            Utility.Initialize(Me.m_tVbElement)
        End Sub


        Private m_eDicke As Single
        Public Property eDicke() As Single
            Get
                Return Me.m_eDicke
            End Get
            Set(ByVal value As Single)
                Me.m_eDicke = value
            End Set
        End Property

        Private m_iChanged As Int16
        Public Property iChanged() As Int16
            Get
                Return Me.m_iChanged
            End Get
            Set(ByVal value As Int16)
                Me.m_iChanged = value
            End Set
        End Property

        Private m_iBasisGlasArt As Int16
        Public Property iBasisGlasArt() As Int16
            Get
                Return Me.m_iBasisGlasArt
            End Get
            Set(ByVal value As Int16)
                Me.m_iBasisGlasArt = value
            End Set
        End Property

        Private m_bRGBda As Boolean
        Public Property bRGBda() As Boolean
            Get
                Return Me.m_bRGBda
            End Get
            Set(ByVal value As Boolean)
                Me.m_bRGBda = value
            End Set
        End Property

        ''' <summary>
        ''' New Int16(2) {} makes three elements, indices 0 to 2. A value for the setter must have
        ''' exactly three entries.
        ''' </summary>
        Private ReadOnly m_iRGB As Int16() = New Int16(2) {}
        Public Property iRGB() As Int16()
            Get
                Return Me.m_iRGB
            End Get
            Set(ByVal value As Int16())
                ' Passing {1, 2} throws ArgumentOutOfRangeException because the length is 2 and
                ' not 3, and the stored values stay unchanged.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                ElseIf (Me.m_iRGB.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_iRGB, value.Length)
            End Set
        End Property

        Private m_bDrehbar As Boolean
        Public Property bDrehbar() As Boolean
            Get
                Return Me.m_bDrehbar
            End Get
            Set(ByVal value As Boolean)
                Me.m_bDrehbar = value
            End Set
        End Property

        Private m_bGedreht As Boolean
        Public Property bGedreht() As Boolean
            Get
                Return Me.m_bGedreht
            End Get
            Set(ByVal value As Boolean)
                Me.m_bGedreht = value
            End Set
        End Property

        Private m_bStrukturSeite As Boolean
        Public Property bStrukturSeite() As Boolean
            Get
                Return Me.m_bStrukturSeite
            End Get
            Set(ByVal value As Boolean)
                Me.m_bStrukturSeite = value
            End Set
        End Property

        Private m_bStrukturVerlauf As Boolean
        Public Property bStrukturVerlauf() As Boolean
            Get
                Return Me.m_bStrukturVerlauf
            End Get
            Set(ByVal value As Boolean)
                Me.m_bStrukturVerlauf = value
            End Set
        End Property

        Private m_iStrukturVerlauf As Int16
        Public Property iStrukturVerlauf() As Int16
            Get
                Return Me.m_iStrukturVerlauf
            End Get
            Set(ByVal value As Int16)
                Me.m_iStrukturVerlauf = value
            End Set
        End Property

        ''' <summary>
        ''' Like the other six string properties, sKbez starts as String.Empty and only accepts
        ''' non-Nothing values.
        ''' </summary>
        Private m_sKbez As String
        Public Property sKbez() As String
            Get
                Return Me.m_sKbez
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sKbez = value
            End Set
        End Property

        Private m_sBez As String
        Public Property sBez() As String
            Get
                Return Me.m_sBez
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sBez = value
            End Set
        End Property

        Private m_sPreisGrp As String
        Public Property sPreisGrp() As String
            Get
                Return Me.m_sPreisGrp
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sPreisGrp = value
            End Set
        End Property

        Private m_sSkizze As String
        Public Property sSkizze() As String
            Get
                Return Me.m_sSkizze
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sSkizze = value
            End Set
        End Property

        Private m_sFarbe As String
        Public Property sFarbe() As String
            Get
                Return Me.m_sFarbe
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sFarbe = value
            End Set
        End Property

        Private m_sFarbeBez As String
        Public Property sFarbeBez() As String
            Get
                Return Me.m_sFarbeBez
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sFarbeBez = value
            End Set
        End Property

        Private m_sFarbeRal As String
        Public Property sFarbeRal() As String
            Get
                Return Me.m_sFarbeRal
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sFarbeRal = value
            End Set
        End Property

        ''' <summary>
        ''' Two slots, indices 0 and 1. The parentheses around the returned field do not change the
        ''' result; the getter still hands out the live array.
        ''' </summary>
        Private ReadOnly m_sDruckText As String() = New String(1) {}
        Public Property sDruckText() As String()
            Get
                Return (Me.m_sDruckText)
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                ElseIf (Me.m_sDruckText.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sDruckText, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' New GlasProduktVerbundElement(8) {} holds nine references, indices 0 to 8. The array
        ''' object stays the same while its slots can be refilled.
        ''' </summary>
        Private ReadOnly m_tVbElement As GlasProduktVerbundElement() = New GlasProduktVerbundElement(8) {}
        Public Property tVbElement() As GlasProduktVerbundElement()
            Get
                Return Me.m_tVbElement
            End Get
            Set(ByVal value As GlasProduktVerbundElement())
                ' The length must be exactly 9. Individual elements are not checked, so Nothing
                ' entries pass.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                ElseIf (Me.m_tVbElement.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                ' Array.Copy on an array of class instances copies references. After the setter
                ' runs, this object and the caller's array point at the same element objects, so a
                ' change to one element's properties shows in both.
                Array.Copy(value, Me.m_tVbElement, value.Length)
            End Set
        End Property


        ''' <summary>
        ''' The new instance comes out of its constructor with its own three arrays already set up,
        ''' and the values are then copied into them.
        ''' </summary>
        Public Overloads Function Clone() As GlasProduktScheibe Implements ISimpleCloneable(Of GlasProduktScheibe).Clone
            Dim o As GlasProduktScheibe = New GlasProduktScheibe()
            o.eDicke = Me.eDicke
            o.iChanged = Me.iChanged
            o.iBasisGlasArt = Me.iBasisGlasArt
            o.bRGBda = Me.bRGBda
            ' iRGB holds Int16 values, so a plain Array.Copy of all three elements gives the copy
            ' independent numbers.
            Array.Copy(Me.iRGB, o.iRGB, Me.iRGB.Length)
            o.bDrehbar = Me.bDrehbar
            o.bGedreht = Me.bGedreht
            o.bStrukturSeite = Me.bStrukturSeite
            o.bStrukturVerlauf = Me.bStrukturVerlauf
            o.iStrukturVerlauf = Me.iStrukturVerlauf
            o.sKbez = Me.sKbez
            o.sBez = Me.sBez
            o.sPreisGrp = Me.sPreisGrp
            o.sSkizze = Me.sSkizze
            o.sFarbe = Me.sFarbe
            o.sFarbeBez = Me.sFarbeBez
            o.sFarbeRal = Me.sFarbeRal
            ' The two-element string array goes to Utility.Clone with the copy's own array as the
            ' target.
            Utility.Clone(Me.sDruckText, o.sDruckText)
            ' The nine-element array is handled by Utility.Clone as well, so it is not copied with
            ' the reference-copying Array.Copy used in the tVbElement setter.
            Utility.Clone(Me.tVbElement, o.tVbElement)

            Return o
        End Function
    End Class

End Namespace
