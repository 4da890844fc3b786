''' <summary>
''' Sets up the computer that the program runs on (registry value, site, program folder), and
''' drives the program's own forms as My.Application joins them, each test on a UI thread of its
''' own.
''' </summary>
Module Program
    ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "ConfigMgrOfflineUpdating.Tests")
    Public ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Site As String = Path.Combine(Work, "site")
    Public ReadOnly Packs As String = Path.Combine(Work, "packs")
    Const ServiceKey = "System\CurrentControlSet\Services\SMS_EXECUTIVE"

    Sub New()
        ' Mono keeps HKLM in files under MONO_REGISTRY_PATH: the tests keep theirs apart.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Work, "registry"))
        Environment.SetEnvironmentVariable("CONFIGMGR_UPDATE_SOURCE", Packs)
        ' An exception in a form's handler fails the test, instead of waiting in Mono's dialog.
        AddHandler Windows.Forms.Application.ThreadException, Sub(sender, e) ExceptionDispatchInfo.Capture(e.Exception).Throw()
    End Sub

    Function InFolder(name As String) As String
        Return Path.Combine(Folder, name)
    End Function

    ''' <summary>An internet-connected computer: no site registry value.</summary>
    Sub Client()
        Dim key = Registry.LocalMachine.CreateSubKey(ServiceKey)
        key.DeleteValue("ImagePath", False)
        key.Flush()
        Reset()
    End Sub

    ''' <summary>A site server whose ImagePath names the test site, with the tool in cd.latest.</summary>
    Sub SiteServer()
        Dim key = Registry.LocalMachine.CreateSubKey(ServiceKey)
        key.SetValue("ImagePath", Site.Replace("/", "\") + "\bin\x64\smsexec.exe")
        ' The stand-in tool reads the value from Mono's files.
        key.Flush()
        Dim tools = Path.Combine(Site, "cd.latest", "SMSSETUP", "TOOLS", "ServiceConnectionTool")
        Directory.CreateDirectory(tools)
        For Each file In Directory.GetFiles(InFolder("ServiceConnectionTool"))
            IO.File.Copy(file, Path.Combine(tools, Path.GetFileName(file)), True)
        Next
        Reset()
    End Sub

    ''' <summary>Removes what earlier runs left beside the program and in the site.</summary>
    Sub Reset()
        For Each remains In Directory.GetDirectories(Folder, "ConfigMgr*").Concat(Directory.GetDirectories(Folder, "ManifestDir")).
                Append(Path.Combine(Site, "EasySetupPayload")).Append(Packs)
            If Directory.Exists(remains) Then Directory.Delete(remains, True)
        Next
        File.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Temp", "ConfigMgr.Update.Manifest.cab"))
    End Sub

    ''' <summary>Update packs on the internet, as the stand-in tool takes them.</summary>
    Function MakePacks(ParamArray names As String()) As String()
        Directory.CreateDirectory(Packs)
        For Each name In names
            File.WriteAllText(Path.Combine(Packs, name), name + " content")
        Next
        Return names.Select(Function(n) New Uri(Path.Combine(Packs, n)).AbsoluteUri).ToArray()
    End Function

    ''' <summary>Runs the body on a UI thread of its own, so that Application.Exit ends only its loop.</summary>
    Sub OnUiThread(body As Action)
        Dim failure As Exception = Nothing
        Dim thread As New Thread(Sub()
                                     Try
                                         body()
                                     Catch ex As Exception
                                         failure = ex
                                     End Try
                                 End Sub)
        thread.SetApartmentState(ApartmentState.STA)
        thread.IsBackground = True
        thread.Start()
        If Not thread.Join(TimeSpan.FromMinutes(2)) Then Throw New TimeoutException("The program's window is still busy")
        If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>The main form, loaded as at start-up.</summary>
    Function MainForm() As OfflineUpdating
        Dim form = Global.ConfigMgr_Offline_Updating.My.MyProject.Forms.OfflineUpdating
        form.Show()
        Return form
    End Function

    ''' <summary>The Executing window of this thread's program.</summary>
    Function ExecutingWindow() As Executing
        Return Global.ConfigMgr_Offline_Updating.My.MyProject.Forms.Executing
    End Function

    ''' <summary>
    ''' While the action runs, clicks the button with the given text on each window with the given
    ''' caption (a modal box is answered from inside its own loop) once ready, if given, says so,
    ''' and tells whether it clicked one.
    ''' </summary>
    Function Answering(caption As String, answer As String, action As Action, Optional ready As Func(Of Boolean) = Nothing) As Boolean
        Dim answered = False
        Dim timer As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each window In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().Where(Function(f) f.Text = caption).ToList()
                                       If ready IsNot Nothing AndAlso Not ready() Then Continue For
                                       answered = True
                                       window.Controls.OfType(Of Windows.Forms.Button)().First(Function(b) b.Text = answer).PerformClick()
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        Return answered
    End Function
End Module
