Imports System.Net

''' <summary>
''' Class ScannerRedirector asks the scanner lookup service which shop a scanner belongs to
''' and redirects the QuickOrderServiceURLProvider to that shop's quickorder web service.
''' </summary>
''' <remarks></remarks>
Public Class ScannerRedirector

    Private mstrScannerSerial As String = ""

    Public Property ScannerSerial() As String
        Get
            Return mstrScannerSerial
        End Get
        Set(ByVal Value As String)
            mstrScannerSerial = Value
        End Set
    End Property

    ''' <summary>
    ''' Looks the serial number up online. The service answers one line 'shop type;status;service URL',
    ''' which sets ShopType, ScannerStatusText and URL of the provider. An empty or unknown serial or
    ''' a failed connection leaves the provider as it is.
    ''' </summary>
    Public Sub determineShopType(ByVal provider As QuickOrderServiceURLProvider)
        Dim fields() As String

        If String.IsNullOrEmpty(mstrScannerSerial) Then Exit Sub
        Try
            Using wc As New WebClient()
                fields = wc.DownloadString(provider.ScannerLookupURL & "?serial=" & Uri.EscapeDataString(mstrScannerSerial)).Trim().Split(New Char() {";"c})
            End Using
            If fields.Length < 3 Then Exit Sub
            provider.ShopType = CType([Enum].Parse(GetType(QuickOrderServiceURLProvider.stShopType), fields(0)), QuickOrderServiceURLProvider.stShopType)
            provider.ScannerStatusText = fields(1)
            provider.URL = fields(2)
        Catch ex As Exception
            'no connection or unknown shop type: the provider stays as it is
        End Try
    End Sub

End Class
