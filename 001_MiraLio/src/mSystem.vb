Public Module mSystem

    ''' <summary>
    ''' Creates the folder when it is missing. With IsFilePath True the path is a file's, and its
    ''' folder is the one created.
    ''' </summary>
    Public Sub CreateFolderIfNotExists(ByVal Path As String, ByVal IsFilePath As Boolean)
        Dim folder As String = Path
        If IsFilePath Then folder = System.IO.Path.GetDirectoryName(Path)
        If folder <> "" AndAlso Not System.IO.Directory.Exists(folder) Then
            System.IO.Directory.CreateDirectory(folder)
        End If
    End Sub

End Module
