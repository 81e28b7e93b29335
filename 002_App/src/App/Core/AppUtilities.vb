Option Explicit On
Option Strict On
Imports EDT = MiraLio.DateTime
Imports ES = ZendariaServer

Namespace App.Core
''' <summary>
''' Global variables
''' </summary>
Friend Module AppUtilities

    Friend Sequence As Integer = 0I


    ''' <summary>
    ''' ADO object
    ''' </summary>
    Friend Database As New ES.MyADO

    ''' <summary>
    ''' Two-character separator; AltDelimiter below differs from it only in the second character.
    ''' </summary>
    Friend Delimiter As String = Chr(150I) & Chr(159I)

    Friend AltDelimiter As String = Chr(150I) & Chr(160I)

    ''' <summary>
    ''' Current status port
    ''' </summary>
    Friend StatusServerPort As Integer = 7162I

    ''' <summary>
    ''' AppDomains are stored here
    ''' </summary>
    Friend Connections As New Generic.List(Of AppDomainObject)

    Friend ExtraNames As New Generic.List(Of String)

    ''' <summary>
    ''' The users table of the users screen and its columns
    ''' </summary>
    Friend Const TBL_CLOUDUSERS As String = "Erp_Users"
    Friend Const USRCOL_USERID As String = "ID"
    Friend Const USRCOL_NAME As String = "Username"
    Friend Const USRCOL_FULLNAME As String = "FullName"

    ''' <summary>
    ''' Keys of a folder's rights in a user's FolderPrivileges.ini
    ''' </summary>
    Friend Const PRIVCOL_READ As String = "Read"
    Friend Const PRIVCOL_WRITE As String = "Write"
    Friend Const PRIVCOL_CREATE_FILE As String = "CreateFile"
    Friend Const PRIVCOL_REMOVE As String = "Remove"

    ''' <summary>
    ''' Root of the users' storage, one folder per username
    ''' </summary>
    Friend ReadOnly Property STF_PATH() As String
        Get
            Return DataDirectory() & "Users\"
        End Get
    End Property

    ''' <summary>
    ''' The application settings
    ''' </summary>
    Friend SettingsStore As New MiraLio.ZendariaData.StringHash("")

    ''' <summary>
    ''' Number of registered applications
    ''' </summary>
    Friend ReadOnly Property ActiveConnectionCount() As Integer
        Get
            ' Counts distinct live keys, not entries in Connections, so duplicate, dead or
            ' disconnected entries do not raise the count.
            Return ActiveConnectionKeys.Count
        End Get
    End Property

    ''' <summary>
    ''' Get a list of registered applications
    ''' </summary>
    Friend ReadOnly Property ActiveConnectionKeys() As Hashtable
        Get
            ' A new table is built on every read; only its keys carry meaning, and the values are
            ' always empty strings.
            Dim result As New Hashtable

            If Connections Is Nothing Then
                Return result
            End If

            For Each item As AppDomainObject In Connections
                If item IsNot Nothing Then
                    ' An entry counts only when it is alive, has a Sender, and that Sender is
                    ' connected; any missing link skips it.
                    If item.IsDead = False Then
                        If item.Sender IsNot Nothing Then
                            If item.Sender.Connected = True Then
                                ' Two entries with the same Appname and Instancename give one key,
                                ' so duplicates collapse here.
                                Dim key As String = item.Appname & App.Data.RegChar & item.Instancename
                                If result.ContainsKey(key) = False Then
                                    result.Add(key, "")
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            Return result
        End Get
    End Property

    ''' <summary>
    ''' Path to the current root directory of the application
    ''' </summary>
    Friend Function DataDirectory() As String
        Dim dirPath As String = My.Application.Info.DirectoryPath
        ' Callers append names such as "LogPackets" directly, so the path must end in a separator;
        ' a forward slash is added when missing, which Windows file APIs accept like a backslash.
        If dirPath.EndsWith(Chr(047I)) = False Then
            dirPath = dirPath & Chr(047)
        End If
        Return dirPath
    End Function

    ''' <summary>
    ''' Get path from a file
    ''' </summary>
    ''' <param name="FileName">Filename</param>
    Friend Function GetParentFolder(ByVal FileName As String) As String
        ' Paths that GetDirectoryName rejects are logged and yield an empty string.
        Try
            Return System.IO.Path.GetDirectoryName(FileName)
        Catch ex As Exception
            t.ErrorLogger.HandleError(ex, "")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Save contents to a file
    ''' </summary>
    ''' <param name="FileName">Filename</param>
    ''' <param name="contents">Contents</param>
    ''' <param name="useCompression">Whether to compress the string before saving the contents</param>
    Friend Function SaveTextFile(ByVal FileName As String, ByVal contents As String, ByVal useCompression As Boolean, Optional ByVal CompressionKey As String = "") As Boolean

        Dim data As Byte()

        Try

            ' Empty contents return False before any write, so an existing file keeps its previous
            ' contents.
            If contents = "" Then
                Return False
            End If

            data = System.Text.Encoding.UTF8.GetBytes(contents)
            If useCompression Then
                ' Compress returns Nothing on failure; WriteAllBytes then throws and the function
                ' returns False.
                data = App.Data.DataCodec.Compress(data, CompressionKey)
            End If

            System.IO.File.WriteAllBytes(FileName, data)
            Return True

        Catch ex As Exception
            t.ErrorLogger.HandleError(ex, "")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads a file content as string
    ''' </summary>
    ''' <param name="FileName">Filename</param>
    ''' <param name="IsCompressed">The file is compressed</param>
    ''' <returns>String</returns>
    Friend Function LoadTextFile(ByVal FileName As String, ByVal IsCompressed As Boolean, Optional ByVal CompressionKey As String = "") As String
        Try
            ' A missing file returns an empty string, the same result as a read failure.
            If Not System.IO.File.Exists(FileName) Then
                Return ""
            End If

            Dim data As Byte() = System.IO.File.ReadAllBytes(FileName)
            If IsCompressed Then
                ' The key must match the one given to SaveTextFile. Decompress returns Nothing on
                ' failure without logging; GetString then throws, which is logged below and yields
                ' an empty string.
                data = App.Data.DataCodec.Decompress(data, CompressionKey)
            End If
            Return System.Text.Encoding.UTF8.GetString(data)


        Catch ex As Exception
            t.ErrorLogger.HandleError(ex, "")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Finds and deletes old log files
    ''' </summary>
    ''' <param name="extraFreeTarget">The log files can only occupy 50MB plus this amount. The
    ''' extra space is used in cases where critcial errors occur and the logging should be more verbose</param>
    Friend Sub PruneBackups(Optional ByVal extraFreeTarget As Long = 0)
        ' 50 * 1024 * 1024 = 52,428,800 bytes per group of log packets.
        Dim MaxSize As Long = 50 * 1024 * 1024 '50MB
        Dim MaxFilesForOnePacket As Integer = 10
        Dim Dirs() As String
        Dim groupKey As String
        Dim Filename As String
        Dim i As Integer
        Dim KeptFiles As Integer
        Dim CurrentSize As Long

        Try

            ' Both early exits also skip the report and log file pruning below, which only runs
            ' when LogPackets holds at least one match.
            If Not System.IO.Directory.Exists(DataDirectory() & "LogPackets") Then
                Exit Sub
            End If

            Dirs = System.IO.Directory.GetFiles(DataDirectory() & "LogPackets", "*.*kg")
            If Dirs Is Nothing Then
                Exit Sub
            End If
            If Dirs.Length = 0 Then
                Exit Sub
            End If


            'Sort the results to get logfiles grouped in the correct order
            Array.Sort(Of String)(Dirs)
            groupKey = ""
            ' The sorted list is walked backwards, so within each group the files that sort last
            ' are counted first and kept.
            For i = Dirs.Length - 1 To 0 Step -1
                Filename = Dirs(i)
                ' Dropping the last 19 characters leaves a group key, so files that differ only in
                ' that trailing part are counted together.
                Filename = Filename.Substring(0, Filename.Length - 19)

                'Examine 50MB size usage or too many files
                If Filename = groupKey Then
                    ' Size keeps accumulating for renamed files too, so once a group passes the
                    ' limit it stays past it for the rest of that group.
                    CurrentSize += FileLen(Dirs(i))
                    ' A file is set aside only when the group is past 50MB and more than 10 files
                    ' are already kept. Example: fifteen 5MB files; the eleventh reaches 55MB with
                    ' 10 kept, so it stays; files 12 to 15 are renamed.
                    If CurrentSize > MaxSize And KeptFiles > MaxFilesForOnePacket Then
                        Rename(Dirs(i), Dirs(i) & ".skipped")
                    Else
                        KeptFiles += 1
                    End If
                Else
                    CurrentSize = FileLen(Dirs(i))
                    groupKey = Filename
                    KeptFiles = 1
                End If
            Next

            'Delete reportfiles
            Dirs = System.IO.Directory.GetFiles(DataDirectory() & "DetailReport", "*.*htr")
            If Dirs Is Nothing Then
                Exit Sub
            End If
            If Dirs.Length = 0 Then
                Exit Sub
            End If

            Dim BytesDeleted As Long = 0I
            Dim ReportFilesize As Long

            For i = 0 To Dirs.Length - 1
                ' A file that cannot be read or deleted is skipped and its size not counted.
                Try
                    ReportFilesize = FileLen(Dirs(i))
                    Kill(Dirs(i))
                    BytesDeleted += ReportFilesize
                Catch ex As Exception

                End Try
            Next

            ' With the default target of 0 this never holds, so log files are only deleted when a
            ' caller asks for more space than the report files freed.
            If BytesDeleted < extraFreeTarget Then

                Dirs = System.IO.Directory.GetFiles(DataDirectory() & "LogFiles", "*.*klf")
                If Dirs Is Nothing Then
                    Exit Sub
                End If
                If Dirs.Length = 0 Then
                    Exit Sub
                End If

                Dim Dict As New Hashtable
                Dim LogfileSize As Long
                Dim SRC() As String
                Dim k As Integer

                'Sort on filename
                For i = 0 To Dirs.Length - 1
                    ' Chr(92) is a backslash; the last segment is the bare file name used as the
                    ' sort key.
                    SRC = Split(Dirs(i), Chr(092I))
                    If SRC.Length > 1 Then
                        If Dict.ContainsKey(SRC(SRC.Length - 1)) = False Then
                            Dict.Add(SRC(SRC.Length - 1), Dirs(i))
                        End If
                    End If
                Next
                SRC = New String(Dict.Keys.Count - 1) {}
                Dict.Keys.CopyTo(SRC, 0)
                ' Log files are deleted in ascending file-name order, ignoring the folder part.
                Array.Sort(Of String)(SRC)

                'Delete the logfiles
                For k = 0 To SRC.Length - 1
                    Try
                        Filename = CStr(Dict.Item(SRC(k)))
                        LogfileSize = FileLen(Filename)
                        Kill(Filename)
                        BytesDeleted += LogfileSize
                        ' Deletion stops once freed bytes exceed the target. Example: target 10MB,
                        ' reports freed 4MB, then 3MB log files reach 7, 10 and 13MB, so three are
                        ' deleted.
                        If BytesDeleted > extraFreeTarget Then
                            Exit For
                        End If
                    Catch ex As Exception

                    End Try
                Next

            End If

        Catch ex As Exception
            t.ErrorLogger.HandleError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Copy a large file to the logpacket directory.
    ''' If there is not enough space in the logpacket directory it will
    ''' be deleted as in fifo order. The oldest file will be deleted first.
    ''' </summary>
    ''' <param name="File">Path to the file to be copied</param>
    Friend Sub BackupFile(ByVal File As String)
        ' Limits the retry below to one extra pass.
        Dim attempt As Integer = 0I
        Dim name As String
        Dim fileExists As Boolean

        Try
            Do
                fileExists = False
                If File <> "" Then
                    fileExists = System.IO.File.Exists(File)
                End If
                If fileExists = False Then
                    Exit Sub
                End If

                'Create the directory if it does not exist
                If System.IO.Directory.Exists(DataDirectory() & "LogPackets") = False Then
                    System.IO.Directory.CreateDirectory(DataDirectory() & "LogPackets")
                End If
                name = System.IO.Path.GetFileName(File)

                Try
                    ' The copy's name is the source file name followed by the FixDateTime
                    ' timestamp and ".lpkg", the 5-character extension that PruneBackups looks for.
                    FileCopy(File, DataDirectory() & "LogPackets\" & name & "" & EDT.mDateTime.FixDateTime(Now) & ".lpkg")
                    'Remove old files from the LogPacket directory so that it is below 50MB
                    PruneBackups()
                    Exit Do
                Catch ex As Exception
                    ' Matched on the exact message text. The first time, space equal to the source
                    ' file's size is freed and the copy retried once; a second clash ends
                    ' silently, and other errors are logged.
                    If ex.Message = "File already exists" Then
                        If attempt = 0 Then
                            'Remove old files from the LogPacket directory again so that there is room for another 50MB


                            PruneBackups(CLng(FileLen(File)))


                            attempt += 1
                            Continue Do
                        End If
                    Else
                        t.ErrorLogger.HandleError(ex, "")
                    End If
                    Exit Do
                End Try
            Loop
        Catch ex As Exception
            t.ErrorLogger.HandleError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Read the application settings placed in a file
    ''' </summary>
    ''' <returns>True if successful</returns>
    ''' <remarks>The file is located in the root directory. Its values are added to the SettingsStore</remarks>
    Friend Function LoadSettings() As Boolean
        Dim parts() As String
        Dim key As String
        Dim lines() As String
        Dim value As String
        Dim i, k As Integer

        Try

            ' A missing file returns False and leaves SettingsStore and StatusServerPort unchanged.
            If System.IO.File.Exists(DataDirectory() & "Application.cfg") = False Then
                Return False
            End If

            lines = System.IO.File.ReadAllLines(DataDirectory() & "Application.cfg")
            For i = 0 To lines.Length - 1
                ' Lines without "=" or with a blank key are ignored.
                parts = Split(lines(i), "=")

                If parts.Length >= 2 Then
                    key = (CStr(parts(0))).Trim
                    If key <> "" Then
                        ' Only leading space is trimmed from the value; trailing space is kept.
                        value = parts(1).TrimStart

                        If parts.Length > 2 Then
                            ' Split also cut at later "=" signs, so they are restored. Example:
                            ' "Url = a=b" gives key "Url" and value "a=b".
                            For k = 2 To parts.Length - 1
                                value &= "=" & parts(k)
                            Next
                        End If

                        SettingsStore.Item(key, "", True) = value

                    End If

                End If
            Next

            'Only read out this value in this version
            If SettingsStore.ContainsKey("StatusServerPort") Then
                ' StatusServerPort keeps its default 7162 unless the file sets StatusServerPort.
                StatusServerPort = MiraLio.Converts.ToInt(SettingsStore.Item("StatusServerPort", "", True), 0)
            End If

            Return True

        Catch ex As Exception
            t.ErrorLogger.HandleError(ex, "")
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Getting the file write datetime of the executable
    ''' </summary>
    ''' <returns>DateTime</returns>
    Friend Function GetExecutableWriteTime() As DateTime
        Dim info As System.IO.FileInfo
        ' LastWriteTime is in local time. Errors here are not caught.
        info = New System.IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)
        Return info.LastWriteTime
    End Function

End Module
End Namespace
