''' <summary>
''' Checks the mode the main form starts in, how each update step sets the path label, the path box
''' and the Go button's text, and what the Browse button does with the chosen folder. Each test sets
''' up the computer first, as a client or a site server, and shows and closes the form on its own UI
''' thread.
''' </summary>
Public Class MainWindowTests

    ''' <summary>
    ''' A client starts in download mode. A site with ConfigMgrUpdatePacks beside the program starts
    ''' in import mode, and a site without that folder starts in export mode.
    ''' </summary>
    <Theory>
    <InlineData("client", "DownloadFromInternet", "Path where to save ConfigMgr update packs:", "ConfigMgrUpdatePacks", "Download Updates")>
    <InlineData("site with packs", "ImportUpdates", "Path where ConfigMgr update packs are located:", "ConfigMgrUpdatePacks", "Import Updates")>
    <InlineData("site", "ExportUpdateCAB", "Path to export ConfigMgr usage data cab to:", "ConfigMgrUsageData", "Export Usage")>
    Sub StartUpModeFollowsTheComputer(computer As String, mode As String, label As String, folderName As String, goText As String)
        If computer = "client" Then Client() Else SiteServer()
        ' SiteServer has just deleted the ConfigMgr* folders, so only this row has the pack
        ' folder.
        If computer = "site with packs" Then Directory.CreateDirectory(InFolder("ConfigMgrUpdatePacks"))
        OnUiThread(Sub()
                       Dim form = MainForm()
                       ' Exactly one radio button in UpdateStep may be checked, and its name is
                       ' the expected mode.
                       Assert.True(form.UpdateStep.Controls.OfType(Of Windows.Forms.RadioButton)().Single(Function(r) r.Checked).Name = mode)
                       Assert.Equal(label, form.PathLabel.Text)
                       Assert.Equal(InFolder(folderName), form.PathToUse.Text)
                       Assert.Equal(goText, form.GoButton.Text)
                       ' With Site at /tmp/ConfigMgrOfflineUpdating.Tests/site the text is
                       ' \tmp\ConfigMgrOfflineUpdating.Tests\site\cd.latest\SMSSETUP\TOOLS\ServiceConnectionTool.
                       ' A client has no site, so its text starts at the backslash.
                       Assert.Equal(If(computer = "client", "", Site.Replace("/", "\")) + "\cd.latest\SMSSETUP\TOOLS\ServiceConnectionTool", form.ServicingPath.Text)
                       ' The stand-in tool beside the program is version 5.0.8540.
                       Assert.True(form.LaterThan1702.Enabled)
                       form.Close()
                   End Sub)
    End Sub

    <Fact>
    Sub EachUpdateStepSetsLabelPathAndButton()
        SiteServer()
        OnUiThread(Sub()
                       Dim form = MainForm()
                       ' Every switch of step on the same form resets the path box to that step's
                       ' default folder beside the program.
                       form.ImportUpdates.Checked = True
                       Assert.Equal({"Path where ConfigMgr update packs are located:", InFolder("ConfigMgrUpdatePacks"), "Import Updates"}, {form.PathLabel.Text, form.PathToUse.Text, form.GoButton.Text})
                       form.DownloadFromInternet.Checked = True
                       Assert.Equal({"Path where to save ConfigMgr update packs:", InFolder("ConfigMgrUpdatePacks"), "Download Updates"}, {form.PathLabel.Text, form.PathToUse.Text, form.GoButton.Text})
                       form.ExportUpdateCAB.Checked = True
                       Assert.Equal({"Path to export ConfigMgr usage data cab to:", InFolder("ConfigMgrUsageData"), "Export Usage"}, {form.PathLabel.Text, form.PathToUse.Text, form.GoButton.Text})
                       form.Close()
                   End Sub)
    End Sub

    <Fact>
    Sub BrowsePutsTheChosenFolderIntoThePathBox()
        Client()
        Dim chosen = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        OnUiThread(Sub()
                       Dim form = MainForm()
                       form.FolderBrowserDialog1.SelectedPath = chosen
                       ' Cancel keeps the default path even though SelectedPath was set
                       ' beforehand. OK then copies SelectedPath into the box.
                       Assert.True(Answering("Browse For Folder", "Cancel", AddressOf form.Browse.PerformClick))
                       Assert.Equal(InFolder("ConfigMgrUpdatePacks"), form.PathToUse.Text)
                       Assert.True(Answering("Browse For Folder", "OK", AddressOf form.Browse.PerformClick))
                       Assert.Equal(chosen, form.PathToUse.Text)
                       form.Close()
                   End Sub)
    End Sub
End Class
