' Stand-in for the shop's servers, which are not part of AlroRio. One small HTTP server on localhost
' replaces:
'  - the scanner lookup service: GET /scanners?serial=... answers 'shop type;status;service URL'
'    from the table file scanners.txt ('serial;shop type;status'), or UNKNOWN;
'  - the quickorder SOAP web services of both shop types, /massiveart and /hybris: GET answers the
'    WSDL, POST of 'create' takes the order XML and answers 'SUCCESS;orderID;URL' or 'ERROR';
'    GET /orders/<orderID> shows a taken order;
'  - the web folder of the auto-update: GET /update/<file> serves the files of the folder 'update'.
' Start it in the folder that holds scanners.txt: AlroRioStub.exe [port], 8765 by default as in
' the settings of src/App.config.
Imports System.IO
Imports System.Net
Imports System.Security
Imports System.Threading
Imports System.Xml

''' <summary>
''' Listens on one localhost port and answers every request on a single background worker thread, so
''' only that thread touches the order table and the order counter, and they need no lock. Start
''' must run before any request is served. Stop closes the listener, which makes GetContext fail and
''' ends the loop. Each request is dispatched by its first path segment. Any exception while
''' answering becomes a 500 reply that carries the exception's message. Order numbers count up from
''' 1001.
''' </summary>
Public Class StubServer

    Private Const DEFAULT_PORT As Integer = 8765
    Private ReadOnly mListener As New HttpListener()
    Private ReadOnly mstrScannerTable As String
    Private ReadOnly mstrUpdateFolder As String
    Private ReadOnly mOrders As New Dictionary(Of String, String) 'order ID -> page of the order, served by one thread
    Private mintLastOrderID As Integer = 1000

    Public Shared Sub Main(ByVal args() As String)
        Dim port As Integer = DEFAULT_PORT
        If args.Length > 0 Then port = CInt(args(0))
        Call New StubServer(port, "scanners.txt", "update").Start()
        Console.WriteLine("AlroRio stand-in listening on http://localhost:" & port & "/")
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Sub New(ByVal port As Integer, ByVal scannerTable As String, ByVal updateFolder As String)
        mListener.Prefixes.Add("http://localhost:" & port & "/")
        mstrScannerTable = Path.GetFullPath(scannerTable)
        mstrUpdateFolder = Path.GetFullPath(updateFolder)
    End Sub

    Public Sub Start()
        mListener.Start()
        Dim worker As New Thread(AddressOf serve)
        worker.IsBackground = True
        worker.Start()
    End Sub

    Public Sub [Stop]()
        mListener.Close()
    End Sub

    Private Sub serve()
        Dim ctx As HttpListenerContext
        While True
            Try
                ctx = mListener.GetContext()
            Catch ex As Exception
                Exit Sub 'stopped
            End Try
            Try
                answer(ctx)
            Catch ex As Exception
                reply(ctx, 500, ex.Message, "text/plain")
            End Try
        End While
    End Sub

    Private Sub answer(ByVal ctx As HttpListenerContext)
        Dim parts() As String = ctx.Request.Url.AbsolutePath.Trim("/"c).Split("/"c)
        Dim strBaseURL As String = ctx.Request.Url.GetLeftPart(UriPartial.Authority)
        Dim strFile As String

        Select Case parts(0)
            Case "scanners"
                reply(ctx, 200, lookUp(ctx.Request.QueryString("serial"), strBaseURL), "text/plain")
            Case "massiveart", "hybris"
                If ctx.Request.HttpMethod = "POST" Then
                    reply(ctx, 200, takeOrder(ctx.Request.InputStream, strBaseURL), "text/xml")
                Else
                    reply(ctx, 200, wsdl(parts(0), strBaseURL & "/" & parts(0)), "text/xml")
                End If
            Case "orders"
                If parts.Length = 2 AndAlso mOrders.ContainsKey(parts(1)) Then
                    reply(ctx, 200, mOrders(parts(1)), "text/html")
                Else
                    reply(ctx, 404, "no such order", "text/plain")
                End If
            Case "update"
                strFile = Path.Combine(mstrUpdateFolder, Path.GetFileName(ctx.Request.Url.AbsolutePath))
                If parts.Length = 2 AndAlso File.Exists(strFile) Then
                    reply(ctx, 200, File.ReadAllBytes(strFile), "application/octet-stream")
                Else
                    reply(ctx, 404, "not offered", "text/plain")
                End If
            Case Else
                reply(ctx, 404, "not found", "text/plain")
        End Select
    End Sub

    Private Function lookUp(ByVal serial As String, ByVal baseURL As String) As String
        Dim fields() As String
        For Each line As String In File.ReadAllLines(mstrScannerTable)
            fields = line.Split(";"c)
            If fields.Length >= 3 AndAlso fields(0).Trim() = serial Then
                Return fields(1).Trim() & ";" & fields(2).Trim() & ";" & baseURL & "/" & fields(1).Trim()
            End If
        Next
        Return "UNKNOWN"
    End Function

    ''' <summary>
    ''' Takes the order XML out of the SOAP call. An order is taken when it holds at least one
    ''' product with an ID and a positive quantity; its answer is wrapped as the call's response.
    ''' </summary>
    Private Function takeOrder(ByVal soapRequest As Stream, ByVal baseURL As String) As String
        Dim soap As New XmlDocument()
        Dim order As New XmlDocument()
        Dim request As XmlElement
        Dim strAnswer As String = "ERROR"
        Dim strRows As String = ""
        Dim intQuantity As Integer
        Dim intProducts As Integer = 0

        soap.Load(soapRequest)
        request = CType(soap.SelectSingleNode("/*[local-name()='Envelope']/*[local-name()='Body']/*"), XmlElement)
        Try
            order.LoadXml(request.FirstChild.InnerText)
            For Each product As XmlElement In order.SelectNodes("/Products/Product")
                If product.GetAttribute("ID").Length > 0 AndAlso Integer.TryParse(product.GetAttribute("Quantity"), intQuantity) AndAlso intQuantity > 0 Then intProducts += 1
                strRows &= "<tr><td>" & SecurityElement.Escape(product.GetAttribute("ID")) & "</td><td>" & SecurityElement.Escape(product.GetAttribute("Quantity")) & "</td></tr>"
            Next
        Catch ex As XmlException
            intProducts = 0
        End Try
        If intProducts > 0 Then
            mintLastOrderID += 1
            mOrders(mintLastOrderID.ToString()) = "<html><body><h1>Quick order " & mintLastOrderID & "</h1><p>Scanner: " & _
                SecurityElement.Escape(order.DocumentElement.GetAttribute("ForeignID")) & "</p><table border=""1""><tr><th>Product</th><th>Quantity</th></tr>" & _
                strRows & "</table></body></html>"
            strAnswer = "SUCCESS;" & mintLastOrderID & ";" & baseURL & "/orders/" & mintLastOrderID
        End If
        Return "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" & _
            "<" & request.LocalName & "Response xmlns=""" & request.NamespaceURI & """><return>" & SecurityElement.Escape(strAnswer) & "</return>" & _
            "</" & request.LocalName & "Response></soap:Body></soap:Envelope>"
    End Function

    Private Function wsdl(ByVal shop As String, ByVal location As String) As String
        Dim strService As String = "Service_QuickorderServiceService"
        Dim strNamespace As String = "urn:QuickorderService"
        Dim strParameter As String = "requestXML"

        If shop = "hybris" Then
            strService = "DefaultIVScannerWSService"
            strNamespace = "urn:IVScannerWS"
            strParameter = "strXml"
        End If
        Return "<?xml version=""1.0"" encoding=""utf-8""?>" & _
            "<definitions xmlns=""http://schemas.xmlsoap.org/wsdl/"" xmlns:soap=""http://schemas.xmlsoap.org/wsdl/soap/"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:tns=""" & strNamespace & """ targetNamespace=""" & strNamespace & """>" & _
            "<types><xs:schema targetNamespace=""" & strNamespace & """ elementFormDefault=""qualified"">" & _
            "<xs:element name=""create""><xs:complexType><xs:sequence><xs:element name=""" & strParameter & """ type=""xs:string""/></xs:sequence></xs:complexType></xs:element>" & _
            "<xs:element name=""createResponse""><xs:complexType><xs:sequence><xs:element name=""return"" type=""xs:string""/></xs:sequence></xs:complexType></xs:element>" & _
            "</xs:schema></types>" & _
            "<message name=""createRequest""><part name=""parameters"" element=""tns:create""/></message>" & _
            "<message name=""createResponse""><part name=""parameters"" element=""tns:createResponse""/></message>" & _
            "<portType name=""" & strService & "PortType""><operation name=""create""><input message=""tns:createRequest""/><output message=""tns:createResponse""/></operation></portType>" & _
            "<binding name=""" & strService & "SoapBinding"" type=""tns:" & strService & "PortType""><soap:binding transport=""http://schemas.xmlsoap.org/soap/http"" style=""document""/>" & _
            "<operation name=""create""><soap:operation soapAction=""""/><input><soap:body use=""literal""/></input><output><soap:body use=""literal""/></output></operation></binding>" & _
            "<service name=""" & strService & """><port name=""" & strService & "Port"" binding=""tns:" & strService & "SoapBinding""><soap:address location=""" & location & """/></port></service>" & _
            "</definitions>"
    End Function

    Private Sub reply(ByVal ctx As HttpListenerContext, ByVal status As Integer, ByVal body As String, ByVal contentType As String)
        reply(ctx, status, Text.Encoding.UTF8.GetBytes(body), contentType & "; charset=utf-8")
    End Sub

    Private Sub reply(ByVal ctx As HttpListenerContext, ByVal status As Integer, ByVal body() As Byte, ByVal contentType As String)
        Try
            ctx.Response.StatusCode = status
            ctx.Response.ContentType = contentType
            ctx.Response.ContentLength64 = body.Length
            ctx.Response.OutputStream.Write(body, 0, body.Length)
            ctx.Response.Close()
        Catch ex As Exception
            'the client is gone
        End Try
    End Sub

End Class
