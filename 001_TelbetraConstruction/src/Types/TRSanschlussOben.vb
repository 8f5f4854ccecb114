' Plain data holder with Char, Single, Short and String properties and a two-element text array,
' all copied by Clone. The String properties refuse Nothing and start as String.Empty, so readers
' can use them without null checks. The array property keeps one fixed array and copies incoming
' values into it.
Namespace Types
    Public NotInheritable Class TRSanschlussOben
        Implements ISimpleCloneable(Of TRSanschlussOben)

        Public Property sMaterialArt() As Char

        Private m_sKbez As String = String.Empty
        Public Property sKbez() As String
            Get
                Return m_sKbez
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sKbez = value
            End Set
        End Property

        Private m_sBez As String = String.Empty
        Public Property sBez() As String
            Get
                Return m_sBez
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBez = value
            End Set
        End Property

        Public Property sFuehrMass() As Char

        Public Property eFuehrMass() As Single

        Public Property iPtrAbroll() As Short

        Public Property sAbrollMass() As Char

        Public Property eAbrollMass() As Single

        Public Property iPtrFlatter() As Short

        Public Property sFlatterMass() As Char

        Public Property eFlatterMass() As Single

        Public Property eFlatterAbs() As Single

        ''' <summary>
        ''' New String(1) {} has two slots, indices 0 and 1, which start as Nothing because no
        ''' constructor in this class fills them.
        ''' </summary>
        Private m_sDruckText() As String = New String(1) {}
        ''' <summary>
        ''' The getter hands out the internal array itself, so callers may change elements in place.
        ''' The setter accepts only an array of the same length, here two, and copies its elements
        ''' in, so the stored reference never changes.
        ''' </summary>
        Public Property sDruckText() As String()
            Get
                Return m_sDruckText
            End Get
            Set(ByVal value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_sDruckText.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sDruckText, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Value-type and String fields are assigned directly. The text array goes through
        ''' Utility.Clone into the clone's own array, which its property returns, so the two objects
        ''' do not share an array.
        ''' </summary>
        Public Function Clone() As TRSanschlussOben Implements ISimpleCloneable(Of TRSanschlussOben).Clone
            Dim klon As New TRSanschlussOben
            klon.sMaterialArt = Me.sMaterialArt
            klon.sKbez = Me.sKbez
            klon.sBez = Me.sBez
            klon.sFuehrMass = Me.sFuehrMass
            klon.eFuehrMass = Me.eFuehrMass
            klon.iPtrAbroll = Me.iPtrAbroll
            klon.sAbrollMass = Me.sAbrollMass
            klon.eAbrollMass = Me.eAbrollMass
            klon.iPtrFlatter = Me.iPtrFlatter
            klon.sFlatterMass = Me.sFlatterMass
            klon.eFlatterMass = Me.eFlatterMass
            klon.eFlatterAbs = Me.eFlatterAbs
            Utility.Clone(Me.sDruckText, klon.sDruckText)
            Return klon
        End Function

    End Class
End Namespace
