' Holds one cross member of the selected construction: its number, course letter, web width,
' rebate lengths at start and end, and the angle and position of its centre line. Serialize turns
' the seven fields into bytes, and Deserialize or the byte-array constructor rebuilds them, both
' walking the fields in the same order. Serialize sizes its stream with SizeOf, which sums the
' same seven fields, and Clone gives an independent copy that includes a cloned tMitte.
Imports Telbetra.Framework

Namespace Types
''' <summary>Enthält die zutreffenden Querteile der ausgewählten Konstruktion</summary>
Public NotInheritable Class ZutrQuerTeile
    Implements ISimpleCloneable(Of ZutrQuerTeile)
    Implements ITransformable

#Region "Private Member"

    Private m_iPfNr As Short
    ''' <summary>
    ''' Starts as a blank instead of the Char default, so an object built with New() passes the
    ''' check in the sKurs setter, which Clone's initializer runs.
    ''' </summary>
    Private m_sKurs As Char = " "c
    Private m_eBreite As Single
    Private m_eFalzL As Single
    Private m_eFalzR As Single
    Private m_eWinkel As Single
    Private m_tMitte As New echtkoord

#End Region

#Region "Public Property`s"

    ''' <summary>
    ''' Enthält die Positionsnummer des Querteils (=Querteilnummer)
    ''' </summary>
    Public Property iPfNr As Short
        Get
            Return m_iPfNr
        End Get
        Set(value As Short)
            m_iPfNr = value
        End Set
    End Property

    ''' <summary>
    ''' Enthält den Kurs der Mittelinie des Querteils eins (s)üden, (N)orden, (E)(W)esten
    ''' </summary>
    Public Property sKurs As Char
        Get
            Return m_sKurs
        End Get
        Set(value As Char)
            ' Comparing a Char with Nothing tests for Chr(0), the Char default, so the property
            ' cannot be set to the null character.
            If value = Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sKurs = value
        End Set
    End Property

    ''' <summary>
    ''' Enthält die Stegbreite 
    ''' </summary>
    Public Property eBreite As Single
        Get
            Return m_eBreite
        End Get
        Set(value As Single)
            m_eBreite = value
        End Set
    End Property

    ''' <summary>
    ''' Enthält die Falzlänge am Startpunkt
    ''' </summary>
    Public Property eFalzL As Single
        Get
            Return m_eFalzL
        End Get
        Set(value As Single)
            m_eFalzL = value
        End Set
    End Property

    ''' <summary>
    ''' Enthält die Falzlänge am Endpunkt
    ''' </summary>
    Public Property eFalzR As Single
        Get
            Return m_eFalzR
        End Get
        Set(value As Single)
            m_eFalzR = value
        End Set
    End Property

    ''' <summary>
    ''' Enthält den Winkel der Stützenmittelinie
    ''' </summary>
    Public Property eWinkel As Single
        Get
            Return m_eWinkel
        End Get
        Set(value As Single)
            m_eWinkel = value
        End Set
    End Property

    ''' <summary>
    ''' Enthält die Position der Stützenmittelinie
    ''' </summary>
    Public Property tMitte As echtkoord
        Get
            Return m_tMitte
        End Get
        Set(value As echtkoord)
            ' Refusing Nothing here matters because Clone calls tMitte.Clone without a check.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_tMitte = value
        End Set
    End Property

#End Region

#Region "ITransformable Members"
    Private Const s_Version As Integer = 1
    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property
#End Region

    Sub New()

    End Sub

    Sub New(transformation As Byte())
        Deserialize(transformation)
    End Sub

    Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
        ' The fields must be read in exactly the order Serialize wrote them, or bytes land in the
        ' wrong fields. Finally closes the stream even when a read throws, and the exception still
        ' reaches the caller.
        Dim stream = New IO.ArchiveStream(transformation)
        Try
            Call Utility.Deserialize(stream, iPfNr)
            Call Utility.Deserialize(stream, sKurs)
            Call Utility.Deserialize(stream, eBreite)
            Call Utility.Deserialize(stream, eFalzL)
            Call Utility.Deserialize(stream, eFalzR)
            Call Utility.Deserialize(stream, eWinkel)
            Call Utility.Deserialize(stream, tMitte)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    Public Function Clone() As ZutrQuerTeile Implements ISimpleCloneable(Of ZutrQuerTeile).Clone
        ' The With initializer runs every property setter, so the same checks apply to the copy.
        ' tMitte is cloned so the copy and the original do not share one coordinate object.
        Return New ZutrQuerTeile With {
                .iPfNr = Me.iPfNr,
                .sKurs = Me.sKurs,
                .eBreite = Me.eBreite,
                .eFalzL = Me.eFalzL,
                .eFalzR = Me.eFalzR,
                .eWinkel = Me.eWinkel,
                .tMitte = Me.tMitte.Clone
            }
    End Function

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' Sum of the serialized sizes of the seven fields, used by Serialize to size its stream. A
        ' field written in Serialize must also be counted here.
        Return (0) + Utility.SizeOf(iPfNr) + Utility.SizeOf(sKurs) + Utility.SizeOf(eBreite) + Utility.SizeOf(eFalzL) + Utility.SizeOf(eFalzR) + Utility.SizeOf(eWinkel) + Utility.SizeOf(tMitte)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' The bytes are written in the order Deserialize reads them. ToArray is taken inside Try,
        ' before Finally closes the stream.
        Dim stream = New IO.ArchiveStream(SizeOf())
        Try
            stream.WriteBytes(Utility.Serialize(iPfNr))
            stream.WriteBytes(Utility.Serialize(sKurs))
            stream.WriteBytes(Utility.Serialize(eBreite))
            stream.WriteBytes(Utility.Serialize(eFalzL))
            stream.WriteBytes(Utility.Serialize(eFalzR))
            stream.WriteBytes(Utility.Serialize(eWinkel))
            stream.WriteBytes(Utility.Serialize(tMitte))
            Return stream.ToArray
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Function

End Class
End Namespace
