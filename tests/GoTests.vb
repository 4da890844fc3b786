''' <summary>
''' Clicks the main form's Go button for each update step, using the ServiceConnectionTool kept
''' beside the program, and checks what the run leaves behind. Each test first makes the computer a
''' client or a site server, which also clears what earlier runs left. It then builds the update
''' packs and usage data the tool needs and runs the form on its own UI thread. Answering clicks Go
''' and, while that click runs, answers the boxes the run raises by their caption. Afterwards the
''' tests check the folders beside the program, the site's EasySetupPayload folder and the process
''' list.
''' </summary>
Public Class GoTests
    Const Tool = "ServiceConnectionTool"

    ''' <summary>Usage data as an export leaves it beside the program.</summary>
    Sub MakeUsageData()
        Directory.CreateDirectory(InFolder("ConfigMgrUsageData"))
        ' Any bytes do here, because -connect only checks that the folder holds a file matching
        ' *.cab.
        File.WriteAllText(InFolder("ConfigMgrUsageData/Usagedata.cab"), "usage data")
    End Sub

    <Fact>
    Sub ExportLeavesUsageDataAndToolBesideTheProgram()
        SiteServer()
        ' Deleting the config and the log first lets the asserts below show that the run put the
        ' config back and started a fresh log.
        File.Delete(InFolder(Tool + "/" + Tool + ".exe.config"))
        File.Delete(InFolder("ExportUpdateCab.log"))
        OnUiThread(Sub()
                       Dim form = MainForm()
                       Assert.True(Answering("Finished", "No", AddressOf form.GoButton.PerformClick), "answered")
                       Assert.True(form.IsDisposed, "disposed")
                       ExecutingWindow().Close()
                   End Sub)
        Assert.True(File.Exists(InFolder(Tool + "/" + Tool + ".exe.config")))
        Assert.True(File.Exists(InFolder("ConfigMgrUsageData/Usagedata.cab")))
        ' SiteServer sets ImagePath to Site\bin\x64\smsexec.exe. Dropping its last three segments
        ' gives Site again, so -prepare writes SiteFolder,Site into the CSV that -export brings
        ' out.
        Assert.Contains("SiteFolder," + Site, File.ReadAllText(InFolder("ConfigMgrUsageData/UsageData.csv")))
        ' The tool prints one line for -prepare and one for -export, so two lines mean both steps
        ' ran and their output reached the log.
        Assert.Equal(2, File.ReadAllLines(InFolder("ExportUpdateCab.log")).Length)
    End Sub

    <Fact>
    Sub DownloadShowsThePackItCopiesAndKeepsTheManifest()
        Client()
        Dim urls = MakePacks("one.cab", "two.cab")
        MakeUsageData()
        Directory.CreateDirectory(InFolder("ConfigMgrUpdatePacks"))
        Directory.CreateDirectory(InFolder("ManifestDir"))
        Dim shown = ""
        OnUiThread(Sub()
                       Dim form = MainForm()
                       form.downloadall.Checked = True
                       Assert.True(Answering("Finished", "No", AddressOf form.GoButton.PerformClick))
                       shown = ExecutingWindow().CurrentDownload.Text
                       ExecutingWindow().Close()
                   End Sub)
        ' After the prefix is stripped, the label's text must be one of the file URIs that
        ' MakePacks returned.
        Assert.Contains(shown.Replace("Currently Downloading: ", ""), urls)
        Assert.True(File.Exists(InFolder("ConfigMgrUpdatePacks/DManifest.xml")))
        Assert.True(File.Exists(InFolder("ConfigMgrUpdatePacks/two.cab")))
        Assert.Single(Directory.GetDirectories(Folder, "ConfigMgrUpdatePacks-*"))
    End Sub

    <Fact>
    Sub DownloadEndsWhenTheToolFailsBeforeTheManifest()
        Client()
        MakePacks("one.cab")
        ' Without usage data beside the program the tool refuses to connect.
        OnUiThread(Sub()
                       Dim form = MainForm()
                       ' The tool exits with 1 before it writes anything, and the run is expected
                       ' to end in a Download failed box, not a Finished one.
                       Assert.True(Answering("Download failed", "OK", AddressOf form.GoButton.PerformClick))
                       Assert.True(form.IsDisposed, "disposed")
                       ExecutingWindow().Close()
                   End Sub)
        Assert.False(File.Exists(InFolder("ConfigMgrUpdatePacks/one.cab")))
    End Sub

    <Fact>
    Sub CancelStopsTheToolAndClosesTheWindows()
        Client()
        MakePacks("one.cab", "two.cab", "three.cab")
        MakeUsageData()
        OnUiThread(Sub()
                       Dim form = MainForm()
                       ' Mono's DoEvents drops the quit that Application.Exit posts, so the download
                       ' goes on to its "Finished" box, which Windows would skip.
                       Answering("Finished", "No", Sub() Assert.True(Answering("Executing", "Cancel", AddressOf form.GoButton.PerformClick,
                                                                                Function() File.Exists(InFolder("ConfigMgrUpdatePacks/one.cab")))))
                       Assert.Empty(Windows.Forms.Application.OpenForms)
                   End Sub)
        ' The inner Answering clicks Cancel only once one.cab has arrived. The tool sleeps 2
        ' seconds before each pack, so three.cab, due about 4 seconds later, appears only if the
        ' tool outlives the cancel.
        Assert.Empty(Process.GetProcessesByName(Tool))
        Assert.False(File.Exists(InFolder("ConfigMgrUpdatePacks/three.cab")))
    End Sub

    <Fact>
    Sub ImportHandsThePacksToTheSiteOnceTheToolIsDone()
        SiteServer()
        MakePacks("one.cab")
        MakeUsageData()
        ' Running -connect directly fills ConfigMgrUpdatePacks with one.cab and the manifest cab.
        ' That folder being there is what makes the form start in ImportUpdates.
        Process.Start(InFolder(Tool + "/" + Tool + ".exe"), "-connect -usagedatasrc " + InFolder("ConfigMgrUsageData") + " -updatepackdest " + InFolder("ConfigMgrUpdatePacks")).WaitForExit()
        Dim toolGone = False
        OnUiThread(Sub()
                       Dim form = MainForm()
                       Assert.True(form.ImportUpdates.Checked)
                       Assert.True(Answering("Finished", "OK", AddressOf form.GoButton.PerformClick,
                                             Function()
                                                 ' This is checked when the Finished box shows, so it
                                                 ' proves the tool had exited before the program
                                                 ' reported the end. Returning True lets the box be
                                                 ' answered at once.
                                                 toolGone = Process.GetProcessesByName(Tool).Length = 0
                                                 Return True
                                             End Function))
                       ExecutingWindow().Close()
                   End Sub)
        Assert.True(toolGone, "gone")
        ' -import copies each pack named in the manifest, and the manifest cab itself, into the
        ' site's EasySetupPayload folder.
        Assert.True(File.Exists(Path.Combine(Site, "EasySetupPayload", "one.cab")))
    End Sub
End Class
