<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OfflineUpdating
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OfflineUpdating))
        Me.Title = New System.Windows.Forms.Label()
        Me.ExportUpdateCAB = New System.Windows.Forms.RadioButton()
        Me.UpdateStep = New System.Windows.Forms.GroupBox()
        Me.LaterThan1702 = New System.Windows.Forms.GroupBox()
        Me.downloadsiteversion = New System.Windows.Forms.RadioButton()
        Me.downloadhotfix = New System.Windows.Forms.RadioButton()
        Me.downloadall = New System.Windows.Forms.RadioButton()
        Me.ImportUpdates = New System.Windows.Forms.RadioButton()
        Me.DownloadFromInternet = New System.Windows.Forms.RadioButton()
        Me.SCCMImage = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PathToUse = New System.Windows.Forms.TextBox()
        Me.Browse = New System.Windows.Forms.Button()
        Me.PathLabel = New System.Windows.Forms.Label()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.GoButton = New System.Windows.Forms.Button()
        Me.ServicingPath = New System.Windows.Forms.TextBox()
        Me.ConfigMgrVersion = New System.Windows.Forms.GroupBox()
        Me.v1606_later = New System.Windows.Forms.RadioButton()
        Me.v1511_1602 = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.UpdateStep.SuspendLayout()
        Me.LaterThan1702.SuspendLayout()
        CType(Me.SCCMImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ConfigMgrVersion.SuspendLayout()
        Me.SuspendLayout()
        '
        'Title
        '
        Me.Title.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Title.Font = New System.Drawing.Font("Segoe UI Semibold", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Title.Location = New System.Drawing.Point(-2, -1)
        Me.Title.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Title.MaximumSize = New System.Drawing.Size(356, 31)
        Me.Title.MinimumSize = New System.Drawing.Size(356, 31)
        Me.Title.Name = "Title"
        Me.Title.Size = New System.Drawing.Size(356, 31)
        Me.Title.TabIndex = 1
        Me.Title.Text = "Offline Updating Utility"
        Me.Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ExportUpdateCAB
        '
        Me.ExportUpdateCAB.AutoSize = True
        Me.ExportUpdateCAB.Location = New System.Drawing.Point(18, 17)
        Me.ExportUpdateCAB.Margin = New System.Windows.Forms.Padding(2)
        Me.ExportUpdateCAB.Name = "ExportUpdateCAB"
        Me.ExportUpdateCAB.Size = New System.Drawing.Size(261, 17)
        Me.ExportUpdateCAB.TabIndex = 2
        Me.ExportUpdateCAB.TabStop = True
        Me.ExportUpdateCAB.Text = "Export Update Information CAB From CAS/Primary"
        Me.ExportUpdateCAB.UseVisualStyleBackColor = True
        '
        'UpdateStep
        '
        Me.UpdateStep.Controls.Add(Me.LaterThan1702)
        Me.UpdateStep.Controls.Add(Me.ImportUpdates)
        Me.UpdateStep.Controls.Add(Me.DownloadFromInternet)
        Me.UpdateStep.Controls.Add(Me.ExportUpdateCAB)
        Me.UpdateStep.Location = New System.Drawing.Point(3, 137)
        Me.UpdateStep.Margin = New System.Windows.Forms.Padding(2)
        Me.UpdateStep.Name = "UpdateStep"
        Me.UpdateStep.Padding = New System.Windows.Forms.Padding(2)
        Me.UpdateStep.Size = New System.Drawing.Size(348, 187)
        Me.UpdateStep.TabIndex = 3
        Me.UpdateStep.TabStop = False
        Me.UpdateStep.Text = "Update Step"
        '
        'LaterThan1702
        '
        Me.LaterThan1702.Controls.Add(Me.downloadsiteversion)
        Me.LaterThan1702.Controls.Add(Me.downloadhotfix)
        Me.LaterThan1702.Controls.Add(Me.downloadall)
        Me.LaterThan1702.Location = New System.Drawing.Point(30, 69)
        Me.LaterThan1702.Name = "LaterThan1702"
        Me.LaterThan1702.Size = New System.Drawing.Size(313, 97)
        Me.LaterThan1702.TabIndex = 5
        Me.LaterThan1702.TabStop = False
        Me.LaterThan1702.Text = "1706 and Later"
        '
        'downloadsiteversion
        '
        Me.downloadsiteversion.AutoSize = True
        Me.downloadsiteversion.Checked = True
        Me.downloadsiteversion.Location = New System.Drawing.Point(7, 66)
        Me.downloadsiteversion.Name = "downloadsiteversion"
        Me.downloadsiteversion.Size = New System.Drawing.Size(303, 17)
        Me.downloadsiteversion.TabIndex = 2
        Me.downloadsiteversion.TabStop = True
        Me.downloadsiteversion.Text = "Download updates and hotfixes newer than current version"
        Me.downloadsiteversion.UseVisualStyleBackColor = True
        '
        'downloadhotfix
        '
        Me.downloadhotfix.AutoSize = True
        Me.downloadhotfix.Location = New System.Drawing.Point(7, 43)
        Me.downloadhotfix.Name = "downloadhotfix"
        Me.downloadhotfix.Size = New System.Drawing.Size(244, 17)
        Me.downloadhotfix.TabIndex = 1
        Me.downloadhotfix.TabStop = True
        Me.downloadhotfix.Text = "Download all hotfixes regardless of site version"
        Me.downloadhotfix.UseVisualStyleBackColor = True
        '
        'downloadall
        '
        Me.downloadall.AutoSize = True
        Me.downloadall.Location = New System.Drawing.Point(7, 20)
        Me.downloadall.Name = "downloadall"
        Me.downloadall.Size = New System.Drawing.Size(257, 17)
        Me.downloadall.TabIndex = 0
        Me.downloadall.TabStop = True
        Me.downloadall.Text = "Download all updates and hotfixes for all versions"
        Me.downloadall.UseVisualStyleBackColor = True
        '
        'ImportUpdates
        '
        Me.ImportUpdates.AutoSize = True
        Me.ImportUpdates.Location = New System.Drawing.Point(18, 166)
        Me.ImportUpdates.Margin = New System.Windows.Forms.Padding(2)
        Me.ImportUpdates.Name = "ImportUpdates"
        Me.ImportUpdates.Size = New System.Drawing.Size(172, 17)
        Me.ImportUpdates.TabIndex = 4
        Me.ImportUpdates.TabStop = True
        Me.ImportUpdates.Text = "Import Updates to CAS/Primary"
        Me.ImportUpdates.UseVisualStyleBackColor = True
        '
        'DownloadFromInternet
        '
        Me.DownloadFromInternet.AutoSize = True
        Me.DownloadFromInternet.Location = New System.Drawing.Point(18, 39)
        Me.DownloadFromInternet.Margin = New System.Windows.Forms.Padding(2)
        Me.DownloadFromInternet.Name = "DownloadFromInternet"
        Me.DownloadFromInternet.Size = New System.Drawing.Size(181, 17)
        Me.DownloadFromInternet.TabIndex = 3
        Me.DownloadFromInternet.TabStop = True
        Me.DownloadFromInternet.Text = "Download Updates From Internet"
        Me.DownloadFromInternet.UseVisualStyleBackColor = True
        '
        'SCCMImage
        '
        Me.SCCMImage.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.SCCMImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.SCCMImage.Image = CType(resources.GetObject("SCCMImage.Image"), System.Drawing.Image)
        Me.SCCMImage.InitialImage = CType(resources.GetObject("SCCMImage.InitialImage"), System.Drawing.Image)
        Me.SCCMImage.Location = New System.Drawing.Point(-5, 45)
        Me.SCCMImage.Margin = New System.Windows.Forms.Padding(2)
        Me.SCCMImage.Name = "SCCMImage"
        Me.SCCMImage.Size = New System.Drawing.Size(356, 76)
        Me.SCCMImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.SCCMImage.TabIndex = 0
        Me.SCCMImage.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.Font = New System.Drawing.Font("Segoe UI Semibold", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(-2, 28)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.MaximumSize = New System.Drawing.Size(356, 30)
        Me.Label1.MinimumSize = New System.Drawing.Size(356, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(356, 30)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "for"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PathToUse
        '
        Me.PathToUse.Location = New System.Drawing.Point(9, 358)
        Me.PathToUse.Margin = New System.Windows.Forms.Padding(2)
        Me.PathToUse.Name = "PathToUse"
        Me.PathToUse.Size = New System.Drawing.Size(296, 20)
        Me.PathToUse.TabIndex = 5
        '
        'Browse
        '
        Me.Browse.Location = New System.Drawing.Point(306, 357)
        Me.Browse.Margin = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.Browse.Name = "Browse"
        Me.Browse.Size = New System.Drawing.Size(29, 19)
        Me.Browse.TabIndex = 6
        Me.Browse.Text = "..."
        Me.Browse.UseVisualStyleBackColor = True
        '
        'PathLabel
        '
        Me.PathLabel.AutoSize = True
        Me.PathLabel.Location = New System.Drawing.Point(9, 340)
        Me.PathLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.PathLabel.Name = "PathLabel"
        Me.PathLabel.Size = New System.Drawing.Size(61, 13)
        Me.PathLabel.TabIndex = 7
        Me.PathLabel.Text = "PathToUse"
        '
        'GoButton
        '
        Me.GoButton.Location = New System.Drawing.Point(198, 405)
        Me.GoButton.Margin = New System.Windows.Forms.Padding(2)
        Me.GoButton.Name = "GoButton"
        Me.GoButton.Size = New System.Drawing.Size(114, 19)
        Me.GoButton.TabIndex = 8
        Me.GoButton.Text = "GoButton"
        Me.GoButton.UseVisualStyleBackColor = True
        '
        'ServicingPath
        '
        Me.ServicingPath.Location = New System.Drawing.Point(-5, 113)
        Me.ServicingPath.Margin = New System.Windows.Forms.Padding(2)
        Me.ServicingPath.Name = "ServicingPath"
        Me.ServicingPath.Size = New System.Drawing.Size(134, 20)
        Me.ServicingPath.TabIndex = 9
        Me.ServicingPath.Visible = False
        '
        'ConfigMgrVersion
        '
        Me.ConfigMgrVersion.Controls.Add(Me.v1606_later)
        Me.ConfigMgrVersion.Controls.Add(Me.v1511_1602)
        Me.ConfigMgrVersion.Location = New System.Drawing.Point(11, 382)
        Me.ConfigMgrVersion.Margin = New System.Windows.Forms.Padding(2)
        Me.ConfigMgrVersion.Name = "ConfigMgrVersion"
        Me.ConfigMgrVersion.Padding = New System.Windows.Forms.Padding(2)
        Me.ConfigMgrVersion.Size = New System.Drawing.Size(150, 59)
        Me.ConfigMgrVersion.TabIndex = 10
        Me.ConfigMgrVersion.TabStop = False
        Me.ConfigMgrVersion.Text = "ConfigMgr Version"
        '
        'v1606_later
        '
        Me.v1606_later.AutoSize = True
        Me.v1606_later.Checked = True
        Me.v1606_later.Location = New System.Drawing.Point(9, 41)
        Me.v1606_later.Margin = New System.Windows.Forms.Padding(2)
        Me.v1606_later.Name = "v1606_later"
        Me.v1606_later.Size = New System.Drawing.Size(97, 17)
        Me.v1606_later.TabIndex = 1
        Me.v1606_later.TabStop = True
        Me.v1606_later.Text = "1606 and Later"
        Me.v1606_later.UseVisualStyleBackColor = True
        '
        'v1511_1602
        '
        Me.v1511_1602.AutoSize = True
        Me.v1511_1602.Location = New System.Drawing.Point(9, 18)
        Me.v1511_1602.Margin = New System.Windows.Forms.Padding(2)
        Me.v1511_1602.Name = "v1511_1602"
        Me.v1511_1602.Size = New System.Drawing.Size(76, 17)
        Me.v1511_1602.TabIndex = 0
        Me.v1511_1602.Text = "1511-1602"
        Me.v1511_1602.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 449)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(195, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "By: Alex Sample"
        '
        'OfflineUpdating
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(353, 478)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ConfigMgrVersion)
        Me.Controls.Add(Me.ServicingPath)
        Me.Controls.Add(Me.GoButton)
        Me.Controls.Add(Me.PathLabel)
        Me.Controls.Add(Me.Browse)
        Me.Controls.Add(Me.PathToUse)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.UpdateStep)
        Me.Controls.Add(Me.Title)
        Me.Controls.Add(Me.SCCMImage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "OfflineUpdating"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ConfigMgr Offline Updating"
        Me.UpdateStep.ResumeLayout(False)
        Me.UpdateStep.PerformLayout()
        Me.LaterThan1702.ResumeLayout(False)
        Me.LaterThan1702.PerformLayout()
        CType(Me.SCCMImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ConfigMgrVersion.ResumeLayout(False)
        Me.ConfigMgrVersion.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents SCCMImage As PictureBox
    Friend WithEvents Title As Label
    Friend WithEvents ExportUpdateCAB As RadioButton
    Friend WithEvents UpdateStep As GroupBox
    Friend WithEvents ImportUpdates As RadioButton
    Friend WithEvents DownloadFromInternet As RadioButton
    Friend WithEvents Label1 As Label
    Friend WithEvents PathToUse As TextBox
    Friend WithEvents Browse As Button
    Friend WithEvents PathLabel As Label
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents GoButton As Button
    Friend WithEvents ServicingPath As TextBox
    Friend WithEvents ConfigMgrVersion As GroupBox
    Friend WithEvents v1606_later As RadioButton
    Friend WithEvents v1511_1602 As RadioButton
    Friend WithEvents Label2 As Label
    Friend WithEvents LaterThan1702 As GroupBox
    Friend WithEvents downloadsiteversion As RadioButton
    Friend WithEvents downloadhotfix As RadioButton
    Friend WithEvents downloadall As RadioButton
End Class
