Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace HybrisOrderService

    ''' <summary>
    ''' Client proxy of the quickorder web service of the hybris shop
    ''' (document/literal with bare message classes, as a Web Reference generates it).
    ''' </summary>
    <WebServiceBinding(Name:="DefaultIVScannerWSServiceSoapBinding", [Namespace]:="urn:IVScannerWS")> _
    Public Class DefaultIVScannerWSService
        Inherits SoapHttpClientProtocol

        <SoapDocumentMethod("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)> _
        Public Function create(<XmlElement("create", [Namespace]:="urn:IVScannerWS")> ByVal create1 As create) As <XmlElement("createResponse", [Namespace]:="urn:IVScannerWS")> createResponse
            Dim results() As Object = Me.Invoke("create", New Object() {create1})
            Return CType(results(0), createResponse)
        End Function

    End Class

    ''' <summary>
    ''' Request message of the create operation: the order XML.
    ''' </summary>
    <XmlType([Namespace]:="urn:IVScannerWS")> _
    Public Class create
        Public strXml As String
    End Class

    ''' <summary>
    ''' Response message of the create operation: 'status;orderID;URL'.
    ''' </summary>
    <XmlType([Namespace]:="urn:IVScannerWS")> _
    Public Class createResponse
        Public [return] As String
    End Class

End Namespace
