<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    Friend WithEvents btnUpdate As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.txtSerial = New System.Windows.Forms.TextBox
        Me.lblSerial = New System.Windows.Forms.Label
        Me.btnReadData = New System.Windows.Forms.Button
        Me.dgvRawData = New System.Windows.Forms.DataGridView
        Me.dgvConsolidated = New System.Windows.Forms.DataGridView
        Me.btnGenerateQuickOrder = New System.Windows.Forms.Button
        Me.txtWebServiceURL = New System.Windows.Forms.TextBox
        Me.lblWSUrl = New System.Windows.Forms.Label
        Me.btnStartBrowser = New System.Windows.Forms.Button
        Me.lblOrderID = New System.Windows.Forms.Label
        Me.txtQuickOrderID = New System.Windows.Forms.TextBox
        Me.lblShopUrl = New System.Windows.Forms.Label
        Me.txtShopUrl = New System.Windows.Forms.TextBox
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.lblSource = New System.Windows.Forms.Label
        Me.lblTarget = New System.Windows.Forms.Label
        Me.gbSource = New System.Windows.Forms.GroupBox
        Me.rbArchive = New System.Windows.Forms.RadioButton
        Me.rbScanner = New System.Windows.Forms.RadioButton
        Me.lblScannerStatus = New System.Windows.Forms.Label
        CType(Me.dgvRawData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvConsolidated, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.gbSource.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(24, 12)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(129, 23)
        Me.btnUpdate.TabIndex = 0
        Me.btnUpdate.Text = "check for updates ..."
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'txtSerial
        '
        Me.txtSerial.Location = New System.Drawing.Point(169, 45)
        Me.txtSerial.Name = "txtSerial"
        Me.txtSerial.ReadOnly = True
        Me.txtSerial.Size = New System.Drawing.Size(120, 20)
        Me.txtSerial.TabIndex = 1
        '
        'lblSerial
        '
        Me.lblSerial.AutoSize = True
        Me.lblSerial.Location = New System.Drawing.Point(8, 48)
        Me.lblSerial.Name = "lblSerial"
        Me.lblSerial.Size = New System.Drawing.Size(155, 13)
        Me.lblSerial.TabIndex = 2
        Me.lblSerial.Text = "Your scanner's serial-number is:"
        '
        'btnReadData
        '
        Me.btnReadData.Location = New System.Drawing.Point(7, 16)
        Me.btnReadData.Name = "btnReadData"
        Me.btnReadData.Size = New System.Drawing.Size(98, 23)
        Me.btnReadData.TabIndex = 3
        Me.btnReadData.Text = "read data"
        Me.btnReadData.UseVisualStyleBackColor = True
        '
        'dgvRawData
        '
        Me.dgvRawData.AllowUserToAddRows = False
        Me.dgvRawData.AllowUserToDeleteRows = False
        Me.dgvRawData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvRawData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRawData.Location = New System.Drawing.Point(0, 20)
        Me.dgvRawData.MultiSelect = False
        Me.dgvRawData.Name = "dgvRawData"
        Me.dgvRawData.ReadOnly = True
        Me.dgvRawData.Size = New System.Drawing.Size(260, 204)
        Me.dgvRawData.TabIndex = 4
        '
        'dgvConsolidated
        '
        Me.dgvConsolidated.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvConsolidated.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvConsolidated.Location = New System.Drawing.Point(0, 20)
        Me.dgvConsolidated.Name = "dgvConsolidated"
        Me.dgvConsolidated.Size = New System.Drawing.Size(263, 204)
        Me.dgvConsolidated.TabIndex = 5
        '
        'btnGenerateQuickOrder
        '
        Me.btnGenerateQuickOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnGenerateQuickOrder.Location = New System.Drawing.Point(21, 398)
        Me.btnGenerateQuickOrder.Name = "btnGenerateQuickOrder"
        Me.btnGenerateQuickOrder.Size = New System.Drawing.Size(129, 23)
        Me.btnGenerateQuickOrder.TabIndex = 6
        Me.btnGenerateQuickOrder.Text = "generate QuickOrder"
        Me.btnGenerateQuickOrder.UseVisualStyleBackColor = True
        '
        'txtWebServiceURL
        '
        Me.txtWebServiceURL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWebServiceURL.Location = New System.Drawing.Point(175, 371)
        Me.txtWebServiceURL.Name = "txtWebServiceURL"
        Me.txtWebServiceURL.Size = New System.Drawing.Size(377, 20)
        Me.txtWebServiceURL.TabIndex = 7
        Me.txtWebServiceURL.Text = "http://quickorder-test.example/services/test/test?wsdl"
        '
        'lblWSUrl
        '
        Me.lblWSUrl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblWSUrl.AutoSize = True
        Me.lblWSUrl.Location = New System.Drawing.Point(18, 374)
        Me.lblWSUrl.Name = "lblWSUrl"
        Me.lblWSUrl.Size = New System.Drawing.Size(151, 13)
        Me.lblWSUrl.TabIndex = 8
        Me.lblWSUrl.Text = "QuickOrder WebService URL:"
        '
        'btnStartBrowser
        '
        Me.btnStartBrowser.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStartBrowser.Location = New System.Drawing.Point(21, 426)
        Me.btnStartBrowser.Name = "btnStartBrowser"
        Me.btnStartBrowser.Size = New System.Drawing.Size(129, 23)
        Me.btnStartBrowser.TabIndex = 9
        Me.btnStartBrowser.Text = "start Browser"
        Me.btnStartBrowser.UseVisualStyleBackColor = True
        '
        'lblOrderID
        '
        Me.lblOrderID.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblOrderID.AutoSize = True
        Me.lblOrderID.Location = New System.Drawing.Point(172, 403)
        Me.lblOrderID.Name = "lblOrderID"
        Me.lblOrderID.Size = New System.Drawing.Size(78, 13)
        Me.lblOrderID.TabIndex = 11
        Me.lblOrderID.Text = "QuickOrder ID:"
        '
        'txtQuickOrderID
        '
        Me.txtQuickOrderID.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtQuickOrderID.Location = New System.Drawing.Point(267, 400)
        Me.txtQuickOrderID.Name = "txtQuickOrderID"
        Me.txtQuickOrderID.ReadOnly = True
        Me.txtQuickOrderID.Size = New System.Drawing.Size(284, 20)
        Me.txtQuickOrderID.TabIndex = 10
        '
        'lblShopUrl
        '
        Me.lblShopUrl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblShopUrl.AutoSize = True
        Me.lblShopUrl.Location = New System.Drawing.Point(172, 430)
        Me.lblShopUrl.Name = "lblShopUrl"
        Me.lblShopUrl.Size = New System.Drawing.Size(89, 13)
        Me.lblShopUrl.TabIndex = 14
        Me.lblShopUrl.Text = "QuickOrder URL:"
        '
        'txtShopUrl
        '
        Me.txtShopUrl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtShopUrl.Location = New System.Drawing.Point(267, 427)
        Me.txtShopUrl.Name = "txtShopUrl"
        Me.txtShopUrl.Size = New System.Drawing.Size(285, 20)
        Me.txtShopUrl.TabIndex = 13
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(24, 125)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblSource)
        Me.SplitContainer1.Panel1.Controls.Add(Me.dgvRawData)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblTarget)
        Me.SplitContainer1.Panel2.Controls.Add(Me.dgvConsolidated)
        Me.SplitContainer1.Size = New System.Drawing.Size(527, 227)
        Me.SplitContainer1.SplitterDistance = 260
        Me.SplitContainer1.TabIndex = 15
        '
        'lblSource
        '
        Me.lblSource.AutoSize = True
        Me.lblSource.Location = New System.Drawing.Point(3, 4)
        Me.lblSource.Name = "lblSource"
        Me.lblSource.Size = New System.Drawing.Size(41, 13)
        Me.lblSource.TabIndex = 5
        Me.lblSource.Text = "Source"
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.Location = New System.Drawing.Point(4, 4)
        Me.lblTarget.Name = "lblTarget"
        Me.lblTarget.Size = New System.Drawing.Size(38, 13)
        Me.lblTarget.TabIndex = 6
        Me.lblTarget.Text = "Target"
        '
        'gbSource
        '
        Me.gbSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbSource.Controls.Add(Me.rbArchive)
        Me.gbSource.Controls.Add(Me.rbScanner)
        Me.gbSource.Controls.Add(Me.btnReadData)
        Me.gbSource.Controls.Add(Me.txtSerial)
        Me.gbSource.Controls.Add(Me.lblSerial)
        Me.gbSource.Location = New System.Drawing.Point(21, 44)
        Me.gbSource.Name = "gbSource"
        Me.gbSource.Size = New System.Drawing.Size(530, 71)
        Me.gbSource.TabIndex = 16
        Me.gbSource.TabStop = False
        '
        'rbArchive
        '
        Me.rbArchive.AutoSize = True
        Me.rbArchive.Location = New System.Drawing.Point(273, 19)
        Me.rbArchive.Name = "rbArchive"
        Me.rbArchive.Size = New System.Drawing.Size(84, 17)
        Me.rbArchive.TabIndex = 1
        Me.rbArchive.Text = "from Archive"
        Me.rbArchive.UseVisualStyleBackColor = True
        '
        'rbScanner
        '
        Me.rbScanner.AutoSize = True
        Me.rbScanner.Checked = True
        Me.rbScanner.Location = New System.Drawing.Point(170, 19)
        Me.rbScanner.Name = "rbScanner"
        Me.rbScanner.Size = New System.Drawing.Size(88, 17)
        Me.rbScanner.TabIndex = 0
        Me.rbScanner.TabStop = True
        Me.rbScanner.Text = "from Scanner"
        Me.rbScanner.UseVisualStyleBackColor = True
        '
        'lblScannerStatus
        '
        Me.lblScannerStatus.AutoSize = True
        Me.lblScannerStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScannerStatus.ForeColor = System.Drawing.Color.Red
        Me.lblScannerStatus.Location = New System.Drawing.Point(257, 13)
        Me.lblScannerStatus.Name = "lblScannerStatus"
        Me.lblScannerStatus.Size = New System.Drawing.Size(192, 20)
        Me.lblScannerStatus.TabIndex = 17
        Me.lblScannerStatus.Text = "scanner status (D/Q/P)"
        Me.lblScannerStatus.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(573, 466)
        Me.Controls.Add(Me.lblScannerStatus)
        Me.Controls.Add(Me.gbSource)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.lblShopUrl)
        Me.Controls.Add(Me.txtShopUrl)
        Me.Controls.Add(Me.lblOrderID)
        Me.Controls.Add(Me.txtQuickOrderID)
        Me.Controls.Add(Me.btnStartBrowser)
        Me.Controls.Add(Me.lblWSUrl)
        Me.Controls.Add(Me.txtWebServiceURL)
        Me.Controls.Add(Me.btnGenerateQuickOrder)
        Me.Controls.Add(Me.btnUpdate)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.Text = "AlroRio"
        CType(Me.dgvRawData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvConsolidated, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.gbSource.ResumeLayout(False)
        Me.gbSource.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtSerial As System.Windows.Forms.TextBox
    Friend WithEvents lblSerial As System.Windows.Forms.Label
    Friend WithEvents btnReadData As System.Windows.Forms.Button
    Friend WithEvents dgvRawData As System.Windows.Forms.DataGridView
    Friend WithEvents dgvConsolidated As System.Windows.Forms.DataGridView
    Friend WithEvents btnGenerateQuickOrder As System.Windows.Forms.Button
    Friend WithEvents txtWebServiceURL As System.Windows.Forms.TextBox
    Friend WithEvents lblWSUrl As System.Windows.Forms.Label
    Friend WithEvents btnStartBrowser As System.Windows.Forms.Button
    Friend WithEvents lblOrderID As System.Windows.Forms.Label
    Friend WithEvents txtQuickOrderID As System.Windows.Forms.TextBox
    Friend WithEvents lblShopUrl As System.Windows.Forms.Label
    Friend WithEvents txtShopUrl As System.Windows.Forms.TextBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lblSource As System.Windows.Forms.Label
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Friend WithEvents gbSource As System.Windows.Forms.GroupBox
    Friend WithEvents rbArchive As System.Windows.Forms.RadioButton
    Friend WithEvents rbScanner As System.Windows.Forms.RadioButton
    Friend WithEvents lblScannerStatus As System.Windows.Forms.Label

End Class
