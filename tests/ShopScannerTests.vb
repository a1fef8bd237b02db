Imports System.IO
Imports System.Net
Imports Xunit

Public Class ShopScannerTests

    ''' <summary>
    ''' This is a relative path, so it lands in the new working directory that StandIn.NewProvider
    ''' sets for each test.
    ''' </summary>
    Private Const SCANNER_FILE As String = "Ausgabe.txt"

    ''' <summary>
    ''' The plain start: read the scanner, look its shop up, check the connection, send the quick order.
    ''' </summary>
    <Theory>
    <InlineData("0807179", QuickOrderServiceURLProvider.stShopType.massiveart, "D")>
    <InlineData("0912001", QuickOrderServiceURLProvider.stShopType.hybris, "Q")>
    Public Sub PlainStartSendsTheScansToTheShopOfTheScanner(serial As String, shop As QuickOrderServiceURLProvider.stShopType, status As String)
        Dim provider As QuickOrderServiceURLProvider = StandIn.NewProvider()
        ' Barcode 4006381333931 is scanned twice and 5000112637922 once, so the order page must
        ' show quantities 2 and 1.
        File.WriteAllLines(SCANNER_FILE, New String() {"2026-12-15 10:00:01;4006381333931;" & serial, "2026-12-15 10:00:02;5000112637922;" & serial, "2026-12-15 10:00:03;4006381333931;" & serial})
        Dim scanner As New ShopScanner()
        scanner.ReadScannedData()
        Dim redirector As New ScannerRedirector()
        redirector.ScannerSerial = scanner.SerialNumber
        ' scanners.txt maps 0807179 to massiveart;D and 0912001 to hybris;Q. The lookup answers
        ' with BASE_URL plus "/" plus the shop type, which becomes provider.URL.
        redirector.determineShopType(provider)
        scanner.URLProvider = provider

        Assert.Equal(shop, provider.ShopType)
        Assert.Equal(status, provider.ScannerStatusText)
        Assert.Equal(StandIn.BASE_URL & "/" & shop.ToString(), provider.URL)
        Assert.True(scanner.ConnectionIsOK())
        Dim orderId As String = scanner.CreateQuickOrder(True)

        Assert.False(File.Exists(SCANNER_FILE))
        ' The test expects an archive file named ivQuickOrder_<order ID>_<14 digits>.xml, found
        ' through the QuickOrderID and FullFilename columns of the archive list.
        Assert.Matches("^ivQuickOrder_" & orderId & "_\d{14}\.xml$", Path.GetFileName(scanner.getArchiveFilelist().Select("QuickOrderID = '" & orderId & "'")(0)("FullFilename").ToString()))
        Dim page As String = New WebClient().DownloadString(scanner.QuickOrderURL)
        Assert.Contains("Scanner: " & serial, page)
        Assert.Contains("<td>4006381333931</td><td>2</td>", page)
        Assert.Contains("<td>5000112637922</td><td>1</td>", page)
    End Sub

    <Fact>
    Public Sub ReadingTotalsRepeatedScansAndSkipsBlankBarcodes()
        StandIn.NewProvider()
        ' The lines include a blank barcode, a line without a serial and a line with no separator.
        ' The test expects four rows read, and totals holding only A1 and B2, with no C3.
        File.WriteAllLines(SCANNER_FILE, New String() {"2026-12-15 10:00:01;B2;0807179", "2026-12-15 10:00:02;A1;0807179", "2026-12-15 10:00:03;   ;0807179", "2026-12-15 10:00:04;A1", "no fields", "2026-12-15 10:00:05;C3;0807179"})
        Dim scanner As New ShopScanner()

        Assert.Equal(4, scanner.ReadScannedData().Rows.Count)
        ' Opening with FileShare.None fails if reading left a handle open on the scanner file.
        File.Open(SCANNER_FILE, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
        Assert.Equal("0807179", scanner.SerialNumber)
        ' Reading a second time shows that ReadScannedData leaves the scanner file in place.
        Dim totals As DataTable = scanner.ConsolidateScanData(scanner.ReadScannedData())
        Assert.Equal(2, totals.Rows.Count)
        ' A1 comes first although B2 was scanned first, so the totals are expected in product
        ' order.
        Assert.Equal({"A1", "2"}, {totals.Rows(0)("Product").ToString(), totals.Rows(0)("Quantity").ToString()})
        Assert.Equal({"B2", "1"}, {totals.Rows(1)("Product").ToString(), totals.Rows(1)("Quantity").ToString()})
    End Sub

    <Fact>
    Public Sub ArchivedOrderIsResentWithItsProductsUnderTheArchivedSerial()
        Dim provider As QuickOrderServiceURLProvider = StandIn.NewProvider()
        File.WriteAllLines(SCANNER_FILE, New String() {"2026-12-15 10:00:01;4006381333931;0807179", "2026-12-15 10:00:02;4006381333931;0807179"})
        Dim first As New ShopScanner()
        first.URLProvider = provider
        Dim orderId As String = first.CreateQuickOrder(True)
        ' This new scan file carries a different serial and product, to check that resending the
        ' archive takes neither from it.
        File.WriteAllLines(SCANNER_FILE, New String() {"2026-12-15 11:00:01;5000112637922;0912001"})

        Dim resend As New ShopScanner()
        resend.URLProvider = provider
        Dim archived As DataTable = resend.readArchiveFile(resend.getArchiveFilelist().Select("QuickOrderID = '" & orderId & "'")(0)("FullFilename").ToString())
        ' The resent order is expected to carry the archived serial 0807179 and the archived
        ' quantity 2, and to get a new order ID.
        Dim newId As String = resend.CreateQuickOrderFromArchive(archived, resend.SerialNumber)

        Assert.NotEqual(orderId, newId)
        ' Resending from the archive must keep the waiting scans.
        Assert.True(File.Exists(SCANNER_FILE))
        Dim page As String = New WebClient().DownloadString(resend.QuickOrderURL)
        Assert.Contains("Scanner: 0807179", page)
        Assert.Contains("<td>4006381333931</td><td>2</td>", page)

        resend.CreateQuickOrder(False)
        page = New WebClient().DownloadString(resend.QuickOrderURL)
        Assert.Contains("<td>5000112637922</td><td>1</td>", page)
        ' The following order holds only the new scan, so none of the archived products may
        ' reappear.
        Assert.DoesNotContain("4006381333931", page)
    End Sub

    <Fact>
    Public Sub SentOrderDeletesTheScansEvenWhenTheArchiveCannotBeKept()
        Dim provider As QuickOrderServiceURLProvider = StandIn.NewProvider()
        Dim archive As String = Path.Combine(Windows.Forms.Application.StartupPath, "archive")
        If Directory.Exists(archive) Then Directory.Delete(archive, True)
        ' A plain file named archive blocks a folder of that name. The order must still be sent
        ' and the scans deleted, and the file is removed afterwards so later tests can archive.
        File.WriteAllText(archive, "")
        File.WriteAllLines(SCANNER_FILE, New String() {"2026-12-15 10:00:01;4006381333931;0807179"})
        Dim scanner As New ShopScanner()
        scanner.URLProvider = provider
        Try
            Assert.NotEmpty(scanner.CreateQuickOrder(True))
            Assert.False(File.Exists(SCANNER_FILE))
        Finally
            File.Delete(archive)
        End Try
    End Sub

    <Fact>
    Public Sub EmptyScannerRefusedOrderAndNoServiceAreReported()
        Dim provider As QuickOrderServiceURLProvider = StandIn.NewProvider()
        Dim scanner As New ShopScanner()
        scanner.URLProvider = provider
        ' The working directory is new, so no scanner file exists yet.
        Assert.Throws(Of ScannerEmptyException)(Function() scanner.ReadScannedData())

        File.WriteAllLines(SCANNER_FILE, New String() {"2026-12-15 10:00:01; ;0807179"})
        Assert.Throws(Of CreateOrderException)(Function() scanner.CreateQuickOrder(True))
        Assert.True(File.Exists(SCANNER_FILE))

        provider.URL = "http://localhost:1/massiveart"
        ' Nothing listens on port 1, so the connection check must throw rather than return False.
        Assert.Throws(Of UploadConnectionException)(Function() scanner.ConnectionIsOK())
    End Sub

End Class
