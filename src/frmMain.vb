''' <summary>
''' main form for melleNia
''' use:
'''       car /admin: meaning run manualy on PC
''' </summary>
Public Class frmMain

#Region "members"
    ''' <summary>
    ''' Set by parseCommandLine from "/admin"; the constructor uses it to choose between showing the
    ''' window and the silent order-and-exit run.
    ''' </summary>
    Dim mbAdminOptionSet As Boolean = False
    ''' <summary>
    ''' Set from "/noupdate"; it is only checked in the silent branch, where it skips the
    ''' self-update before the order is created.
    ''' </summary>
    Dim mbNoUpdateOptionSet As Boolean = False
    ''' <summary>
    ''' Shared scanner used by every handler; initShopScanner creates it only when missing, while
    ''' readScannerData always replaces it with a fresh instance.
    ''' </summary>
    Dim mssc As ShopScanner
    ''' <summary>
    ''' Shared URL provider; processShopRedirection writes the shop type and status into it, and the
    ''' scanner and self-updater both read their URLs from it.
    ''' </summary>
    Dim mqosup As QuickOrderServiceURLProvider
    Const CMD_PAR_NOUPDATE As String = "/noupdate"
    Const CMD_PAR_ADMIN As String = "/admin"

#End Region

    ''' <summary>
    ''' The order matters here: flags are parsed first because they pick the branch, and the
    ''' provider exists before any message quotes its URL. Scanned data is read so SerialNumber is
    ''' known before redirection, and redirection runs before the provider is handed to the scanner.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        parseCommandLine()
        mqosup = New QuickOrderServiceURLProvider()
        initShopScanner()
        Try
            ' Reading fills the scanner's SerialNumber, which processShopRedirection needs; an
            ' empty scanner only informs the user and the run continues.
            mssc.ReadScannedData()
        Catch ex As ScannerEmptyException
            MsgBox("Scanner is empty. Please scan a product first in order to determine scanner id and shop-target.In addition you'll need internet access to verify your scannerID online" & vbNewLine & "To verify the connection you can try to access" & vbNewLine & mqosup.URL & vbNewLine & "using your default browser." & vbNewLine & "(While in admin mode you can read data from archive to get the scannerID)", MsgBoxStyle.Information, Me.ProductName)
        Catch ex As Exception

        End Try
        ' This runs even when reading failed, so redirection then works with whatever serial the
        ' scanner holds.
        processShopRedirection()
        mssc.URLProvider = mqosup
        With lblScannerStatus
            .Text = mqosup.ScannerStatusText
            ' The status label is shown only when the provider reports some text.
            .Visible = .Text.Length > 0
        End With
        If mbAdminOptionSet Then
            ' Admin mode removes any backup left by a previous self-update and then shows the form
            ' normally.
            With New AutoSelfUpdate()
                .cleanUpBackup()
            End With
            Me.ShowInTaskbar = True
            Me.WindowState = FormWindowState.Normal
        Else
            ' In silent mode the form stays minimised and off the taskbar, because the process
            ' ends before the constructor returns.
            Me.ShowInTaskbar = False
            Me.WindowState = FormWindowState.Minimized
            ' Every self-update error is swallowed so that a failed update never blocks creating
            ' the quick order.
            If Not mbNoUpdateOptionSet Then
                Dim asu As AutoSelfUpdate = New AutoSelfUpdate()
                Try
                    Me.Cursor = Cursors.WaitCursor
                    With asu
                        .URLProvider = mqosup
                        .runSelfUpdate()
                    End With
                Catch ex As UpdateConnectionException

                Catch ex As UpdateException

                Catch ex As Exception

                End Try
                Me.Cursor = Cursors.Default
            End If
            Try
                Me.Cursor = Cursors.WaitCursor
                With mssc
                    ' The connection is checked first; without it the user is told which URL to
                    ' try, and the application ends at once.
                    If .ConnectionIsOK("") Then
                        ' Silent mode passes True here, while the admin button passes False.
                        mssc.CreateQuickOrder(True)
                        ' The new order's URL is opened in the default browser.
                        Process.Start(mssc.QuickOrderURL)
                        Me.Cursor = Cursors.Default
                    Else
                        Me.Cursor = Cursors.Default
                        MsgBox("No connection to QuickOrder service available at the moment. Please make sure your internet connection is working properly. To verify the connection you can try to access" & vbNewLine & mqosup.URL & vbNewLine & "using your default browser.", MsgBoxStyle.Information, Me.ProductName)
                        End
                    End If
                End With
            Catch ex As UploadConnectionException
                Me.Cursor = Cursors.Default
                MsgBox("Failed to connect to QuickOrder service. Please make sure your internet connection is working properly. To verify you can try to access" & vbNewLine & mqosup.URL & vbNewLine & "using your default browser." & vbNewLine & "Detailed message: " & ex.Message, MsgBoxStyle.OkOnly, Me.ProductName)
            Catch ex As CreateOrderException
                Me.Cursor = Cursors.Default
                MsgBox("Failed to create QuickOrder.Detailed message: " & ex.Message, MsgBoxStyle.OkOnly, Me.ProductName)
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                MsgBox("Failed to create QuickOrder.Detailed message: " & ex.Message, MsgBoxStyle.OkOnly, Me.ProductName)
            End Try
            ' Every path through the Try above reaches the End that follows, so a silent run
            ' always terminates here and frmMain_Load is never reached.
            Me.Cursor = Cursors.Default
            End
        End If
    End Sub

#Region "eventhandler"

    ''' <summary>
    ''' Works in two steps on one AutoSelfUpdate instance: it fetches the remote version, then, only
    ''' after the user confirms, runs the update with the provider already set.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Dim asu As AutoSelfUpdate = New AutoSelfUpdate()
        Dim remote As String = ""
        Try
            Me.Cursor = Cursors.WaitCursor
            With asu
                .URLProvider = mqosup
                remote = .getRemoteVersion
            End With
            Me.Cursor = Cursors.Default
        Catch ex As UpdateConnectionException
            Me.Cursor = Cursors.Default
            MsgBox("Connection to Auto-Update location failed. Detailed message: " & ex.Message, MsgBoxStyle.OkOnly, Me.ProductName)
            Exit Sub
        Catch ex As UpdateException
            Me.Cursor = Cursors.Default
            MsgBox("Auto-Update failed. Detailed message: " & ex.Message, MsgBoxStyle.OkOnly, Me.ProductName)
            Exit Sub
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox("Auto-Update cannot read remote version. Detailed message: " & ex.Message, MsgBoxStyle.OkOnly, Me.ProductName)
            Exit Sub
        End Try
        ' No versions are compared; both are shown and the user decides whether to update.
        If MsgBox("Your current version is : " & Application.ProductVersion & vbNewLine & "Do you want to update to: " & remote & "?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Me.ProductName & " Auto-Update") = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            Try
                asu.runSelfUpdate()
            Catch ex As Exception
                MsgBox("Auto-Update failed. Detailed message: " & ex.Message, MsgBoxStyle.OkOnly, Me.ProductName)
            End Try
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Only reached in admin mode; the title gains the version, and "serial number" is a
    ''' placeholder until data is read.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Me.Text & " " & Application.ProductVersion
        txtWebServiceURL.Text = mqosup.URL
        txtSerial.Text = "serial number"
        txtQuickOrderID.Text = ""
        initGridViews()
    End Sub
    ''' <summary>
    ''' The radio buttons pick the source. Scanner mode builds the order inside the scanner, while
    ''' archive mode sends the DataTable bound to the right grid together with the serial in the
    ''' text box.
    ''' </summary>
    Private Sub btnGenerateQuickOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerateQuickOrder.Click
        Dim orderId As String = ""
        initShopScanner()
        ' readScannerData replaces mssc with a new ShopScanner that has no provider, so the
        ' provider is attached again before any order is sent.
        If mssc.URLProvider Is Nothing Then mssc.URLProvider = mqosup
        Try
            Me.Cursor = Cursors.WaitCursor

            Select Case True
                Case rbScanner.Checked
                    orderId = mssc.CreateQuickOrder(False)
                Case rbArchive.Checked
                    orderId = mssc.CreateQuickOrderFromArchive(CType(dgvConsolidated.DataSource, DataTable), txtSerial.Text)
            End Select

            txtQuickOrderID.Text = orderId
            txtShopUrl.Text = mssc.QuickOrderURL
            Me.Cursor = Cursors.Default
            ' DefaultButton2 makes "No" the default, so pressing Enter clears the raw data on the
            ' scanner.
            If MsgBox("Successfully created a quick order nr '" & orderId & "'" & vbNewLine & "Do you want to keep data on scanner?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question, Me.ProductName) = MsgBoxResult.No Then
                mssc.clearScannerRawData()
            End If
        Catch ex As CreateOrderException
            Me.Cursor = Cursors.Default
            MsgBox("Create QuickOrder failed. Detailed message: " & ex.Message, MsgBoxStyle.OkOnly, Me.ProductName)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox("Create QuickOrder failed. Detailed message: " & ex.Message, MsgBoxStyle.OkOnly, Me.ProductName)
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Element 0 of the arguments is the program path, so scanning starts at index 1; unknown
    ''' arguments are ignored and repeats only set the flag again.
    ''' </summary>
    Private Sub parseCommandLine()
        Dim args As String() = System.Environment.GetCommandLineArgs()
        Dim i As Integer
        Dim arg As String
        If args.GetLength(0) > 0 Then
            For i = 1 To args.GetUpperBound(0)
                arg = args(i)
                Select Case arg
                    Case CMD_PAR_NOUPDATE
                        mbNoUpdateOptionSet = True
                    Case CMD_PAR_ADMIN
                        mbAdminOptionSet = True
                End Select
            Next
        End If
    End Sub

    ''' <summary>
    ''' After either read, redirection is evaluated again because the serial number may have
    ''' changed.
    ''' </summary>
    Private Sub btnReadData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadData.Click
        Select Case True
            Case rbScanner.Checked
                readScannerData()
            Case rbArchive.Checked
                readArchiveData()
        End Select
        processShopRedirection()
    End Sub

    ''' <summary>
    ''' Nothing happens until an order has filled the shop URL box.
    ''' </summary>
    Private Sub btnStartBrowser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartBrowser.Click
        If txtShopUrl.Text.Length > 0 Then
            Process.Start(txtShopUrl.Text)
        End If
    End Sub

    ''' <summary>
    ''' In archive mode the left grid lists archive files, and selecting a row loads one file
    ''' through leftGridViewSelectionChange.
    ''' </summary>
    Private Sub readArchiveData()
        initShopScanner()
        Try
            dgvRawData.DataSource = mssc.getArchiveFilelist()
        Catch ex As NoArchivefoundException
            MsgBox("No archived data available.", MsgBoxStyle.OkOnly, Me.ProductName)
        Catch ex As ArchiveException
            MsgBox("Cannot read Archive. Detailed message: " & ex.Message, MsgBoxStyle.OkOnly, Me.ProductName)
        End Try

        ' Hiding the path column is wrapped in a Try because the column does not exist when no
        ' archive list was bound.
        Try
            dgvRawData.Columns("FullFilename").Visible = False
        Catch ex As Exception

        End Try


    End Sub

    Private Sub readScannerData()
        ' A new scanner is always created, which discards the previous one and its URLProvider.
        mssc = New ShopScanner()
        Try
            Dim dtRawData As DataTable = mssc.ReadScannedData()
            dgvRawData.DataSource = dtRawData
            ' The right grid shows the consolidated view of the raw rows just read.
            dgvConsolidated.DataSource = mssc.ConsolidateScanData(dtRawData)
            txtSerial.Text = mssc.SerialNumber
        Catch ex As ShopScannerException
            MsgBox("Cannot read Scannerdata. Detailed message: " & ex.Message, MsgBoxStyle.OkOnly, Me.ProductName)
        Catch ex As ScannerEmptyException
            MsgBox("Scanner is empty.", MsgBoxStyle.OkOnly, Me.ProductName)
        Catch ex As Exception
            MsgBox("Cannot read Scannerdata. Detailed message: " & ex.Message, MsgBoxStyle.OkOnly, Me.ProductName)
        End Try
        ' The old order id is cleared even when reading fails, so it cannot be taken for an order
        ' from the new data.
        txtQuickOrderID.Text = ""
    End Sub

    Private Sub initShopScanner()
        If mssc Is Nothing Then mssc = New ShopScanner
    End Sub

    ''' <summary>
    ''' The labels follow the selected source, and both grids are emptied so rows from the other
    ''' source cannot be used for an order.
    ''' </summary>
    Private Sub initGridViews()
        Select Case True
            Case rbScanner.Checked
                lblSource.Text = "Scanner raw data:"
                lblTarget.Text = "Quickorder data:"
            Case rbArchive.Checked
                lblSource.Text = "Quickorders from Archive:"
                lblTarget.Text = "Selected Quickorder: "
        End Select
        dgvRawData.DataSource = Nothing
        dgvConsolidated.DataSource = Nothing
    End Sub

    Private Sub ShowQuickOrder(ByVal filename As String)
        Try
            ' On failure the right grid is emptied, so no order can be sent from it.
            dgvConsolidated.DataSource = mssc.readArchiveFile(filename)
            txtSerial.Text = mssc.SerialNumber
        Catch ex As Exception
            dgvConsolidated.DataSource = Nothing
            MsgBox("Cannot read Archive. Detailed message: " & ex.Message, MsgBoxStyle.OkOnly, Me.ProductName)
        End Try
    End Sub
    Private Sub processShopRedirection()
        ' The redirector receives the current serial and writes the shop type into mqosup; the
        ' label and URL box then show the updated values.
        Dim ssr As ScannerRedirector = New ScannerRedirector
        With ssr
            .ScannerSerial = mssc.SerialNumber
            .determineShopType(mqosup)
        End With
        lblScannerStatus.Text = mqosup.ScannerStatusText & " (" & mqosup.ShopType.ToString & ")"
        txtWebServiceURL.Text = mqosup.URL
    End Sub
#End Region

    ''' <summary>
    ''' Both buttons raise CheckedChanged on a switch, so initGridViews runs twice, and the second
    ''' run leaves the same result.
    ''' </summary>
    Private Sub SourceRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbScanner.CheckedChanged, rbArchive.CheckedChanged
        initGridViews()
    End Sub

    Private Sub leftGridViewSelectionChange(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRawData.RowEnter
        If rbArchive.Checked Then
            ' Only archive mode loads a file per row. It uses the hidden FullFilename column of
            ' the row just entered, as bound to the grid row, so a sorted grid loads the right file.
            ShowQuickOrder(CType(dgvRawData.Rows(e.RowIndex).DataBoundItem, DataRowView).Item("FullFilename").ToString)
            ' The label names the order from the QuickOrderID column of the same bound row.
            lblTarget.Text = "Selected QuickOrder: " & CType(dgvRawData.Rows(e.RowIndex).DataBoundItem, DataRowView).Item("QuickOrderID").ToString
        End If

    End Sub

End Class
