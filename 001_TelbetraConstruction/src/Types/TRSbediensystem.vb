' Data holder with strings, numbers, a FixedString of length 8 and a two-element text array, all
' copied by Clone. The String setters reject Nothing. The FixedString and array setters keep their
' sizes by rebuilding or copying into storage of the existing length.
Imports Telbetra.Construction.Text

Namespace Types
    Public NotInheritable Class TRSbediensystem
        Implements ISimpleCloneable(Of TRSbediensystem)

        Private m_sProfGrp As String = String.Empty
        Public Property sProfGrp() As String
            Get
                Return m_sProfGrp
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sProfGrp = value
            End Set
        End Property

        Public Property iMatArtProfil() As Short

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

        ''' <summary>
        ''' The field starts as a FixedString of length 8, and the setter reuses the current length
        ''' for every later value.
        ''' </summary>
        Private m_sSkizze As New FixedString(8)
        Public Property sSkizze() As FixedString
            Get
                Return m_sSkizze
            End Get
            Set(ByVal value As FixedString)
                ' Rejects Nothing, then wraps the value in a new FixedString built with the
                ' current length (8 from the start), so the stored object is never the caller's
                ' instance.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sSkizze = New FixedString(m_sSkizze.Length, value)
            End Set
        End Property

        Public Property eVerstKurz() As Single

        Public Property bBeidseitig() As Boolean

        Public Property iSkizzeBreite() As Short

        Public Property iSkizzeHoehe() As Short

        Public Property iAnzBedien() As Short

        Public Property iStartBedien() As Short

        ''' <summary>
        ''' Two slots, indices 0 and 1, which the constructor passes to Utility.Initialize with
        ''' String.Empty.
        ''' </summary>
        Private m_sDruckText() As String = New String(1) {}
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

        Public Sub New()
            Utility.Initialize(Of String)(Me.sDruckText, String.Empty)
        End Sub

        Public Function Clone() As TRSbediensystem Implements ISimpleCloneable(Of TRSbediensystem).Clone
            Dim klon As New TRSbediensystem
            klon.sProfGrp = Me.sProfGrp
            klon.iMatArtProfil = Me.iMatArtProfil
            klon.sKbez = Me.sKbez
            klon.sBez = Me.sBez
            ' sSkizze.Clone() yields a separate FixedString, which the setter then wraps again in
            ' a new instance of the field's length.
            klon.sSkizze = Me.sSkizze.Clone()
            klon.eVerstKurz = Me.eVerstKurz
            klon.bBeidseitig = Me.bBeidseitig
            klon.iSkizzeBreite = Me.iSkizzeBreite
            klon.iSkizzeHoehe = Me.iSkizzeHoehe
            klon.iAnzBedien = Me.iAnzBedien
            klon.iStartBedien = Me.iStartBedien
            ' Copies the print texts into the clone's own array rather than sharing Me's.
            Utility.Clone(Me.sDruckText, klon.sDruckText)
            Return klon
        End Function

    End Class
End Namespace
