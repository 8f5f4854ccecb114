Namespace Gateways.StdAluPlus
    ''' <summary>
    ''' AluPlus master data of the application server: machining systems.
    ''' </summary>
    Public Interface IStdAluPlusGateway
        Function GetBearbSysteme(request As [Global].GetBearbSystemeRequest) As [Global].GetBearbSystemeResult
    End Interface

    ''' <summary>
    ''' Posts each request to "StdAluPlus/GetBearbSysteme" through the shared channel and maps the
    ''' reply onto GetBearbSystemeResult.
    ''' </summary>
    Friend NotInheritable Class StdAluPlusGateway
        Implements IStdAluPlusGateway

        Private ReadOnly m_Channel As GatewayChannel

        Public Sub New(channel As GatewayChannel)
            m_Channel = channel
        End Sub

        Public Function GetBearbSysteme(request As [Global].GetBearbSystemeRequest) As [Global].GetBearbSystemeResult Implements IStdAluPlusGateway.GetBearbSysteme
            Return m_Channel.Call(Of [Global].GetBearbSystemeResult)("StdAluPlus", "GetBearbSysteme", request)
        End Function

    End Class
End Namespace

Namespace Gateways.StdAluPlus.[Global]

    ''' <summary>
    ''' Inside the request, each system is sent as an Item element holding a Kbez child.
    ''' </summary>
    Public Class AluBearbeitungsSystemIn
        Public Sub New(kbez As String)
            Me.Kbez = kbez
        End Sub
        Public Property Kbez As String
    End Class

    Public Class GetBearbSystemeRequest
        Inherits GatewayRequest
        ''' <summary>
        ''' An empty systeme array still sends an empty Systeme element, while Nothing leaves that
        ''' element out.
        ''' </summary>
        Public Sub New(profilgruppe As String, systeme As AluBearbeitungsSystemIn())
            Me.Profilgruppe = profilgruppe
            Me.Systeme = systeme
        End Sub
        Public Property Profilgruppe As String
        Public Property Systeme As AluBearbeitungsSystemIn()
    End Class

    Public Class AluBearbeitungsKennungOut
        Public Property Kurzbez As String
        Public Property Bezeichnung As String
    End Class

    Public Class AluBearbeitungsMakroOut
        Public Property Kurzbez As String
        Public Property Bezeichnung As String
        Public Property BearbKennung As AluBearbeitungsKennungOut
    End Class

    Public Class AluBearbeitungsFilterOut
        ''' <summary>
        ''' Integer?, so empty or missing text leaves it Nothing.
        ''' </summary>
        Public Property Aktion As Integer?
        Public Property Bezeichnung As String
        Public Property Makro As AluBearbeitungsMakroOut
        ''' <summary>
        ''' Decoded from Base64 text: an empty element gives a zero-length array, and a missing one
        ''' leaves Nothing.
        ''' </summary>
        Public Property Bedingungen As Byte()

        Public Function GetBedingungen() As Byte()
            Return Bedingungen
        End Function
    End Class

    Public Class AluBearbeitungsSystemOut
        ''' <summary>
        ''' Not nullable, so missing or empty text reads as False.
        ''' </summary>
        Public Property Exist As Boolean
        Public Property Kbez As String
        Public Property Bezeichnung As String
        Public Property Profiltypen As String
        Public Property BearbKennung As AluBearbeitungsKennungOut
        Public Property Filter As AluBearbeitungsFilterOut()

        ''' <summary>
        ''' Returns Nothing when the reply had no Filter element.
        ''' </summary>
        Public Function GetFilter() As AluBearbeitungsFilterOut()
            Return Filter
        End Function
    End Class

    Public Class GetBearbSystemeResult
        Public Property BearbSysteme As AluBearbeitungsSystemOut()

        ''' <summary>
        ''' Returns Nothing when the reply had no BearbSysteme element; one Item child gives a
        ''' one-entry array.
        ''' </summary>
        Public Function GetBearbSysteme() As AluBearbeitungsSystemOut()
            Return BearbSysteme
        End Function
    End Class

End Namespace
