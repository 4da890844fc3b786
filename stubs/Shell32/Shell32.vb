' Stand-in for Windows' Shell32 COM library (the shell's folder objects), with only the members
' that Executing.vb calls: a .cab file opens as a folder the way Explorer shows it (Debian's gcab
' lists and extracts its files), and a directory takes files copied out of it.
Namespace Shell32

    Public Class Shell
        Public Function [NameSpace](vDir As Object) As Folder
            Return New Folder(vDir)
        End Function
    End Class

    Public Class Folder
        Friend ReadOnly Location As String

        Friend Sub New(vDir As String)
            Location = vDir.Replace("\"c, Path.DirectorySeparatorChar)
        End Sub

        Public Function Items() As List(Of FolderItem)
            Dim list As New List(Of FolderItem)
            For Each entry In Gcab("-t """ + Location + """").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                list.Add(New FolderItem(Me, entry))
            Next
            Return list
        End Function

        ''' <summary>
        ''' Extracts only that file of the cab into this folder. vOptions (the shell's dialog
        ''' flags) has nothing to show here.
        ''' </summary>
        Public Sub CopyHere(vItem As Object, Optional vOptions As Object = Nothing)
            Dim item As FolderItem = vItem
            Dim target = Path.Combine(Location, Path.GetFileName(item.Entry.Replace("\"c, "/"c)))
            Dim unpacked = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
            Directory.CreateDirectory(unpacked)
            Try
                Gcab("-x -C """ + unpacked + """ """ + item.Parent.Location + """")
                File.Copy(Path.Combine(unpacked, item.Entry.Replace("\"c, "/"c)), target, True)
            Finally
                Directory.Delete(unpacked, True)
            End Try
        End Sub

        Private Shared Function Gcab(arguments As String) As String
            Dim startInfo As New ProcessStartInfo("gcab", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
            Using p = Process.Start(startInfo)
                Dim output = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                If p.ExitCode <> 0 Then Throw New IOException("gcab " + arguments + " failed")
                Return output
            End Using
        End Function
    End Class

    Public Class FolderItem
        Friend ReadOnly Parent As Folder
        Friend ReadOnly Entry As String

        Friend Sub New(parent As Folder, entry As String)
            Me.Parent = parent
            Me.Entry = entry
        End Sub

        ''' <summary>The name as Explorer shows it by default: without its extension.</summary>
        Public ReadOnly Property Name As String
            Get
                Return Path.GetFileNameWithoutExtension(Entry.Replace("\"c, "/"c))
            End Get
        End Property
    End Class
End Namespace
