' Appends one timestamped line to a daily text file under a per-category folder inside the data
' directory, creating the folders first if they are missing. It returns True on success; on any
' exception it logs through t.ErrorLogger and returns False.
Namespace DiagnosticsLog
Module ActivityLog

    Friend Function WriteLogEntry(ByVal category As String, ByVal message As String) As Boolean

        Dim sr As System.IO.StreamWriter

        '寫入到檔案

        Dim sPath As String

        Dim sMod As String

        Try

            If (Not System.IO.Directory.Exists(App.Core.AppUtilities.DataDirectory() & ah.LocalizedText.GetText(22308))) Then
                MkDir(App.Core.AppUtilities.DataDirectory() & ah.LocalizedText.GetText(22320))
            End If

            If (Not System.IO.Directory.Exists(App.Core.AppUtilities.DataDirectory() & ah.LocalizedText.GetText(22332) & category)) Then
                MkDir(App.Core.AppUtilities.DataDirectory() & ah.LocalizedText.GetText(22346) & category)
            End If

            ' The file name comes from the current year, month and day. On day 7 the day text has
            ' length 1 and gets the 22360 prefix; the month is then padded by testing the combined
            ' month-and-day text for length 4, not the month on its own.
            sMod = CStr(Now.Day)
            If sMod.Length = 1 Then
                sMod = ah.LocalizedText.GetText(22360) & sMod
            End If

            sMod = Now.Month & ah.LocalizedText.GetText(22366) & sMod
            If sMod.Length = 4 Then
                sMod = ah.LocalizedText.GetText(22372) & sMod
            End If

            sMod = Now.Year & ah.LocalizedText.GetText(22378) & sMod

            sPath = App.Core.AppUtilities.DataDirectory() & ah.LocalizedText.GetText(22384) & category & ah.LocalizedText.GetText(22398) & sMod & ah.LocalizedText.GetText(22404)

            ' The file opens in append mode, so repeated calls on one day add lines to the same
            ' file, and Using closes it even when WriteLine throws.
            sr = New System.IO.StreamWriter(sPath, True)
            Using sr

                sr.WriteLine(ah.LocalizedText.GetText(22416) & MiraLio.DateTime.mDateTime.Time2Str(Now) & ah.LocalizedText.GetText(22422) & message)
            End Using

            Return True
        Catch ex As Exception

            t.ErrorLogger.LogError(ex, ah.LocalizedText.GetText(22430))
            Return False

        End Try

    End Function

End Module
End Namespace
