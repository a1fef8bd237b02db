Option Strict On
Option Explicit On

Imports System
Imports System.Data
Imports System.Net
Imports System.IO

Imports AlroRio.QuickOrderService
Imports AlroRio.HybrisOrderService

''' <summary>
''' Class ShopScanner contains methods to read the ShopScanner
''' and analyze the scanned data. It also provides a method to upload
''' the scanned orders via web service. It itself
''' uses an additional class for barcode conversion.
''' </summary>
''' <remarks></remarks>
Public Class ShopScanner

#Region "Membervariables"
    Private mstrSerialNumber As String = "" 'contains serial number read from scanner
    Private mdtRawData As DataTable = Nothing 'contains rawdata barcodes + timestamps
    Private mdtConsolidated As DataTable = Nothing 'contains consolidated barcodes (1 BC per row)
    Private mstrQuickOrderURL As String = "" 'contains returned URL after successfull quickorder service call
    Private mQuickOrderServiceURLProvider As QuickOrderServiceURLProvider 'contains URL to quickordr service as working environment
#End Region

#Region "Constants"
    Private Const SCANNER_RAW_FILE_NAME As String = "Ausgabe.txt" 'raw data from scanner
    Private Const ARCHIVE_DIRECTORY As String = "archive" 'directory for archiving xml-files to created orders
    Private Const ARCHIVE_FILE_PREFIX As String = "ivQuickOrder" 'prefix for xml archive filesnames
    Private Const ARCHIVE_FILENAME_DATEPATTERN As String = "yyyyMMddHHmmss" 'timestamp pattern in archive filename
    Private Const ARCHIVE_FILE_EXTENSION As String = "xml" 'file extension for archive file
    Private Const ARCHIVE_GENERATIONS_TO_KEEP As Integer = 60 'Number of archived generations to keep
#End Region

#Region "Public Properties and Methods"

    ''' <summary>
    ''' This method reads the ScannerRawfile 'Ausgabe.txt'
    ''' and stores the raw data to a datatable. In addition
    ''' the method tries to get the serial number from the scanner
    ''' file and stores this to the readonly 'SerialNumber' property. 
    ''' </summary>
    ''' <returns>Datatable with columns 'ScanDate' and 'Barcode'</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function ReadScannedData() As DataTable
        Dim sr As StreamReader
        Dim strAusgabe As String

        Dim blnIsEmpty As Boolean = True
        Try
            ' The path is relative, so it resolves against the current working directory of
            ' the process.
            blnIsEmpty = Not (File.Exists(SCANNER_RAW_FILE_NAME))
        Catch ex As Exception
            Throw New ScannerEmptyException("Scanner is empty.")
        End Try

        If blnIsEmpty Then Throw New ScannerEmptyException("Scanner is empty.")

        Try
            sr = New StreamReader(SCANNER_RAW_FILE_NAME)
        Catch ex As Exception
            Throw New ShopScannerException("No scanner connected. " & ex.Message)
        End Try

        mdtRawData = New DataTable("Barcodes")
        mstrSerialNumber = ""
        With mdtRawData.Columns
            .Add("ScanDate", GetType(DateTime))
            .Add("Barcode", GetType(String))
        End With
        Try
            While Not sr.EndOfStream
                strAusgabe = sr.ReadLine
                ' Each line is split on ';' as scan date, barcode and an optional serial
                ' number. The first line with fewer than two fields ends the read, because the
                ' exception is swallowed, and the rows read before it are kept. The reader is
                ' closed either way.
                mdtRawData.Rows.Add(New Object() {strAusgabe.Split(New Char() {";"c})(0), strAusgabe.Split(New Char() {";"c})(1)})
                ' The serial number is taken from the first line that has one; each read starts
                ' with an empty serial, so one from an earlier read or an archive load is dropped.
                If mstrSerialNumber.Length = 0 Then
                    Try
                        mstrSerialNumber = strAusgabe.Split(New Char() {";"c})(2)
                    Catch ex As Exception
                        'do nothing
                    End Try
                End If
            End While
        Catch ex As Exception
            'ignore
        Finally
            sr.Close()
        End Try
        mdtRawData.AcceptChanges()
        Return mdtRawData
    End Function

    ''' <summary>
    ''' After reading the rawfile data this property contains
    ''' the serial number that was read from scanner file.
    ''' </summary>
    ''' <value>Scanner serial number like '0807179'</value>
    ''' <returns>Serial number of the ShopScanner</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SerialNumber() As String
        Get
            Return mstrSerialNumber
        End Get
    End Property

    ''' <summary>
    ''' This property sets the enviroment for the connection to the quickorder service.
    ''' This property needs to be set for working online and sending quickorder.
    ''' This property provides three possible environments:
    ''' live, integration and test.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property URLProvider() As QuickOrderServiceURLProvider
        Get
            Return mQuickOrderServiceURLProvider
        End Get
        Set(ByVal Value As QuickOrderServiceURLProvider)
            ' Setting Nothing installs a default provider, so later calls never see a null
            ' provider once the setter has run.
            If Value Is Nothing Then
                mQuickOrderServiceURLProvider = New QuickOrderServiceURLProvider()
            Else
                mQuickOrderServiceURLProvider = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This property can be used to connect to Quickorder service.
    ''' If blnStatus is true, connection can be established to
    ''' the quickorder service.
    ''' </summary>
    ''' <param name="strStatuscode"></param>
    ''' <returns>boolean: true = connected; false = not connected</returns>
    ''' <remarks></remarks>
    Public Function ConnectionIsOK(Optional ByRef strStatuscode As String = "") As Boolean
        Dim req As HttpWebRequest
        Dim resp As HttpWebResponse
        Dim statusCode As HttpStatusCode = HttpStatusCode.NotFound

        Try
            req = DirectCast(WebRequest.Create(mQuickOrderServiceURLProvider.WsdlURL), HttpWebRequest)
            ' Timeout is in milliseconds: 30 seconds.
            req.Timeout = 30000
            resp = DirectCast(req.GetResponse(), HttpWebResponse)
            statusCode = resp.StatusCode
            resp.Close()
        Catch ex As Exception
            ' Any failure to reach the WSDL throws instead of returning False. False is only
            ' returned for a non-OK HTTP status.
            Throw New UploadConnectionException("WebService connection check failed. Detailed message: " & ex.Message)
        End Try
        strStatuscode = statusCode.ToString()
        ' strStatuscode receives the enum name, e.g. "OK" or "NotFound".
        Return (statusCode = HttpStatusCode.OK)
    End Function

    ''' <summary>
    ''' Resends archived order data under the given serial number. The table must already be
    ''' consolidated as Product and Quantity rows.
    ''' </summary>
    Public Function CreateQuickOrderFromArchive(ByVal dtOrderData As DataTable, _
                                                ByVal serialNumber As String) As String
        mstrSerialNumber = serialNumber
        mdtConsolidated = dtOrderData
        If mdtConsolidated Is Nothing Then Throw New CreateOrderException("No archive data loaded.")
        ' clearScannerRawData is False so resending from the archive leaves the current
        ' scanner file in place.
        Return CreateQuickOrder(False, True)
    End Function


    ''' <summary>
    ''' By default the scanner file is deleted after a successful send.
    ''' </summary>
    Public Function CreateQuickOrder(Optional ByVal clearScannerRawData As Boolean = True) As String
        Return CreateQuickOrder(clearScannerRawData, False)
    End Function

    'we need a private overloaded version of createQuickoder
    'the fromArchive boolean helps to prevent reading from scanner rawfile. Since the archive datafile does not have serial number tag ivShopScanner sets serial number to '""'
    'when the SerialNumber property is '""' it is done by this method and not by user (when clearScannerRawData = False). 
    Private Function CreateQuickOrder(ByVal clearScannerRawData As Boolean, ByVal fromArchive As Boolean) As String
        Dim xmlStream As String
        Dim strResponse As String = ""
        Dim strOrderID As String = ""
        Dim strStatus As String = ""

        mstrQuickOrderURL = ""

        ' Raw and consolidated tables are cached in member variables and rebuilt only when
        ' empty. Archive orders must never fall back to the scanner file. Once the order XML is
        ' built they are emptied, so the next order reads the scanner file again.
        If mdtRawData Is Nothing And Not fromArchive Then ReadScannedData()
        If mdtConsolidated Is Nothing Then ConsolidateScanData(mdtRawData)

        xmlStream = createXMLStream(mdtConsolidated)
        mdtRawData = Nothing
        mdtConsolidated = Nothing

        Try
            If mQuickOrderServiceURLProvider.ShopType = QuickOrderServiceURLProvider.stShopType.massiveart Then
                strResponse = processMassiveArtQuickOrderService(xmlStream)

            ElseIf mQuickOrderServiceURLProvider.ShopType = QuickOrderServiceURLProvider.stShopType.hybris Then
                strResponse = processHybrisOrderService(xmlStream)
            End If

            ' The service answers "status;orderID;URL". The order ID and URL are optional,
            ' which is why the field count is checked before each is read.
            strStatus = strResponse.Split(New Char() {";"c})(0)
            If strResponse.Split(New Char() {";"c}).Length > 1 Then strOrderID = strResponse.Split(New Char() {";"c})(1)
            If strResponse.Split(New Char() {";"c}).Length > 2 Then mstrQuickOrderURL = strResponse.Split(New Char() {";"c})(2)

        Catch ex As Exception
            Throw New CreateOrderException("QuickOrder Status: " & strStatus & ", Message: " & ex.Message)
        End Try


        ' Only a SUCCESS status with a non-empty order ID counts as sent. An unknown shop type
        ' leaves the response empty, so it fails here.
        If strOrderID.Length > 0 And strStatus = "SUCCESS" Then
            ' Archiving, cleanup and deleting the scanner file happen only after success. The
            ' raw file is deleted last, so a failed send keeps the scans for a retry.
            writeArchiveFile(strOrderID, xmlStream)
            Try
                cleanUpArchive()
            Catch ex As Exception
                'just ignore errors while cleaning up the archive, the order is sent
            End Try
            If clearScannerRawData Then Me.clearScannerRawData()
        Else
            Throw New CreateOrderException("QuickOrder Status: " & strStatus & ", OrderID: " & strOrderID)
        End If
        Return strOrderID
    End Function

    Private Function processMassiveArtQuickOrderService(ByVal requestXML As String) As String
        Dim ws As Service_QuickorderServiceService

        ws = New Service_QuickorderServiceService()
        ws.Url = mQuickOrderServiceURLProvider.URL
        Return ws.create(requestXML)
    End Function

    Private Function processHybrisOrderService(ByVal requestXML As String) As String
        Dim strResponse As String = ""

        Dim ws As DefaultIVScannerWSService

        Dim req As New HybrisOrderService.create
        Dim resp As HybrisOrderService.createResponse = Nothing

        ws = New DefaultIVScannerWSService()
        ws.Url = mQuickOrderServiceURLProvider.URL

        req.strXml = requestXML

        ' Errors from the Hybris call are passed on. The caller raises CreateOrderException
        ' with their message.
        resp = ws.create(req)

        If Not resp Is Nothing Then
            strResponse = resp.[return]
        End If

        Return strResponse

    End Function



    ''' <summary>
    ''' returns the quickorder URL given by the quickorder tool. This property is used
    ''' by the frmConSign form.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property QuickOrderURL() As String
        Get
            Return mstrQuickOrderURL
        End Get
    End Property

    ''' <summary>
    ''' Deletes the raw file relative to the working directory. A missing file is not an error
    ''' for File.Delete.
    ''' </summary>
    Public Sub clearScannerRawData()
        File.Delete(SCANNER_RAW_FILE_NAME)
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' This method writes a copy of the created xml file to the archive
    ''' direcory with an timestamped filename.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub writeArchiveFile(ByVal orderID As String, ByVal xmlStream As String)
        ' The file name is ivQuickOrder_<orderID>_<timestamp>.xml. getArchiveFilelist splits
        ' it on '_', so the order ID must not contain '_'.
        Dim strArchiveFile As String = ARCHIVE_FILE_PREFIX & "_" & orderID & "_" & Now.ToString(ARCHIVE_FILENAME_DATEPATTERN) & "." & ARCHIVE_FILE_EXTENSION
        Dim writer As StreamWriter

        Try
            createArchiveDirectory()
            writer = New StreamWriter(Application.StartupPath & "\" & ARCHIVE_DIRECTORY & "\" & strArchiveFile)
            With writer
                .Write(xmlStream)
                .Flush()
                .Close()
            End With
        Catch ex As ArchiveException
            'just ignore error during archiving
        Catch ex As Exception
            'just ignore errors while writing into archive
        End Try
    End Sub

    Private Sub createArchiveDirectory()
        Dim dirArchive As New DirectoryInfo(Application.StartupPath & "\" & ARCHIVE_DIRECTORY)

        Try
            If Not dirArchive.Exists Then dirArchive.Create()
        Catch ex As Exception
            Throw New ArchiveException("Creation of archive directory '" & dirArchive.FullName & "' failed. Detailed message: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' This method removes old archive files - it will keep up to 60 minute-generations. Since the timerinterval for the ShopScanner timer
    ''' is once a minute this means that up to 60 quickorder xml-files will be archived. If more than 60 files are existing they will
    ''' be removed starting with the oldest ones.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub cleanUpArchive()
        Dim dirArchive As New DirectoryInfo(Application.StartupPath & "\" & ARCHIVE_DIRECTORY)
        Dim arrFiles() As FileInfo
        Dim i As Integer

        ' Files are sorted oldest first by creation time, so the first entries are the ones
        ' removed.
        arrFiles = dirArchive.GetFiles(ARCHIVE_FILE_PREFIX & "*." & ARCHIVE_FILE_EXTENSION, SearchOption.TopDirectoryOnly)
        Array.Sort(arrFiles, AddressOf FileInfoComparison)
        Try
            If arrFiles.Length > ARCHIVE_GENERATIONS_TO_KEEP Then
                ' Deletes everything beyond the newest 60. For example, with 65 files, indices
                ' 0 to 4 are deleted.
                For i = 0 To arrFiles.Length - ARCHIVE_GENERATIONS_TO_KEEP - 1
                    arrFiles(i).Delete()
                Next
            End If
        Catch ex As Exception
            Throw New ArchiveException(ex.Message)
        End Try
    End Sub

    Public Function getArchiveFilelist() As DataTable
        Dim dirArchive As New DirectoryInfo(Application.StartupPath & "\" & ARCHIVE_DIRECTORY)
        Dim arrFiles() As FileInfo
        Dim dtResult As New DataTable
        Dim dtCreated As DateTime
        Dim i As Integer
        Dim dtFormats() As String = {ARCHIVE_FILENAME_DATEPATTERN}

        With dtResult.Columns
            .Add("QuickOrderID", GetType(String))
            .Add("DateCreated", GetType(DateTime))
            .Add("FullFilename", GetType(String))
        End With

        Try
            arrFiles = dirArchive.GetFiles(ARCHIVE_FILE_PREFIX & "*." & ARCHIVE_FILE_EXTENSION, SearchOption.TopDirectoryOnly)
            Array.Sort(arrFiles, AddressOf FileInfoComparison)
        Catch ex As DirectoryNotFoundException
            Throw New NoArchivefoundException(ex.Message)
        Catch ex As Exception
            Throw New ArchiveException(ex.Message)
        End Try

        Try
            For i = 0 To arrFiles.Length - 1
                ' The timestamp is the third '_' field without the extension and must match
                ' yyyyMMddHHmmss exactly. One malformed name aborts the whole list with
                ' ArchiveException.
                dtCreated = DateTime.ParseExact(arrFiles(i).Name.Split(New Char() {"_"c})(2).Split(New Char() {"."c})(0), _
                            dtFormats, System.Globalization.CultureInfo.CurrentCulture, System.Globalization.DateTimeStyles.None)
                ' The second '_' field is shown as the QuickOrder ID.
                dtResult.Rows.Add(arrFiles(i).Name.Split(New Char() {"_"c})(1), dtCreated, arrFiles(i).FullName)
            Next
        Catch ex As Exception
            Throw New ArchiveException(ex.Message)
        End Try

        dtResult.AcceptChanges()

        Return dtResult

    End Function

    Public Function readArchiveFile(ByVal filename As String) As DataTable
        Dim xmlDoc As New System.Xml.XmlDocument
        Dim dtResult As New DataTable("OrderData")
        Dim xmlContent As System.Xml.XmlNodeList
        Dim Node As System.Xml.XmlNode

        With dtResult.Columns
            .Add("Product", GetType(String))
            .Add("Quantity", GetType(Integer))
        End With

        Try
            ' With no resolver, external entities and DTDs referenced in the file are not
            ' fetched while loading.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(filename)
            ' The serial number comes from the ForeignID attribute of the root element and
            ' replaces the current one.
            mstrSerialNumber = xmlDoc.SelectNodes("/Products").Item(0).Attributes.GetNamedItem("ForeignID").Value
            xmlContent = xmlDoc.SelectNodes("/Products/Product")
            For Each Node In xmlContent
                dtResult.Rows.Add(Node.Attributes.GetNamedItem("ID").Value, _
                                  CInt(Node.Attributes.GetNamedItem("Quantity").Value))
            Next
            dtResult.AcceptChanges()
        Catch ex As Exception
            Throw New ArchiveException(ex.Message)
        End Try

        Return dtResult
    End Function

    ''' <summary>
    ''' Orders FileInfo by creation time, oldest first. This is used for both cleanup and the
    ''' archive list.
    ''' </summary>
    Private Shared Function FileInfoComparison(ByVal fi1 As FileInfo, ByVal fi2 As FileInfo) As Integer
        Return DateTime.Compare(fi1.CreationTime, fi2.CreationTime)
    End Function

    ''' <summary>
    ''' Totals the scans into one row per product, as Product and Quantity. Rows are sorted by
    ''' barcode so repeated scans sit next to each other. A product is counted up while it
    ''' repeats and written out when a different one follows. For example, barcodes A, A, B give
    ''' (product of A, 2) and (product of B, 1).
    ''' </summary>
    Public Function ConsolidateScanData(ByVal rawData As DataTable) As DataTable
        Dim rows() As DataRow
        Dim row As DataRow
        Dim strNewProduct As String
        Dim strOldProduct As String
        Dim intCount As Integer


        mdtConsolidated = New DataTable("OrderData")
        With mdtConsolidated.Columns
            .Add("Product", GetType(String))
            .Add("Quantity", GetType(Integer))
        End With
        strNewProduct = ""
        strOldProduct = ""
        intCount = 1

        If rawData.Rows.Count > 0 Then
            rows = rawData.Select("", "Barcode ASC")
            For Each row In rows
                strNewProduct = getProductFromBarcode(row("Barcode").ToString)
                ' Barcodes that convert to an empty product are skipped and do not break the
                ' current run.
                If Not strNewProduct = "" Then
                    If strOldProduct = strNewProduct Then
                        intCount = intCount + 1
                    Else
                        If Not strOldProduct = "" Then
                            mdtConsolidated.Rows.Add(New Object() {strOldProduct, intCount})
                            intCount = 1
                        End If
                    End If
                    strOldProduct = strNewProduct
                End If
            Next
            ' The last run is never flushed inside the loop, so it is written here. With no
            ' raw rows, or only empty products, the table stays empty.
            With mdtConsolidated
                If Not strOldProduct = "" Then .Rows.Add(New Object() {strOldProduct, intCount})
                .AcceptChanges()
            End With
        End If
        Return mdtConsolidated
    End Function

    Private Function createXMLStream(ByVal data As DataTable, Optional ByVal serialnr As String = "") As String
        Dim strXML As String
        Dim row As DataRow
        Dim strSerialnumber As String
        Dim chApostroph As String

        ' An empty serialnr means the SerialNumber property is used, which may itself be
        ' empty.
        If serialnr.Length = 0 Then
            strSerialnumber = Me.SerialNumber
        Else
            strSerialnumber = serialnr
        End If

        ' Hybris gets attribute values in single quotes, the other shop in double quotes.
        ' Product IDs, quantities and the serial number are inserted as they are.
        If Me.URLProvider.ShopType = QuickOrderServiceURLProvider.stShopType.hybris Then
            chApostroph = "'"
        Else
            chApostroph = """"
        End If


        strXML = "<Products ForeignID=" & chApostroph & strSerialnumber & chApostroph & ">"
        For Each row In data.Rows
            strXML = strXML & "<Product ID=" & chApostroph & row("Product").ToString & chApostroph & " Quantity=" & chApostroph & row("Quantity").ToString & chApostroph & "/>"
        Next
        strXML = strXML & "</Products>"
        Return strXML
    End Function

    Private Function getProductFromBarcode(ByVal barcode As String) As String
        ' A new converter is created for every barcode.
        Dim bConverter As New BarcodeConverter
        Return bConverter.ConvertToMaterialNr(barcode)
    End Function

#End Region

End Class

Public Class ScannerEmptyException
    Inherits System.Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class ShopScannerException
    Inherits System.Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class CreateOrderException
    Inherits System.Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class UploadConnectionException
    Inherits System.Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class ArchiveException
    Inherits System.Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class NoArchivefoundException
    Inherits System.Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
