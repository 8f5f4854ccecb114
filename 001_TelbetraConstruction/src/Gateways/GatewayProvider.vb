Imports System.Configuration
Imports Telbetra.Framework.Exchange

Namespace Gateways
    ''' <summary>
    ''' Hands out the gateways to the application server. The server's address is the setting
    ''' "GatewayAddress" of the program's configuration; without it the server on this machine is used.
    ''' </summary>
    Public Class GatewayProvider

        Private Const s_DefaultAddress As String = "http://127.0.0.1:8747/gateways/"

        Private ReadOnly m_Channel As GatewayChannel
        Private ReadOnly m_Transformer As New ExchangeDataTransformer()

        Public Sub New()
            Dim address As String = ConfigurationManager.AppSettings("GatewayAddress")
            If String.IsNullOrEmpty(address) Then
                address = s_DefaultAddress
            End If
            m_Channel = New GatewayChannel(address, New Logging.GatewayLogger())
        End Sub

        Public ReadOnly Property Transformer As ExchangeDataTransformer
            Get
                Return m_Transformer
            End Get
        End Property

        Public Function GetBusinessGateway() As Business.IBusinessGateway
            Return New Business.BusinessGateway(m_Channel)
        End Function

        Public Function GetTechnic2DGateway() As Technic2D.ITechnic2DGateway
            Return New Technic2D.Technic2DGateway(m_Channel)
        End Function

        Public Function GetTechnic3DGateway() As Technic3D.ITechnic3DGateway
            Return New Technic3D.Technic3DGateway(m_Channel)
        End Function

        Public Function GetStdGlasGateway() As StdGlas.IStdGlasGateway
            Return New StdGlas.StdGlasGateway(m_Channel)
        End Function

        Public Function GetStdRollladenGateway() As StdRollladen.IStdRollladenGateway
            Return New StdRollladen.StdRollladenGateway(m_Channel)
        End Function

        Public Function GetStd2DGateway() As Std2D.IStd2DGateway
            Return New Std2D.Std2DGateway(m_Channel)
        End Function

        Public Function GetStdAluPlusGateway() As StdAluPlus.IStdAluPlusGateway
            Return New StdAluPlus.StdAluPlusGateway(m_Channel)
        End Function

    End Class

    ''' <summary>
    ''' Writes the gateway calls to the program's log when logging is switched on.
    ''' </summary>
    Public Interface IGatewayLogger
        ReadOnly Property IsLoggingEnabled As Boolean
        Sub Log(message As String)
    End Interface

    ''' <summary>
    ''' Base of every gateway request: the window the server may show its dialogs on.
    ''' </summary>
    Public MustInherit Class GatewayRequest
        Public Property ParentWindowHandle As IntPtr
    End Class
End Namespace
