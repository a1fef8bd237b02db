Imports Xunit

Public Class ScannerRedirectorTests

    <Fact>
    Public Sub UnknownSerialOrUnreachableLookupLeavesTheProvider()
        Dim provider As QuickOrderServiceURLProvider = StandIn.NewProvider()
        Dim redirector As New ScannerRedirector()

        redirector.ScannerSerial = "9999999"
        redirector.determineShopType(provider)
        provider.ScannerLookupURL = "http://localhost:1/scanners"
        redirector.ScannerSerial = "0912001"
        ' Nothing listens on port 1. determineShopType swallows the failure, so both lookups leave
        ' the defaults from StandIn.NewProvider.
        redirector.determineShopType(provider)

        Assert.Equal(QuickOrderServiceURLProvider.stShopType.massiveart, provider.ShopType)
        Assert.Equal("", provider.ScannerStatusText)
        Assert.Equal(StandIn.BASE_URL & "/massiveart", provider.URL)
    End Sub

End Class
