' Stand-in for Microsoft's ServiceConnectionTool.exe, which talks to the site and to Microsoft's
' cloud. It does the four steps on files: -prepare and -export make and read the usage data cab,
' -connect takes the update packs from the folder named by CONFIGMGR_UPDATE_SOURCE in place of
' the internet, and -import hands them to the site's EasySetupPayload folder. Cabs are made and
' unpacked with Debian's gcab; file names match case-insensitively, as on Windows.
Module ServiceConnectionTool
    Const ManifestCab = "ConfigMgr.Update.Manifest.cab"

    Function Main(args As String()) As Integer
        Try
            Select Case args(0).ToLowerInvariant()
                Case "-prepare" : Prepare(Argument(args, "-usagedatadest"))
                Case "-export" : Export(Argument(args, "-dest"))
                Case "-connect" : Connect(args, Argument(args, "-usagedatasrc"), Argument(args, "-updatepackdest"))
                Case "-import" : Import(Argument(args, "-updatepacksrc"))
                Case Else : Throw New ArgumentException("Unknown step " + args(0))
            End Select
            Return 0
        Catch ex As Exception
            Console.WriteLine("Error: " + ex.Message)
            Return 1
        End Try
    End Function

    ''' <summary>The path after the named switch, with Windows' separators made local.</summary>
    Function Argument(args As String(), name As String) As String
        Dim index = Array.FindIndex(args, Function(a) a.Equals(name, StringComparison.OrdinalIgnoreCase))
        If index < 0 OrElse index + 1 >= args.Length Then Throw New ArgumentException("Missing " + name)
        Return args(index + 1).Replace("\"c, Path.DirectorySeparatorChar)
    End Function

    ''' <summary>The existing file or folder whose path matches ignoring case, or Nothing.</summary>
    Function Find(target As String) As String
        If File.Exists(target) OrElse Directory.Exists(target) Then Return target
        Dim parent = Path.GetDirectoryName(target.TrimEnd(Path.DirectorySeparatorChar))
        If String.IsNullOrEmpty(parent) Then Return Nothing
        parent = Find(parent)
        If parent Is Nothing OrElse Not Directory.Exists(parent) Then Return Nothing
        Return Directory.GetFileSystemEntries(parent).FirstOrDefault(Function(e) Path.GetFileName(e).Equals(Path.GetFileName(target.TrimEnd(Path.DirectorySeparatorChar)), StringComparison.OrdinalIgnoreCase))
    End Function

    Function Need(target As String, what As String) As String
        Dim found = Find(target)
        If found Is Nothing Then Throw New FileNotFoundException(what + " not found: " + target)
        Return found
    End Function

    ''' <summary>The site's folder: the SMS_EXECUTIVE ImagePath less its last three segments.</summary>
    Function SiteFolder() As String
        Dim imagePath As String = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\System\CurrentControlSet\Services\SMS_EXECUTIVE", "ImagePath", Nothing)
        If String.IsNullOrEmpty(imagePath) Then Throw New InvalidOperationException("This computer is no site server: SMS_EXECUTIVE has no ImagePath")
        Dim parts = imagePath.Replace("""", "").Split("\"c)
        Return String.Join(Path.DirectorySeparatorChar, parts.Take(parts.Length - 3))
    End Function

    Function Gcab(arguments As String) As String
        Dim startInfo As New ProcessStartInfo("gcab", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p = Process.Start(startInfo)
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New IOException("gcab " + arguments + " failed")
            Return output
        End Using
    End Function

    Function NewWorkFolder() As String
        Dim work = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(work)
        Return work
    End Function

    ''' <summary>Packs the file into a new cab, written whole before it takes the cab's name.</summary>
    Sub MakeCab(cab As String, file As String)
        Directory.CreateDirectory(Path.GetDirectoryName(cab))
        Dim unfinished = cab + ".partial"
        Gcab("-c -z -n """ + unfinished + """ """ + file + """")
        IO.File.Delete(cab)
        IO.File.Move(unfinished, cab)
    End Sub

    ''' <summary>Unpacks the cab and returns the path of the named file in it.</summary>
    Function FromCab(cab As String, name As String) As String
        Dim work = NewWorkFolder()
        Gcab("-x -C """ + work + """ """ + cab + """")
        Return Need(Path.Combine(work, name), name + " in " + cab)
    End Function

    Sub Prepare(cab As String)
        Dim site = SiteFolder()
        Dim siteFiles = If(Directory.Exists(site), Directory.GetFiles(site, "*", SearchOption.AllDirectories).Length, 0)
        Dim csv = Path.Combine(NewWorkFolder(), "UsageData.csv")
        ' The real -prepare gathers the site's usage data. This stub writes only five rows into
        ' the CSV: the machine name, the site folder, a file count and the time.
        File.WriteAllLines(csv, {"Name,Value", "SiteServer," + Environment.MachineName, "SiteFolder," + site,
                                 "SiteFiles," + siteFiles.ToString(), "Prepared," + DateTime.UtcNow.ToString("s")})
        MakeCab(cab, csv)
        Console.WriteLine("Prepared usage data " + cab)
    End Sub

    Sub Export(csv As String)
        Dim cab = Need(Path.Combine(Path.GetDirectoryName(csv), "UsageData.cab"), "Usage data cab")
        File.Copy(FromCab(cab, "UsageData.csv"), csv, True)
        Console.WriteLine("Exported usage data " + csv)
    End Sub

    Sub Connect(args As String(), usage As String, dest As String)
        usage = Need(usage, "Usage data")
        If Directory.Exists(usage) AndAlso Directory.GetFiles(usage, "*.cab").Length = 0 Then Throw New FileNotFoundException("No usage data cab in " + usage)
        Dim source = Environment.GetEnvironmentVariable("CONFIGMGR_UPDATE_SOURCE")
        If String.IsNullOrEmpty(source) OrElse Not Directory.Exists(source) Then Throw New DirectoryNotFoundException("CONFIGMGR_UPDATE_SOURCE names no folder of update packs")
        Dim packs = Directory.GetFiles(source, "*.cab").OrderBy(Function(p) p).ToArray()
        ' This stub only prints the download switch and takes every cab in the source folder
        ' whatever the switch. The real tool's -downloadall, -downloadhotfix and
        ' -downloadsiteversion decide which updates it fetches.
        Dim switch = If(args.FirstOrDefault(Function(a) a.StartsWith("-download", StringComparison.OrdinalIgnoreCase)), "no download switch")
        Console.WriteLine("Connected with " + switch + ": " + packs.Length.ToString() + " update packs in " + source)

        Dim manifest = New XElement("ConfigurationManagerUpdates",
            packs.Select(Function(p) New XElement("ConfigurationManagerUpdate", New XElement("Manifest",
                New XElement("Binaries", New XElement("Binary", New XAttribute("Guid", PackGuid(p)))),
                New XElement("Content", New XAttribute("ContentUrl", New Uri(p).AbsoluteUri))))))
        Dim xml = Path.Combine(NewWorkFolder(), "Manifest.xml")
        manifest.Save(xml)
        MakeCab(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Temp", ManifestCab), xml)
        MakeCab(Path.Combine(dest, ManifestCab), xml)
        Console.WriteLine("Downloaded " + ManifestCab)

        For Each pack In packs
            ' Each pack is written anew, as a download is, so that its write time is now.
            Threading.Thread.Sleep(2000)
            Using reader = File.OpenRead(pack), writer = File.Create(Path.Combine(dest, Path.GetFileName(pack)))
                reader.CopyTo(writer)
            End Using
            Console.WriteLine("Downloaded " + Path.GetFileName(pack))
        Next
    End Sub

    Function PackGuid(pack As String) As String
        Using md5 = Security.Cryptography.MD5.Create(), stream = File.OpenRead(pack)
            Return New Guid(md5.ComputeHash(stream)).ToString()
        End Using
    End Function

    Sub Import(source As String)
        source = Need(source, "Update pack folder")
        Dim cab = Need(Path.Combine(source, ManifestCab), "Update manifest")
        Dim names = XDocument.Load(FromCab(cab, "Manifest.xml")).Descendants("Content").Select(Function(c) c.Attribute("ContentUrl").Value.Split("/"c).Last())
        Dim packs = names.Select(Function(n) Need(Path.Combine(source, n), "Update pack")).ToList()
        Dim payload = Path.Combine(SiteFolder(), "EasySetupPayload")
        Directory.CreateDirectory(payload)
        For Each file In packs.Append(cab)
            IO.File.Copy(file, Path.Combine(payload, Path.GetFileName(file)), True)
        Next
        Console.WriteLine("Imported " + packs.Count.ToString() + " update packs into " + payload)
    End Sub
End Module
