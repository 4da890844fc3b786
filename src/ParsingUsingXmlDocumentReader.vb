Imports System.Xml

Module ParsingUsingXmlDocumentReader
Public Function FileFolderExists(ByVal strFullPath As String) As Boolean

    ' See what we get with Dir() using strFullPath as the arg.  If
    ' strFullPath exists as a file or directory, then Dir() will return a
    ' non-zero length string.  If it doesn't exist, then we get back a
    ' zero-length string ("").
    If strFullPath = vbNullString Then
        ' An empty path returns False without calling Dir$.
        Exit Function
    Else
        On Error GoTo FileFolderExistsError
        ' vbDirectory makes Dir$ match folders as well as files; any error jumps to the label with
        ' the result still False.
        If Dir$(strFullPath, vbDirectory) <> vbNullString Then FileFolderExists = True
FileFolderExistsError:
        On Error GoTo 0
        Exit Function
    End If

End Function
'This Function loads the Updates.xml at XMLPath and returns the ContentUrl
'of the content file whose name is CurrentFile.
    Function GetContentUrl(ByVal CurrentFile As String, ByVal XMLPath As String)
        GetContentUrl = ""
        Try
            Dim doc As New XmlDocument()

            doc.Load(XMLPath)

            Dim nodes As XmlNodeList = doc.SelectNodes("/ConfigurationManagerUpdates/ConfigurationManagerUpdate/Manifest/Binaries/Binary")
            Dim currentNode As XmlNode

            For Each currentNode In nodes

                Dim Guid As String = currentNode.Attributes.GetNamedItem("Guid").Value

                Console.Write(vbCrLf)

            Next

            'Gives us Updates.cab and the other content files.
            nodes = doc.SelectNodes("/ConfigurationManagerUpdates/ConfigurationManagerUpdate/Manifest/Content")

            For Each currentNode In nodes

                Dim ContentUrl As String = currentNode.Attributes.GetNamedItem("ContentUrl").Value

                Dim ContentUrlArr() As String = ContentUrl.Split("/")
                ' The name is the text after the last "/", so "a/b/Updates.cab" gives
                ' "Updates.cab".
                Dim Name As String = ContentUrlArr(ContentUrlArr.Count - 1)

                'It doesn't seem like Microsoft adds ?Name at the end of the files in the Updates.xml but this code should handle it if they do
                If Name.Contains("?") Then

                ElseIf Name = CurrentFile Then
                    ' There is no Exit For, so if several entries share the name, the last one
                    ' wins.
                    GetContentUrl = ContentUrl

                Else
                End If

                Console.Write(vbCrLf)

            Next

        Catch ex As Exception

            ' A load failure or missing attribute stops the scan here, and GetContentUrl keeps any match
            ' found before it.
            Console.Write(ex.ToString())

        End Try
    End Function
End Module
