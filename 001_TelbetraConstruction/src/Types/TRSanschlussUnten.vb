' Data holder for two names, a Char, two Singles and a two-element text array, with a Clone that
' copies every property. The String setters reject Nothing. The text-array setter copies into the
' fixed internal array, so each instance keeps its own array for its whole life.
Namespace Types
    Public NotInheritable Class TRSanschlussUnten
        Implements ISimpleCloneable(Of TRSanschlussUnten)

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

        Public Property eSchnittwinkel() As Single

        ''' <summary>
        ''' Two slots, indices 0 and 1; the class has no constructor, so both are Nothing until set.
        ''' </summary>
        Private m_sDruckText() As String = New String(1) {}
        Public Property sDruckText() As String()
            Get
                Return m_sDruckText
            End Get
            Set(ByVal value As String())
                ' Throws on Nothing, then on any length other than the internal array's length, so
                ' the stored array is never replaced.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_sDruckText.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sDruckText, value.Length)
            End Set
        End Property

        Public Function Clone() As TRSanschlussUnten Implements ISimpleCloneable(Of TRSanschlussUnten).Clone
            Dim klon As New TRSanschlussUnten
            klon.sKbez = Me.sKbez
            klon.sBez = Me.sBez
            klon.sFuehrMass = Me.sFuehrMass
            klon.eFuehrMass = Me.eFuehrMass
            klon.eSchnittwinkel = Me.eSchnittwinkel
            ' Fills the clone's own two-slot array rather than sharing Me's.
            Utility.Clone(Me.sDruckText, klon.sDruckText)
            Return klon
        End Function

    End Class
End Namespace
