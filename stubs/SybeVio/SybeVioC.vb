' Stand-in for the SybeVioC client library of the invoice platform (not served by any registry),
' written from its callers in 003 (FacturaE.IESAEmpresa.vb): a SOAP 1.1 (BasicHttpBinding) client of the
' platform's web service at the URL it is given. The operation names and the contract namespace
' are this stand-in's own; a local server for it implements IServerWebServices.
Namespace SybeVio

    <ServiceContract(Namespace:="http://tempuri.org/")>
    Public Interface IServerWebServices
        <OperationContract()>
        Function Login(user As String, pass As String) As CLResponseMessageNew
        <OperationContract()>
        Function EnviarFactura(token As String, xml As String) As CLResponseMessageNew
    End Interface

    Public Class SybeVioC

        ''' <summary>Logs in; on code "0", data holds an XML reply with the message_token.</summary>
        Public Function Login(user As String, pass As String, url As String) As CLResponseMessageNew
            Return Llamar(url, Function(c) c.Login(user, pass))
        End Function

        ''' <summary>Sends one invoice XML with the token from Login; data holds result and message.</summary>
        Public Function EnviarFactura(token As String, xml As String, url As String) As CLResponseMessageNew
            Return Llamar(url, Function(c) c.EnviarFactura(token, xml))
        End Function

        Private Function Llamar(url As String, operacion As Func(Of IServerWebServices, CLResponseMessageNew)) As CLResponseMessageNew
            Dim uri As New Uri(url)
            Dim binding As New BasicHttpBinding(If(uri.Scheme = Uri.UriSchemeHttps, BasicHttpSecurityMode.Transport, BasicHttpSecurityMode.None))
            binding.MaxReceivedMessageSize = Integer.MaxValue
            binding.ReaderQuotas.MaxStringContentLength = Integer.MaxValue
            Dim factory As New ChannelFactory(Of IServerWebServices)(binding, New EndpointAddress(uri))
            Try
                Return operacion(factory.CreateChannel())
            Finally
                factory.Abort()
            End Try
        End Function
    End Class

End Namespace
