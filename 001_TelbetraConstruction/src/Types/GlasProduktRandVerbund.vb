' Holds the values of one record: a flag, a change counter, three Single widths, eleven strings
' and three two-element string arrays. All eleven scalar strings start as String.Empty and their
' setters reject Nothing, so those properties never return Nothing. The three arrays are ReadOnly
' and fixed at two elements. Their setters copy into the existing array, and Clone hands each one
' to Utility.Clone with the new instance's own array as the target. Clone goes through the public
' setters, so every rule a setter enforces also applies while copying.
Namespace Types

    Public NotInheritable Class GlasProduktRandVerbund
        Implements ISimpleCloneable(Of GlasProduktRandVerbund)


        ''' <summary>
        ''' Only the scalar strings are set here. The three two-element string arrays are left
        ''' alone, so their elements stay Nothing until something writes them.
        ''' </summary>
        Public Sub New()
            Me.m_sAbstHalter = String.Empty
            Me.m_sAbstHalterBez = String.Empty
            Me.m_sPreisGrpHalter = String.Empty
            Me.m_sAbstFarbe = String.Empty
            Me.m_sAbstFarbeBez = String.Empty
            Me.m_sAbstFarbeSystem = String.Empty
            Me.m_sSekDicht = String.Empty
            Me.m_sSekDichtBez = String.Empty
            Me.m_sPreisGrpDicht = String.Empty
            Me.m_sDichtArt = String.Empty
            Me.m_sDichtArtBez = String.Empty
        End Sub


        Private m_bDruckAusgleich As Boolean
        Public Property bDruckAusgleich() As Boolean
            Get
                Return Me.m_bDruckAusgleich
            End Get
            Set(ByVal value As Boolean)
                Me.m_bDruckAusgleich = value
            End Set
        End Property

        ''' <summary>
        ''' Plain Int16 with no range check; any value from -32768 to 32767 is stored.
        ''' </summary>
        Private m_iChanged As Int16
        Public Property iChanged() As Int16
            Get
                Return Me.m_iChanged
            End Get
            Set(ByVal value As Int16)
                Me.m_iChanged = value
            End Set
        End Property

        Private m_eRandEinstand As Single
        Public Property eRandEinstand() As Single
            Get
                Return Me.m_eRandEinstand
            End Get
            Set(ByVal value As Single)
                Me.m_eRandEinstand = value
            End Set
        End Property

        Private m_eBreiteAH As Single
        Public Property eBreiteAH() As Single
            Get
                Return Me.m_eBreiteAH
            End Get
            Set(ByVal value As Single)
                Me.m_eBreiteAH = value
            End Set
        End Property

        Private m_eBreiteRA As Single
        Public Property eBreiteRA() As Single
            Get
                Return Me.m_eBreiteRA
            End Get
            Set(ByVal value As Single)
                Me.m_eBreiteRA = value
            End Set
        End Property

        ''' <summary>
        ''' Every scalar string setter in this class follows the same rule. Nothing throws
        ''' ArgumentNullException and leaves the old value in place, while any other string,
        ''' including an empty one, replaces it.
        ''' </summary>
        Private m_sAbstHalter As String
        Public Property sAbstHalter() As String
            Get
                Return Me.m_sAbstHalter
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sAbstHalter = value
            End Set
        End Property

        Private m_sAbstHalterBez As String
        Public Property sAbstHalterBez() As String
            Get
                Return Me.m_sAbstHalterBez
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sAbstHalterBez = value
            End Set
        End Property

        Private m_sPreisGrpHalter As String
        Public Property sPreisGrpHalter() As String
            Get
                Return Me.m_sPreisGrpHalter
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sPreisGrpHalter = value
            End Set
        End Property

        ''' <summary>
        ''' New String(1) {} gives two slots, indices 0 and 1. The getter returns the live array, so
        ''' writing sDruckTextHalter(0) = x changes this object directly without passing through the
        ''' setter.
        ''' </summary>
        Private ReadOnly m_sDruckTextHalter As String() = New String(1) {}
        Public Property sDruckTextHalter() As String()
            Get
                Return Me.m_sDruckTextHalter
            End Get
            Set(ByVal value As String())
                ' Only the array itself is checked for Nothing and for length two. Its elements
                ' are not checked, so a value such as {Nothing, "a"} is accepted and stored.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                ElseIf (Me.m_sDruckTextHalter.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                ' Strings are immutable, so copying the references still leaves this object
                ' independent of later changes to the caller's array.
                Array.Copy(value, Me.m_sDruckTextHalter, value.Length)
            End Set
        End Property


        Private m_sAbstFarbe As String
        Public Property sAbstFarbe() As String
            Get
                Return Me.m_sAbstFarbe
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sAbstFarbe = value
            End Set
        End Property

        Private m_sAbstFarbeBez As String
        Public Property sAbstFarbeBez() As String
            Get
                Return Me.m_sAbstFarbeBez
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sAbstFarbeBez = value
            End Set
        End Property

        Private m_sAbstFarbeSystem As String
        Public Property sAbstFarbeSystem() As String
            Get
                Return Me.m_sAbstFarbeSystem
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sAbstFarbeSystem = value
            End Set
        End Property

        ''' <summary>
        ''' Same layout as sDruckTextHalter: two slots, with indices 0 and 1 as the only valid
        ''' positions.
        ''' </summary>
        Private ReadOnly m_sDruckTextFarbe As String() = New String(1) {}
        Public Property sDruckTextFarbe() As String()
            Get
                Return Me.m_sDruckTextFarbe
            End Get
            Set(ByVal value As String())
                ' An array of length 1 or 3 throws ArgumentOutOfRangeException, and the stored
                ' elements are left unchanged.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                ElseIf (Me.m_sDruckTextFarbe.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sDruckTextFarbe, value.Length)
            End Set
        End Property


        Private m_sSekDicht As String
        Public Property sSekDicht() As String
            Get
                Return Me.m_sSekDicht
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sSekDicht = value
            End Set
        End Property

        Private m_sSekDichtBez As String
        Public Property sSekDichtBez() As String
            Get
                Return Me.m_sSekDichtBez
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sSekDichtBez = value
            End Set
        End Property

        Private m_sPreisGrpDicht As String
        Public Property sPreisGrpDicht() As String
            Get
                Return Me.m_sPreisGrpDicht
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sPreisGrpDicht = value
            End Set
        End Property

        ''' <summary>
        ''' The third two-element print-text array. Like the other two, its slots start as Nothing
        ''' and no setter fills them.
        ''' </summary>
        Private ReadOnly m_sDruckTextDicht As String() = New String(1) {}
        Public Property sDruckTextDicht() As String()
            Get
                Return Me.m_sDruckTextDicht
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                ElseIf (Me.m_sDruckTextDicht.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sDruckTextDicht, value.Length)
            End Set
        End Property

        Private m_sDichtArt As String
        Public Property sDichtArt() As String
            Get
                Return Me.m_sDichtArt
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sDichtArt = value
            End Set
        End Property

        Private m_sDichtArtBez As String
        Public Property sDichtArtBez() As String
            Get
                Return Me.m_sDichtArtBez
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sDichtArtBez = value
            End Set
        End Property


        ''' <summary>
        ''' The new instance's constructor runs first, so its strings already hold String.Empty and
        ''' its arrays exist before any value is copied over.
        ''' </summary>
        Public Overloads Function Clone() As GlasProduktRandVerbund Implements ISimpleCloneable(Of GlasProduktRandVerbund).Clone
            Dim o As GlasProduktRandVerbund = New GlasProduktRandVerbund()
            ' Scalars are assigned through the setters. Because the source strings are never
            ' Nothing, the null checks in the string setters do not throw here.
            o.bDruckAusgleich = Me.bDruckAusgleich
            o.iChanged = Me.iChanged
            o.eRandEinstand = Me.eRandEinstand
            o.eBreiteAH = Me.eBreiteAH
            o.eBreiteRA = Me.eBreiteRA
            o.sAbstHalter = Me.sAbstHalter
            o.sAbstHalterBez = Me.sAbstHalterBez
            o.sPreisGrpHalter = Me.sPreisGrpHalter
            ' The source array and the copy's own ReadOnly array go to Utility.Clone. The copy's
            ' array object is never replaced, only its contents are written.
            Utility.Clone(Me.sDruckTextHalter, o.sDruckTextHalter)
            o.sAbstFarbe = Me.sAbstFarbe
            o.sAbstFarbeBez = Me.sAbstFarbeBez
            o.sAbstFarbeSystem = Me.sAbstFarbeSystem
            ' Same pattern for the second array, placed after the three scalar strings that come
            ' before it.
            Utility.Clone(Me.sDruckTextFarbe, o.sDruckTextFarbe)
            o.sSekDicht = Me.sSekDicht
            o.sSekDichtBez = Me.sSekDichtBez
            o.sPreisGrpDicht = Me.sPreisGrpDicht
            ' The third array is handled the same way, so each of the three arrays is filled in
            ' its own Utility.Clone call.
            Utility.Clone(Me.sDruckTextDicht, o.sDruckTextDicht)
            o.sDichtArt = Me.sDichtArt
            ' Last scalar copied; the finished copy is returned.
            o.sDichtArtBez = Me.sDichtArtBez

            Return o
        End Function
    End Class

End Namespace
