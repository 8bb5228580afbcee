Partial Class frmMUGPDARmtWkst
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents btnClearRecords As System.Windows.Forms.Button
    Friend WithEvents btnRetrievebyFingerprint As System.Windows.Forms.Button
    Friend WithEvents btnListLocalRecords As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.MenuItem

    'This call is required by the Windows Form Designer.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMUGPDARmtWkst))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuFileExit = New System.Windows.Forms.MenuItem
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        Me.lblVersion = New System.Windows.Forms.Label
        Me.pbLogo = New System.Windows.Forms.PictureBox
        Me.btnRetrievebyFingerprint = New System.Windows.Forms.Button
        Me.btnListLocalRecords = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.btnClearRecords = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.Add(Me.mnuFile)
        '
        'mnuFile
        '
        Me.mnuFile.MenuItems.Add(Me.mnuFileExit)
        Me.mnuFile.Text = "File"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Text = "Exit"
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(8, 152)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(224, 14)
        Me.lblVersion.Text = "Version"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblVersion.Visible = False
        '
        'pbLogo
        '
        Me.pbLogo.Image = CType(resources.GetObject("pbLogo.Image"), System.Drawing.Image)
        Me.pbLogo.Location = New System.Drawing.Point(56, 8)
        Me.pbLogo.Name = "pbLogo"
        Me.pbLogo.Size = New System.Drawing.Size(128, 112)
        Me.pbLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbLogo.Visible = False
        '
        'btnRetrievebyFingerprint
        '
        Me.btnRetrievebyFingerprint.Location = New System.Drawing.Point(8, 176)
        Me.btnRetrievebyFingerprint.Name = "btnRetrievebyFingerprint"
        Me.btnRetrievebyFingerprint.Size = New System.Drawing.Size(224, 24)
        Me.btnRetrievebyFingerprint.TabIndex = 3
        Me.btnRetrievebyFingerprint.Text = "Retrieve by Fingerprint"
        '
        'btnListLocalRecords
        '
        Me.btnListLocalRecords.Location = New System.Drawing.Point(8, 208)
        Me.btnListLocalRecords.Name = "btnListLocalRecords"
        Me.btnListLocalRecords.Size = New System.Drawing.Size(224, 24)
        Me.btnListLocalRecords.TabIndex = 2
        Me.btnListLocalRecords.Text = "List Local Records"
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(142, 240)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(90, 24)
        Me.btnExit.TabIndex = 1
        Me.btnExit.Text = "Exit"
        '
        'btnClearRecords
        '
        Me.btnClearRecords.Location = New System.Drawing.Point(8, 240)
        Me.btnClearRecords.Name = "btnClearRecords"
        Me.btnClearRecords.Size = New System.Drawing.Size(128, 24)
        Me.btnClearRecords.TabIndex = 0
        Me.btnClearRecords.Text = "Clear All Records"
        '
        'frmMUGPDARmtWkst
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(234, 272)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnClearRecords)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnListLocalRecords)
        Me.Controls.Add(Me.btnRetrievebyFingerprint)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.pbLogo)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.MaximizeBox = False
        Me.Menu = Me.mnuMain
        Me.MinimizeBox = False
        Me.Name = "frmMUGPDARmtWkst"
        Me.Text = "PhotoManager PDA Remote"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents pbLogo As System.Windows.Forms.PictureBox

#End Region

End Class
