Imports System.Configuration

''' <summary>
''' Class QuickOrderServiceURLProvider names the connection environment (live, integration or test):
''' the URL of the quickorder web service, the shop type behind it, the scanner lookup service and
''' the auto-update location. The addresses are taken from the appSettings of the program's config file.
''' </summary>
''' <remarks></remarks>
Public Class QuickOrderServiceURLProvider

    Public Enum stShopType
        massiveart
        hybris
    End Enum

#Region "Membervariables"
    Private mstrURL As String = ConfigurationManager.AppSettings("QuickOrderServiceURL") 'quickorder web service endpoint
    Private mstrScannerLookupURL As String = ConfigurationManager.AppSettings("ScannerLookupURL") 'service that tells the shop of a scanner
    Private mstrUpdateURL As String = ConfigurationManager.AppSettings("UpdateURL") 'web folder offering the program file
    Private mShopType As stShopType = stShopType.massiveart
    Private mstrScannerStatusText As String = ""
#End Region

    Public Property URL() As String
        Get
            Return mstrURL
        End Get
        Set(ByVal Value As String)
            mstrURL = Value
        End Set
    End Property

    ''' <summary>
    ''' The WSDL address of the quickorder web service.
    ''' </summary>
    Public ReadOnly Property WsdlURL() As String
        Get
            Return mstrURL & "?wsdl"
        End Get
    End Property

    Public Property ShopType() As stShopType
        Get
            Return mShopType
        End Get
        Set(ByVal Value As stShopType)
            mShopType = Value
        End Set
    End Property

    ''' <summary>
    ''' Status of the scanner as the scanner lookup service tells it, e.g. D, Q or P.
    ''' </summary>
    Public Property ScannerStatusText() As String
        Get
            Return mstrScannerStatusText
        End Get
        Set(ByVal Value As String)
            mstrScannerStatusText = Value
        End Set
    End Property

    Public Property ScannerLookupURL() As String
        Get
            Return mstrScannerLookupURL
        End Get
        Set(ByVal Value As String)
            mstrScannerLookupURL = Value
        End Set
    End Property

    Public Property UpdateURL() As String
        Get
            Return mstrUpdateURL
        End Get
        Set(ByVal Value As String)
            mstrUpdateURL = Value
        End Set
    End Property

End Class
