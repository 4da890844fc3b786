' A form that runs an external command-line tool for one of three jobs, picked on the
' OfflineUpdating form: preparing and exporting usage data, downloading update packs with live
' progress, or importing those packs. Executing_Shown does the work once the form appears. It
' reads OfflineUpdating's controls, builds the tool's arguments, launches the copy of the tool
' under the application's base directory, and closes OfflineUpdating at Bottom. CheckProcess and
' Pause supply the polling and timing used while the tool runs. GetFolderSize, NewestFileInFolder
' and a manifest extracted from a cab in the user's local Temp folder feed the download progress
' labels.
Imports System.IO
Imports System.Math
Imports System.Threading
Imports System.Diagnostics.Process

Public Class Executing
    ''' <summary>
    ''' Output is read to its end, then the process is awaited. It is appended to BaseDirectory +
    ''' LogName + ".log", and the result is True whatever the exit code.
    ''' </summary>
    Public Function ExecProcess(Command As String, Arguments As String, Message As String, LogName As String)
        Dim p As Process = New Process()
        p.StartInfo.FileName = Command
        p.StartInfo.UseShellExecute = False
        p.StartInfo.RedirectStandardOutput = True
        p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        p.StartInfo.Arguments = Arguments
        p.StartInfo.CreateNoWindow = True
        p.Start()
        ' Standard output is read to its end before WaitForExit, so a full output pipe cannot
        ' leave the child blocked while this thread waits on it.
        Dim allcontent As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        ' The final True argument appends, so repeated runs with the same LogName pile up in one
        ' log file. For example, the two export steps both write to ExportUpdateCab.log.
        My.Computer.FileSystem.WriteAllText(AppDomain.CurrentDomain.BaseDirectory + LogName + ".log", allcontent, True)
        p.Dispose()
        Return True
    End Function
    ''' <summary>
    ''' ProcessName is matched without an extension. The result is True if any process of that name
    ''' is running, including instances this class did not start.
    ''' </summary>
    Public Function CheckProcess(ProcessName As String)
        Dim CheckCSTStatus = Process.GetProcessesByName(ProcessName)
        If CheckCSTStatus.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Sub Decompress(fileToDecompress As FileInfo)
        Using originalFileStream As FileStream = fileToDecompress.OpenRead
            Dim currentFileName As String = fileToDecompress.FullName
            ' The extension is cut from the end of the full path. For example, "data.csv.gz" has
            ' Extension ".gz" (3 characters), so the output path ends in "data.csv".
            Dim newFileName As String = currentFileName.Remove(currentFileName.Length - fileToDecompress.Extension.Length)
            ' File.Create overwrites any existing file with that name. The Using blocks dispose
            ' the GZip stream first, then the output file, then the input file.
            Using decompressedFileStream As FileStream = File.Create(newFileName)
                Using decompressionStream As Compression.GZipStream = New Compression.GZipStream(originalFileStream, Compression.CompressionMode.Decompress)
                    decompressionStream.CopyTo(decompressedFileStream)
                    Console.WriteLine("Decompressed: {0}", fileToDecompress.Name)
                End Using
            End Using
        End Using
    End Sub

    Public Function NewestFileInFolder(Directory As String, SearchFilter As String)
        ' With On Error Resume Next, a failing Refresh or enumeration is skipped. When nothing
        ' matches, NewestFile stays Nothing, the Return line raises and is skipped, and the
        ' function returns Nothing instead of a name.
        On Error Resume Next
        Dim DirInfo As System.IO.DirectoryInfo
        Dim NewestFile As System.IO.FileInfo = Nothing
        DirInfo = New System.IO.DirectoryInfo(Directory)
        DirInfo.Refresh()

        ' The search walks every subfolder, and a later write time replaces the current pick. If
        ' two files have equal write times, the first one enumerated is kept.
        For Each FileInfoItem As System.IO.FileInfo In DirInfo.EnumerateFiles(SearchFilter, System.IO.SearchOption.AllDirectories)
            If NewestFile Is Nothing OrElse
        FileInfoItem.LastWriteTime > NewestFile.LastWriteTime Then
                NewestFile = FileInfoItem
            End If

        Next
        Return NewestFile.Name
    End Function


    ''' <summary>
    ''' The total is the sum of file lengths in bytes, found by recursing into each subfolder.
    ''' </summary>
    Public Function GetFolderSize(DirPath As String, Optional IncludeSubFolders As Boolean = True) As Long
        Dim DirInfo As New System.IO.DirectoryInfo(DirPath)
        DirInfo.Refresh()
        Dim folderSize As Long = 0
        ' An exception ends the count for this folder only, and the partial sum so far is
        ' returned. A failing subfolder is caught inside its own call, so the parent keeps adding
        ' its other folders.
        Try
            For Each FileItem As System.IO.FileInfo In DirInfo.GetFiles
                ' Refresh rereads the length, so files still being written by the tool are counted
                ' at their current size.
                FileItem.Refresh()
                folderSize += FileItem.Length
            Next
            If IncludeSubFolders = True Then
                For Each SubDir As System.IO.DirectoryInfo In DirInfo.GetDirectories
                    folderSize += GetFolderSize(SubDir.FullName, True)
                Next
            End If
        Catch ex As Exception
        End Try
        Return folderSize
    End Function

    ''' <summary>
    ''' Pause spins the calling thread instead of sleeping, and it pumps no window messages. A zero
    ''' or negative value returns at once.
    ''' </summary>
    Public Sub Pause(ByVal milliseconds As Long)
        If milliseconds > 0 Then
            Dim sw As New Stopwatch
            Dim li As Long = 0
            sw.Start()
            Do
                ' The stopwatch is checked every 50,000 iterations, starting at li = 0. Pause(60)
                ' therefore returns at the first check at or past 60 ms, running over by up to one
                ' batch of iterations.
                If li Mod 50000 = 0 Then
                    ' The stopwatch is stopped while it is compared and restarted afterwards, so
                    ' the time spent on the check is not counted.
                    sw.Stop()
                    If sw.ElapsedMilliseconds >= milliseconds Then
                        Exit Do
                    End If
                    sw.Start()
                End If
                li += 1
            Loop
        End If
    End Sub
    Private Sub OK_Button_Click(sender As Object, e As EventArgs)
        ' Setting DialogResult before Close lets a caller of ShowDialog read which button ended
        ' the dialog.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs)
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' All three jobs run synchronously inside the Shown handler. The form only repaints where the
    ''' code calls Refresh or Application.DoEvents.
    ''' </summary>
    Private Sub Executing_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Dim LocalAppData As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Dim DownloadSwitch As String = ""
        ' The switch is set only when LaterThan1702 is enabled, and later checks overwrite earlier
        ' ones. If downloadall and downloadhotfix were both checked, "-downloadhotfix" would be
        ' used. If none is checked, the switch stays empty.
        If OfflineUpdating.LaterThan1702.Enabled Then
            If OfflineUpdating.downloadall.Checked = True Then
                DownloadSwitch = "-downloadall"
            End If
            If OfflineUpdating.downloadhotfix.Checked = True Then
                DownloadSwitch = "-downloadhotfix"
            End If
            If OfflineUpdating.downloadsiteversion.Checked = True Then
                DownloadSwitch = "-downloadsiteversion"
            End If
        End If
        Dim DmanifestCount As Integer = 0
        Dim ToolProcess = New Process()
        ' The timestamp has the form yyyyMMdd_HHmmss: eight date digits, an underscore and six
        ' time digits. It is used only to rename an earlier update-pack folder.
        Dim TimeStamp As String = DateTime.Now.ToString("yyyyMMdd") + "_" + DateTime.Now.ToString("HHmmss")
        Dim ArgumentString As String
        Dim LogName As String
        Dim Source As String = OfflineUpdating.ServicingPath.Text
        ' OfflineUpdating is only hidden here, because the branches below still read its controls.
        ' It is closed at Bottom.
        OfflineUpdating.Hide()
        If OfflineUpdating.ExportUpdateCAB.Checked = True Then   'Export the ConfigMgrUsageData.cab
            LogName = "ExportUpdateCab"
            If My.Computer.FileSystem.DirectoryExists(AppDomain.CurrentDomain.BaseDirectory + "ConfigMgrUsageData") = True Then


            End If
            ExecuteStatement.Text = "Exporting ConfigMgrUsageData.cab. This will take a moment"
            ' The tool folder named in ServicingPath is copied beside this application,
            ' overwriting existing files, so every job can start the tool from a fixed relative
            ' path.
            My.Computer.FileSystem.CopyDirectory(Source, AppDomain.CurrentDomain.BaseDirectory + "ServiceConnectionTool", True)

            My.Computer.FileSystem.CreateDirectory(AppDomain.CurrentDomain.BaseDirectory + "ConfigMgrUsageData")
            Dim Message = ("You can review the UsageData that will be sent to microsoft by reviewing the UsageData.csv file located at " + AppDomain.CurrentDomain.BaseDirectory + "ConfigMgrUsageData. " + Environment.NewLine + Environment.NewLine + " Copy the folder '" + AppDomain.CurrentDomain.BaseDirectory + "' and all its contents to a computer that Is connected to the internet then execute the ConfigMgr Updating Utility from that directory on the internet connected computer to download the availible updates And patches for Configuration Manger.")
            ArgumentString = "-prepare -usagedatadest """ + AppDomain.CurrentDomain.BaseDirectory + "ConfigMgrUsageData\Usagedata.cab"""
            ExecProcess((AppDomain.CurrentDomain.BaseDirectory + "ServiceConnectionTool\ServiceConnectionTool.exe"), ArgumentString, "", LogName)
            ' ExecProcess has already waited for its own child. This loop also waits for any other
            ' process with the tool's name to end before the next step.
            While CheckProcess("ServiceConnectionTool") = True
            End While
            ArgumentString = "-export -dest """ + AppDomain.CurrentDomain.BaseDirectory + "ConfigMgrUsageData\UsageData.csv"""
            ExecProcess((AppDomain.CurrentDomain.BaseDirectory + "ServiceConnectionTool\ServiceConnectionTool.exe"), ArgumentString, Message, LogName)
            While CheckProcess("ServiceConnectionTool") = True
            End While
            Dim Doit As Integer = MessageBox.Show(Message, "Finished", MessageBoxButtons.YesNo)
            ' MessageBox.Show returns DialogResult.Yes, whose value equals vbYes. Passing a folder
            ' path to Process.Start opens that folder.
            If Doit = vbYes Then
                System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory)
            End If
        ElseIf OfflineUpdating.DownloadFromInternet.Checked = True Then     'download the Config Mgr Update Packs
            LogName = "DownloadFromInternet"
            If My.Computer.FileSystem.DirectoryExists(AppDomain.CurrentDomain.BaseDirectory + "ConfigMgrUpdatePacks") = True Then
                ' An earlier download is kept by renaming its folder with the timestamp suffix, so
                ' the new download starts in an empty folder and folder size and newest-file
                ' results reflect only this run.
                My.Computer.FileSystem.RenameDirectory(AppDomain.CurrentDomain.BaseDirectory + "ConfigMgrUpdatePacks", "ConfigMgrUpdatePacks-" + TimeStamp)
            End If
            My.Computer.FileSystem.CreateDirectory(AppDomain.CurrentDomain.BaseDirectory + "ConfigMgrUpdatePacks")
            Dim Message = ("Copy the entire " + AppDomain.CurrentDomain.BaseDirectory + "folder to the CAS or Standalone Primary Site, then execute the ConfigMgr Updating Utility again from that directory on the Site Server you copy it to. ")
            ExecuteStatement.Text = "Downloading Update Packs. This can take quit a while depending on the number of updates and internet connection speed. and will appear unresponsive until it completes. Please be patient..."
            ' When v1511_1602 is checked, the usage data source is the cab file itself and no
            ' download switch is added. Otherwise the folder is passed along with DownloadSwitch.
            If OfflineUpdating.v1511_1602.Checked = True Then
                ArgumentString = "-connect -usagedatasrc """ + AppDomain.CurrentDomain.BaseDirectory + "ConfigMgrUsageData\UsageData.cab"" -updatepackdest """ + AppDomain.CurrentDomain.BaseDirectory + "ConfigMgrUpdatePacks"""
            Else
                ArgumentString = "-connect " + DownloadSwitch + " -usagedatasrc """ + AppDomain.CurrentDomain.BaseDirectory + "ConfigMgrUsageData"" -updatepackdest """ + AppDomain.CurrentDomain.BaseDirectory + "ConfigMgrUpdatePacks"""
            End If
            ToolProcess.StartInfo.FileName = AppDomain.CurrentDomain.BaseDirectory + "ServiceConnectionTool\ServiceConnectionTool.exe"
            ToolProcess.StartInfo.Arguments = ArgumentString
            ToolProcess.StartInfo.WindowStyle = ProcessWindowStyle.Minimized
            ' ToolProcess is started without waiting, so this thread can poll for the manifest and
            ' report progress while the tool downloads.
            ToolProcess.Start()
            Thread.Sleep(1000)

' Top is the polling point. The Else branch below jumps back here every 100 ms until the tool
' writes its manifest cab to the local Temp folder, or exits without it.
Top:        If System.IO.File.Exists(LocalAppData + "\Temp\ConfigMgr.Update.Manifest.cab") = True Then
                DmanifestCount += 1          'if Manifest.xml is present after the first download, add to the file count to make it a higher number than below
                Dim ofp = AppDomain.CurrentDomain.BaseDirectory + "ManifestDir\Manifest.xml"
                Dim nfp = AppDomain.CurrentDomain.BaseDirectory + "ConfigMgrUpdatePacks\DManifest.xml"
                ' Shell32 treats the cab as a folder, so its items can be copied out through
                ' NameSpace and CopyHere without a separate extraction library.
                Dim objShell As New Shell32.Shell, objCopyFrom As Shell32.Folder, objCopyTo As Shell32.Folder, objFolderItem As Object
                If ParsingUsingXmlDocumentReader.FileFolderExists(AppDomain.CurrentDomain.BaseDirectory + "ManifestDir") Then
                    ' cmd.exe is awaited, so RmDir has finished before the folder is created again.
                    System.Diagnostics.Process.Start("cmd.exe", "/c RmDir """ + AppDomain.CurrentDomain.BaseDirectory + "ManifestDir"" /s /q").WaitForExit()
                    ' The pauses after RmDir and before NameSpace give the file system time to
                    ' settle before the folder is reused.
                    Pause(600)
                    System.IO.Directory.CreateDirectory(AppDomain.CurrentDomain.BaseDirectory + "ManifestDir")
                Else
                    System.IO.Directory.CreateDirectory(AppDomain.CurrentDomain.BaseDirectory + "ManifestDir")
                End If
                Pause(1200)
                objCopyTo = objShell.NameSpace(AppDomain.CurrentDomain.BaseDirectory + "ManifestDir")
                objCopyFrom = objShell.NameSpace(LocalAppData + "\Temp\ConfigMgr.Update.Manifest.cab")
                For Each objFolderItem In objCopyFrom.Items
                    If (objFolderItem.name = "Manifest") = True Then
                        ' Option value 20 combines the shell's no-progress-dialog (4) and
                        ' yes-to-all (16) flags, so the extraction shows no prompts. The Manifest
                        ' item lands as ManifestDir\Manifest.xml, the path held in ofp.
                        objCopyTo.CopyHere(objFolderItem, 20)
                    End If
                Next
                ' The shell may still be extracting when CopyHere returns, so the copy waits for the file.
                While Not System.IO.File.Exists(ofp) AndAlso CheckProcess("ServiceConnectionTool")
                    Application.DoEvents()
                End While
                ' The manifest is copied into the update-pack folder as DManifest.xml, which is
                ' later passed to GetContentUrl.
                My.Computer.FileSystem.CopyFile(ofp, nfp, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.UICancelOption.DoNothing)
                ' This loop is the progress display for the whole download and ends only when no
                ' process with the tool's name remains. Each pass re-extracts the manifest if it
                ' has disappeared, then updates the three labels.
                While Process.GetProcessesByName("ServiceConnectionTool").Count > 0
                    If ParsingUsingXmlDocumentReader.FileFolderExists(AppDomain.CurrentDomain.BaseDirectory + "ManifestDir\Manifest.xml") = True Then        'check to see if the Manifest.xml file is available. If not, extract it again.
                    Else
                        For Each objFolderItem In objCopyFrom.Items
                            If (objFolderItem.name = "Manifest") = True Then
                                objCopyTo.CopyHere(objFolderItem, 20)
                            End If

                        Next
                        ' The shell may still be extracting when CopyHere returns, so the copy waits for the file.
                        While Not System.IO.File.Exists(ofp) AndAlso CheckProcess("ServiceConnectionTool")
                            Application.DoEvents()
                        End While
                        My.Computer.FileSystem.CopyFile(ofp, nfp, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.UICancelOption.DoNothing)
                    End If

                    ExecuteStatement.Text = "Downloading Update Packs. This can take quit a while depending on the number of updates and internet connection speed. and will appear unresponsive until it completes. Please be patient..."
                    ExecuteStatement.Refresh()
                    Application.DoEvents()
                    Pause(60)
                    ' Bytes are divided by 1024 and rounded with Math.Round's default to-even
                    ' rule. 1,536 bytes shows as "2KB", 2,560 bytes also shows as "2KB", and N0
                    ' adds group separators, as in "5,120KB".
                    DownloadSize.Text = "Download Size = " + Round(GetFolderSize(AppDomain.CurrentDomain.BaseDirectory + "ConfigMgrUpdatePacks") / 1024).ToString("N0") + "KB"
                    DownloadSize.Refresh()
                    Dim CurrentFile As String = NewestFileInFolder((AppDomain.CurrentDomain.BaseDirectory + "ConfigMgrUpdatePacks"), "*.cab")
                    ' The name of the newest .cab in the update-pack folder, along with the
                    ' DManifest.xml path, goes to ParsingUsingXmlDocumentReader.GetContentUrl, and
                    ' its result is shown as the current download.
                    Dim CurrentlyDownloadingFile As String = ParsingUsingXmlDocumentReader.GetContentUrl(CurrentFile, nfp)
                    CurrentDownload.Text = ("Currently Downloading: " + CurrentlyDownloadingFile)
                    CurrentDownload.Refresh()
                End While
            Else
                ' While waiting for the cab, DoEvents keeps the form responsive between 100 ms
                ' sleeps.
                Application.DoEvents()
                Thread.Sleep(100)
                ' A tool that has ended without the manifest cab will not write it any more.
                If ToolProcess.HasExited AndAlso Not System.IO.File.Exists(LocalAppData + "\Temp\ConfigMgr.Update.Manifest.cab") Then
                    MessageBox.Show("ServiceConnectionTool ended without downloading the update manifest.", "Download failed", MessageBoxButtons.OK)
                    GoTo Bottom
                End If
                GoTo Top
            End If
            Dim Doit As Integer = MessageBox.Show(Message, "Finished", MessageBoxButtons.YesNo)
            If Doit = vbYes Then
                System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory)
            End If
        ElseIf OfflineUpdating.ImportUpdates.Checked = True Then
            LogName = "ImportUpdates"
            ExecuteStatement.Text = "Importing updates into the console. This can take a while, Please be patient..."
            Dim Message = ("Import has completed, it can take 30-90 minutes to process in the site server and show up in the console. Please be patient. You may also need to close and reopen the console ")
            ArgumentString = "-import -updatepacksrc """ + AppDomain.CurrentDomain.BaseDirectory + "ConfigMgrUpdatePacks"""
            ' RunProcess is an Async Sub, so it returns at its first Await and does not hold this
            ' thread. The loop below does the waiting.
            RunProcess((AppDomain.CurrentDomain.BaseDirectory + "ServiceConnectionTool\ServiceConnectionTool.exe"), ArgumentString)
            While CheckProcess("ServiceConnectionTool") = True
            End While
            MessageBox.Show(Message, "Finished", MessageBoxButtons.OK)
        Else
            If DmanifestCount < 10000000 Then
                GoTo Top
            Else : GoTo Bottom
            End If
        End If
' Every branch, including the failure path from the download wait, ends here by closing
' OfflineUpdating.
Bottom:     OfflineUpdating.Close()
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If Process.GetProcessesByName("ServiceConnectionTool").Count > 0 Then
            Dim Tools = Process.GetProcessesByName("ServiceConnectionTool")
            For processindex1 = 0 To (Tools.Count - 1)
                ' CloseMainWindow asks each running instance of the tool to close through its main
                ' window rather than killing it. Application.Exit then follows without waiting for
                ' them to end.
                Tools(processindex1).CloseMainWindow()
            Next
        End If
        Application.Exit()
    End Sub
    Private Async Sub RunProcess(Proc As String, arg As String)
        Dim delProc = Start(Proc, arg)
        ' WaitForExit runs on a thread-pool thread through Task.Run, so the caller's thread is not
        ' blocked while the process runs.
        Await Task.Run(Sub() delProc.WaitForExit())
    End Sub
End Class
