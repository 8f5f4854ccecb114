Namespace Gateways.Std2D
    ''' <summary>
    ''' Wood master data of the application server: drainage and dowel systems, squared timber.
    ''' </summary>
    Public Interface IStd2DGateway
        Function GetEntwDuebSysteme(request As [Global].GetEntwDuebSystemeRequest) As [Global].GetEntwDuebSystemeResult
        Function GetKantelDateTime(request As [Global].GetKantelDateTimeRequest) As [Global].GetKantelDateTimeResult
        Function GetKantelListe(request As [Global].GetKantelListeRequest) As [Global].GetKantelListeResult
    End Interface

    ''' <summary>
    ''' Each method posts its request to "Std2D/" plus its own name through the shared channel and
    ''' returns the reply mapped onto the result type; GatewayProvider creates a new instance around
    ''' its single channel on each GetStd2DGateway call.
    ''' </summary>
    Friend NotInheritable Class Std2DGateway
        Implements IStd2DGateway

        ''' <summary>
        ''' Becomes the gateway part of the URL, e.g. ".../Std2D/GetKantelListe".
        ''' </summary>
        Private Const s_Name As String = "Std2D"
        Private ReadOnly m_Channel As GatewayChannel

        Public Sub New(channel As GatewayChannel)
            m_Channel = channel
        End Sub

        Public Function GetEntwDuebSysteme(request As [Global].GetEntwDuebSystemeRequest) As [Global].GetEntwDuebSystemeResult Implements IStd2DGateway.GetEntwDuebSysteme
            Return m_Channel.Call(Of [Global].GetEntwDuebSystemeResult)(s_Name, "GetEntwDuebSysteme", request)
        End Function

        Public Function GetKantelDateTime(request As [Global].GetKantelDateTimeRequest) As [Global].GetKantelDateTimeResult Implements IStd2DGateway.GetKantelDateTime
            Return m_Channel.Call(Of [Global].GetKantelDateTimeResult)(s_Name, "GetKantelDateTime", request)
        End Function

        Public Function GetKantelListe(request As [Global].GetKantelListeRequest) As [Global].GetKantelListeResult Implements IStd2DGateway.GetKantelListe
            Return m_Channel.Call(Of [Global].GetKantelListeResult)(s_Name, "GetKantelListe", request)
        End Function

    End Class
End Namespace

Namespace Gateways.Std2D.[Global]

    Public Class GetEntwDuebSystemeRequest
        Inherits GatewayRequest
        ''' <summary>
        ''' A Nothing language is left out of the request XML rather than sent empty.
        ''' </summary>
        Public Sub New(sprache As String)
            Me.Sprache = sprache
        End Sub
        Public Property Sprache As String
    End Class

    Public Class EntwDuebSystemOut
        Public Property Kbez As String
        Public Property Bez As String
        Public Property DrucktextMandant As String
        Public Property DrucktextGp As String
    End Class

    Public Class GetEntwDuebSystemeResult
        Public Property EntwSysteme As EntwDuebSystemOut()
        Public Property DuebSysteme As EntwDuebSystemOut()

        ''' <summary>
        ''' Returns Nothing when the reply had no EntwSysteme element; an element without Item
        ''' children gives an empty array.
        ''' </summary>
        Public Function GetEntwSysteme() As EntwDuebSystemOut()
            Return EntwSysteme
        End Function

        Public Function GetDuebSysteme() As EntwDuebSystemOut()
            Return DuebSysteme
        End Function
    End Class

    ''' <summary>
    ''' Sends only the inherited ParentWindowHandle.
    ''' </summary>
    Public Class GetKantelDateTimeRequest
        Inherits GatewayRequest
    End Class

    Public Class GetKantelDateTimeResult
        ''' <summary>
        ''' Kept as the text the server sent; nothing here parses it as a date.
        ''' </summary>
        Public Property DatumZeit As String
    End Class

    ''' <summary>
    ''' Having no public properties, each entry goes out as its ToString text, which for this class
    ''' is its full type name.
    ''' </summary>
    Public Class KantelHolzartIn
    End Class

    Public Class GetKantelListeRequest
        Inherits GatewayRequest
        Public Sub New(holzarten As KantelHolzartIn())
            Me.Holzarten = holzarten
        End Sub
        Public Property Holzarten As KantelHolzartIn()
        ''' <summary>
        ''' Being a non-nullable Boolean, it is sent even when False, as "False".
        ''' </summary>
        Public Property TransferBinaryData As Boolean
    End Class

    ''' <summary>
    ''' Without properties, any reply content is dropped; the call still raises a Fault reply as an
    ''' exception.
    ''' </summary>
    Public Class GetKantelListeResult
    End Class

End Namespace
