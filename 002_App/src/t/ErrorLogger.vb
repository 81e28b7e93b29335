Namespace t
''' <summary>
''' Appends errors to the day's .klf file in the LogFiles folder, which PruneBackups manages.
''' </summary>
Friend Module ErrorLogger

    Friend Sub HandleError(ByVal ex As Exception, ByVal text As String)
        Try
            Dim folder As String = IO.Path.Combine(App.Core.AppUtilities.DataDirectory(), "LogFiles")
            IO.Directory.CreateDirectory(folder)
            IO.File.AppendAllText(IO.Path.Combine(folder, Now.ToString("yyyyMMdd") & ".klf"),
                                  Now.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & text & vbTab & ex.Message & vbNewLine)
        Catch logEx As Exception
            ' Logging must never raise an error of its own.
        End Try
    End Sub

    Friend Sub Write(ByVal ex As Exception, ByVal text As String)
        HandleError(ex, text)
    End Sub

    ''' <summary>
    ''' Logs the error and shows its message.
    ''' </summary>
    Friend Sub ShowError(ByVal ex As Exception, ByVal text As String)
        HandleError(ex, text)
        MsgBox(ex.Message, MsgBoxStyle.Critical, text)
    End Sub

End Module
End Namespace
