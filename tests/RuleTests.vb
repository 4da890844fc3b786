''' <summary>
''' Tests the program's helper rules without opening any window: the ContentUrl lookup in a
''' manifest, the folder check, folder sizes, logging of long process output and the pick of the
''' newest file. Each test has its own scratch folder under the temp path, since xUnit makes a new
''' instance of the class for every test.
''' </summary>
Public Class RuleTests
    ReadOnly Scratch As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Sub New()
        Directory.CreateDirectory(Scratch)
    End Sub

    ''' <summary>
    ''' Writes DManifest.xml with one update for each URL, each under a fresh GUID, in the same
    ''' element shape as the tool's manifest.
    ''' </summary>
    Function Manifest(ParamArray urls As String()) As String
        Dim file = Path.Combine(Scratch, "DManifest.xml")
        IO.File.WriteAllText(file, "<ConfigurationManagerUpdates>" + String.Concat(urls.Select(Function(u) "<ConfigurationManagerUpdate><Manifest><Binaries><Binary Guid=""" + Guid.NewGuid().ToString() + """/></Binaries><Content ContentUrl=""" + u + """/></Manifest></ConfigurationManagerUpdate>")) + "</ConfigurationManagerUpdates>")
        Return file
    End Function

    <Fact>
    Sub ContentUrlIsFoundByTheFileNameAfterTheLastSlash()
        ' The name is matched against the text after the last slash of each ContentUrl. A name
        ' found nowhere gives an empty string, not Nothing.
        Dim file = Manifest("http://site/a/Updates.cab", "http://site/b/Other.cab")
        Assert.Equal("http://site/b/Other.cab", ParsingUsingXmlDocumentReader.GetContentUrl("Other.cab", file))
        Assert.Equal("", ParsingUsingXmlDocumentReader.GetContentUrl("Missing.cab", file))
    End Sub

    <Fact>
    Sub LastContentUrlWithTheNameWins()
        ' Both URLs end in Updates.cab, and the later one in document order is returned.
        Assert.Equal("http://second/Updates.cab", ParsingUsingXmlDocumentReader.GetContentUrl("Updates.cab", Manifest("http://first/Updates.cab", "http://second/Updates.cab")))
    End Sub

    <Fact>
    Sub MissingManifestGivesEmptyUrl()
        Assert.Equal("", ParsingUsingXmlDocumentReader.GetContentUrl("Updates.cab", Path.Combine(Scratch, "none.xml")))
    End Sub

    <Fact>
    Sub FileFolderExistsForFoldersOnly()
        Assert.True(ParsingUsingXmlDocumentReader.FileFolderExists(Scratch))
        Assert.False(ParsingUsingXmlDocumentReader.FileFolderExists(Path.Combine(Scratch, "missing")))
        ' An empty path counts as no folder instead of throwing.
        Assert.False(ParsingUsingXmlDocumentReader.FileFolderExists(""))
    End Sub

    <Fact>
    Sub FolderSizeCountsSubFolders()
        Directory.CreateDirectory(Path.Combine(Scratch, "sub"))
        ' VB array bounds are upper indexes, so New Byte(999) is 1000 bytes and New Byte(499) is
        ' 500. That gives 1500 with the subfolder, 1000 without it, and 0 for a missing folder.
        File.WriteAllBytes(Path.Combine(Scratch, "a.cab"), New Byte(999) {})
        File.WriteAllBytes(Path.Combine(Scratch, "sub", "b.cab"), New Byte(499) {})
        Dim executing As New Executing()
        Assert.Equal(1500L, executing.GetFolderSize(Scratch))
        Assert.Equal(1000L, executing.GetFolderSize(Scratch, False))
        Assert.Equal(0L, executing.GetFolderSize(Path.Combine(Scratch, "missing")))
    End Sub

    <Fact>
    Sub OutputBeyondWhatThePipeHoldsIsLoggedWhole()
        Dim log = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LongOutput.log")
        File.Delete(log)
        Dim executing As New Executing()
        ' seq writes some 110 KB, as a verbose tool run may.
        Assert.True(Tasks.Task.Run(Function() executing.ExecProcess("seq", "20000", "", "LongOutput")).Wait(TimeSpan.FromMinutes(1)), "returned")
        Assert.Equal(20000, File.ReadAllLines(log).Length)
    End Sub

    <Fact>
    Sub NewestFileIsTheLastWrittenMatchingFile()
        Directory.CreateDirectory(Path.Combine(Scratch, "sub"))
        For Each name In {"old.cab", "sub/new.cab", "newer.txt"}
            File.WriteAllText(Path.Combine(Scratch, name), name)
        Next
        File.SetLastWriteTime(Path.Combine(Scratch, "old.cab"), DateTime.Now.AddMinutes(-2))
        File.SetLastWriteTime(Path.Combine(Scratch, "sub/new.cab"), DateTime.Now.AddMinutes(-1))
        ' newer.txt is the newest file but does not match *.cab, and sub/new.cab is a minute newer
        ' than old.cab. So the search goes into subfolders and returns only the file name.
        Assert.Equal("new.cab", New Executing().NewestFileInFolder(Scratch, "*.cab"))
    End Sub
End Class
