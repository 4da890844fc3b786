<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Executing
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Executing))
        Me.ExecuteStatement = New System.Windows.Forms.Label()
        Me.DownloadSize = New System.Windows.Forms.Label()
        Me.CurrentDownload = New System.Windows.Forms.Label()
        Me.DownloadDescription = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ExecuteStatement
        '
        Me.ExecuteStatement.AutoSize = True
        Me.ExecuteStatement.Location = New System.Drawing.Point(6, 9)
        Me.ExecuteStatement.MaximumSize = New System.Drawing.Size(417, 50)
        Me.ExecuteStatement.MinimumSize = New System.Drawing.Size(417, 50)
        Me.ExecuteStatement.Name = "ExecuteStatement"
        Me.ExecuteStatement.Size = New System.Drawing.Size(417, 50)
        Me.ExecuteStatement.TabIndex = 5
        '
        'DownloadSize
        '
        Me.DownloadSize.AutoSize = True
        Me.DownloadSize.Location = New System.Drawing.Point(9, 162)
        Me.DownloadSize.MaximumSize = New System.Drawing.Size(417, 20)
        Me.DownloadSize.MinimumSize = New System.Drawing.Size(417, 20)
        Me.DownloadSize.Name = "DownloadSize"
        Me.DownloadSize.Size = New System.Drawing.Size(417, 20)
        Me.DownloadSize.TabIndex = 4
        '
        'CurrentDownload
        '
        Me.CurrentDownload.AutoSize = True
        Me.CurrentDownload.Location = New System.Drawing.Point(6, 59)
        Me.CurrentDownload.MaximumSize = New System.Drawing.Size(417, 50)
        Me.CurrentDownload.MinimumSize = New System.Drawing.Size(417, 50)
        Me.CurrentDownload.Name = "CurrentDownload"
        Me.CurrentDownload.Size = New System.Drawing.Size(417, 50)
        Me.CurrentDownload.TabIndex = 6
        '
        'DownloadDescription
        '
        Me.DownloadDescription.AutoSize = True
        Me.DownloadDescription.Location = New System.Drawing.Point(6, 182)
        Me.DownloadDescription.MaximumSize = New System.Drawing.Size(417, 50)
        Me.DownloadDescription.MinimumSize = New System.Drawing.Size(417, 50)
        Me.DownloadDescription.Name = "DownloadDescription"
        Me.DownloadDescription.Size = New System.Drawing.Size(417, 50)
        Me.DownloadDescription.TabIndex = 7
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(9, 136)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(414, 23)
        Me.ProgressBar1.TabIndex = 8
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(340, 245)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "Cancel"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Executing
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(435, 280)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.DownloadDescription)
        Me.Controls.Add(Me.CurrentDownload)
        Me.Controls.Add(Me.ExecuteStatement)
        Me.Controls.Add(Me.DownloadSize)
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Executing"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Executing"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ExecuteStatement As Label
    Friend WithEvents DownloadSize As Label
    Friend WithEvents CurrentDownload As Label
    Friend WithEvents DownloadDescription As Label
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents Button1 As Button
End Class
