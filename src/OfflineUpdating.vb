''' <summary>
''' Sets up a form that runs an offline update step in one of three modes: download update packs,
''' import them, or export a usage-data cab. On load it reads the service's ImagePath from the
''' registry to build a servicing tool path and to pick the starting mode. Checking a mode's radio
''' button runs that mode's CheckedChanged handler, which rewrites the path label, the default
''' folder and the Go button caption. A missing registry value means download mode. Browse can
''' replace the folder, and Go opens the Executing form.
''' </summary>
Public Class OfflineUpdating

    Private Sub OfflineUpdating_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim ConfigMgrAdmin As String
        ConfigMgrAdmin = ""
        ' A missing value comes back as Nothing, which VB treats as equal to "", so it falls into
        ' the "Client" case below.
        Dim programpath = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\System\CurrentControlSet\Services\SMS_EXECUTIVE", "ImagePath", Nothing)
        If programpath = "" Then
            programpath = "Client"
        End If
        Dim myArray = Split(programpath, "\")
        ' Keeps all but the last three backslash segments, so "D:\A\B\bin\x64\x.exe" (6 parts, i
        ' from 0 to 2) gives D:\A\B. For "Client" the range 0 to -3 is empty, leaving only the
        ' suffix.
        For i As Integer = 0 To (myArray.Count - 4)
            If i > 0 Then
                ConfigMgrAdmin = ConfigMgrAdmin + "\" + myArray(i)
            Else
                ' Quotes are stripped only from the first segment, where a quoted ImagePath
                ' starts.
                ConfigMgrAdmin = Replace(myArray(0), """", "")
            End If
        Next
        ConfigMgrAdmin = ConfigMgrAdmin + "\cd.latest\SMSSETUP\TOOLS\ServiceConnectionTool"
        If programpath = "Client" Then
            DownloadFromInternet.Checked = True
        Else
            'Check directories to see what Mode to run in...
            If My.Computer.FileSystem.DirectoryExists(System.AppDomain.CurrentDomain.BaseDirectory + "ConfigMgrUpdatePacks") Then
                Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.AppDomain.CurrentDomain.BaseDirectory + "ServiceConnectionTool\ServiceConnectionTool.exe")
                ' True when the file version is at least 5.0.8540. For example, 5.0.8539 fails and
                ' 5.1.0 passes.
                If fvi.FileMajorPart > 5 Or (fvi.FileMajorPart = 5 And fvi.FileMinorPart > 0) Or (fvi.FileMajorPart = 5 And fvi.FileMinorPart = 0 And fvi.FileBuildPart >= 8540) Then
                    LaterThan1702.Enabled = True
                Else
                    LaterThan1702.Enabled = False
                End If
                ' Changing Checked raises the matching CheckedChanged handler, which fills in the
                ' path and button text for that mode.
                ImportUpdates.Checked = True
            Else
                ExportUpdateCAB.Checked = True
            End If
        End If
        ServicingPath.Text = ConfigMgrAdmin
    End Sub

    Private Sub ExportUpdateCAB_CheckedChanged(sender As Object, e As EventArgs) Handles ExportUpdateCAB.CheckedChanged
        PathLabel.Text = "Path to export ConfigMgr usage data cab to:"
        PathToUse.Text = System.AppDomain.CurrentDomain.BaseDirectory + "ConfigMgrUsageData"
        GoButton.Text = "Export Usage"
    End Sub

    Private Sub ImportUpdates_CheckedChanged(sender As Object, e As EventArgs) Handles ImportUpdates.CheckedChanged
        PathLabel.Text = "Path where ConfigMgr update packs are located:"
        PathToUse.Text = System.AppDomain.CurrentDomain.BaseDirectory + "ConfigMgrUpdatePacks"
        GoButton.Text = "Import Updates"
    End Sub

    Private Sub DownloadFromInternet_CheckedChanged(sender As Object, e As EventArgs) Handles DownloadFromInternet.CheckedChanged
        ' Repeats the version test from Load, because this mode can be chosen without passing
        ' through the import branch.
        Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.AppDomain.CurrentDomain.BaseDirectory + "ServiceConnectionTool\ServiceConnectionTool.exe")
        If fvi.FileMajorPart > 5 Or (fvi.FileMajorPart = 5 And fvi.FileMinorPart > 0) Or (fvi.FileMajorPart = 5 And fvi.FileMinorPart = 0 And fvi.FileBuildPart >= 8540) Then
            LaterThan1702.Enabled = True
        Else
            LaterThan1702.Enabled = False
        End If
        PathLabel.Text = "Path where to save ConfigMgr update packs:"
        PathToUse.Text = System.AppDomain.CurrentDomain.BaseDirectory + "ConfigMgrUpdatePacks"
        GoButton.Text = "Download Updates"
    End Sub

    Private Sub Browse_Click(sender As Object, e As EventArgs) Handles Browse.Click
        If (FolderBrowserDialog1.ShowDialog() = DialogResult.OK) Then
            PathToUse.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    Private Sub GoButton_Click(sender As Object, e As EventArgs) Handles GoButton.Click
        ' Only shows the Executing form; no values are handed to it here.
        Executing.Show()
    End Sub
End Class
