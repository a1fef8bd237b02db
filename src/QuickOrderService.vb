Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace QuickOrderService

    ''' <summary>
    ''' Client proxy of the quickorder web service of the massiveart shop
    ''' (document/literal, as a Web Reference generates it).
    ''' </summary>
    <WebServiceBinding(Name:="Service_QuickorderServiceServiceSoapBinding", [Namespace]:="urn:QuickorderService")> _
    Public Class Service_QuickorderServiceService
        Inherits SoapHttpClientProtocol

        ''' <summary>
        ''' Sends the order XML and returns the answer 'status;orderID;URL'.
        ''' </summary>
        <SoapDocumentMethod("", RequestNamespace:="urn:QuickorderService", ResponseNamespace:="urn:QuickorderService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function create(ByVal requestXML As String) As <XmlElement("return")> String
            Dim results() As Object = Me.Invoke("create", New Object() {requestXML})
            Return CType(results(0), String)
        End Function

    End Class

End Namespace
