' Holds fixed-length text fields as FixedString values, Single range bounds, Int16 counters, a
' Char, a flag and a plain string, and Clone copies them into a new instance. Each FixedString
' field is created with its length: twelve for sFertauftrag, sFertlos and sBaBelegNr, and eight
' for sBaPosNr. Their setters build a new FixedString from the field's current Length and the
' incoming value instead of storing the caller's object. Clone passes FixedString clones through
' those same setters, so the copies are rebuilt with the target field's length.
Option Explicit On
Option Strict On
Option Infer Off

Imports Telbetra.Construction.Text

Namespace Types
    Public NotInheritable Class Datenlesesteuerung
        Implements ISimpleCloneable(Of Datenlesesteuerung)

#Region " Constructor "
        Public Sub New()
        End Sub
#End Region

#Region " ISimpleCloneable "
        Public Function Clone() As Datenlesesteuerung Implements ISimpleCloneable(Of Datenlesesteuerung).Clone
            ' Members are assigned through their setters, except m_bGlasProduktReload, which the
            ' initializer sets directly as a field. The result is the same, because that setter
            ' only stores the value.
            Return New Datenlesesteuerung With
                {
                    .sFertauftrag = sFertauftrag.Clone(),
                    .sFertlos = sFertlos.Clone(),
                    .iVonStck = iVonStck,
                    .iBisStck = iBisStck,
                    .sZubehoerbasis = sZubehoerbasis,
                    .iLaufnrStueck = iLaufnrStueck,
                    .iAnzPos = iAnzPos,
                    .m_bGlasProduktReload = bGlasProduktReload,
                    .iBaPosLfdNr = iBaPosLfdNr,
                    .sBaBelegNr = sBaBelegNr.Clone(),
                    .sBaPosNr = sBaPosNr.Clone(),
                    .sBaPosID = sBaPosID
                }
        End Function
#End Region


#Region "Properties"
        Private m_sFertauftrag As New Telbetra.Construction.Text.FixedString(12)
        Public Property sFertauftrag() As FixedString
            Get
                Return m_sFertauftrag
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The new FixedString takes its length from the current field, not from value. The
                ' length given at declaration therefore carries over, and the caller's object is
                ' not stored.
                m_sFertauftrag = New FixedString(m_sFertauftrag.Length, value)
            End Set
        End Property

        Private m_sFertlos As New Telbetra.Construction.Text.FixedString(12)
        Public Property sFertlos() As FixedString
            Get
                Return m_sFertlos
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sFertlos = New FixedString(m_sFertlos.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Single despite the i prefix, like iBisStck, so fractional values are kept as they are.
        ''' </summary>
        Private m_iVonStck As Single
        Public Property iVonStck() As Single
            Get
                Return m_iVonStck
            End Get

            Set(ByVal value As Single)
                m_iVonStck = value
            End Set
        End Property

        Private m_iBisStck As Single
        Public Property iBisStck() As Single
            Get
                Return m_iBisStck
            End Get

            Set(ByVal value As Single)
                m_iBisStck = value
            End Set
        End Property

        ''' <summary>
        ''' A Char that stays ChrW(0) until it is set.
        ''' </summary>
        Private m_sZubehoerbasis As Char
        Public Property sZubehoerbasis() As Char
            Get
                Return m_sZubehoerbasis
            End Get

            Set(ByVal value As Char)
                m_sZubehoerbasis = value
            End Set
        End Property

        Private m_iLaufnrStueck As Int16
        Public Property iLaufnrStueck() As Int16
            Get
                Return m_iLaufnrStueck
            End Get

            Set(ByVal value As Int16)
                m_iLaufnrStueck = value
            End Set
        End Property

        Private m_iAnzPos As Int16
        Public Property iAnzPos() As Int16
            Get
                Return m_iAnzPos
            End Get

            Set(ByVal value As Int16)
                m_iAnzPos = value
            End Set
        End Property

        Private m_bGlasProduktReload As Boolean
        Public Property bGlasProduktReload() As Boolean
            Get
                Return m_bGlasProduktReload
            End Get

            Set(ByVal value As Boolean)
                m_bGlasProduktReload = value
            End Set
        End Property

        Private m_iBaPosLfdNr As Int16
        Public Property iBaPosLfdNr() As Int16
            Get
                Return m_iBaPosLfdNr
            End Get

            Set(ByVal value As Int16)
                m_iBaPosLfdNr = value
            End Set
        End Property

        Private m_sBaBelegNr As New Telbetra.Construction.Text.FixedString(12)
        Public Property sBaBelegNr() As FixedString
            Get
                Return m_sBaBelegNr
            End Get

            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Same rule as sFertauftrag: the declared length of twelve carries over, and a new
                ' object is stored.
                m_sBaBelegNr = New FixedString(m_sBaBelegNr.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Eight characters, shorter than the other FixedString fields; the setter keeps this
        ''' length.
        ''' </summary>
        Private m_sBaPosNr As New Telbetra.Construction.Text.FixedString(8)
        Public Property sBaPosNr() As FixedString
            Get
                Return m_sBaPosNr
            End Get

            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBaPosNr = New FixedString(m_sBaPosNr.Length, value)
            End Set
        End Property

        Private m_sBaPosID As String = String.Empty
        Public Property sBaPosID() As String
            Get
                Return m_sBaPosID
            End Get

            Set(ByVal value As String)
                ' Rejects Nothing, so sBaPosID, which starts as String.Empty, is never Nothing.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBaPosID = value
            End Set
        End Property

#End Region


    End Class
End Namespace
