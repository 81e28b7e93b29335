Namespace EEr
    ''' <summary>
    ''' The library's error reporter: every report goes to System.Diagnostics.Trace.
    ''' </summary>
    Public Module mEEr

        Public Sub Report(ByVal ex As Exception, ByVal source As String, ByVal extra As String, ByVal obj As Object)
            Trace.WriteLine(Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & source & " " & extra & ": " & If(ex Is Nothing, "", ex.ToString()))
        End Sub

    End Module
End Namespace
