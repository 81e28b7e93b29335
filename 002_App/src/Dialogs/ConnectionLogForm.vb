Namespace Dialogs
''' <summary>
''' Shows a user's connection log from Erp_UserLogs, newest first.
''' </summary>
Friend Class ConnectionLogForm

    Private mUsername As String = ""

    ''' <summary>
    ''' The user whose log is shown; it is also the caption.
    ''' </summary>
    Public Sub Username(ByVal value As String)
        mUsername = value
        Me.Text = value
    End Sub

    Private Sub LoadLogs(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            lv_Logs.Items.Clear()
            Dim Rows As DataRow() = App.Core.AppUtilities.Database.GetDataRows("SELECT LogTime, Description FROM Erp_UserLogs WHERE Username = ? ORDER BY LogTime DESC, ID DESC", mUsername)
            If Rows Is Nothing Then Exit Sub
            For Each row As DataRow In Rows
                lv_Logs.Items.Add(MiraLio.Converts.ToStr(row("LogTime"), "")).SubItems.Add(MiraLio.Converts.ToStr(row("Description"), ""))
            Next
        Catch ex As Exception
            t.ErrorLogger.Write(ex, "ConnectionLogForm->LoadLogs()")
        End Try
    End Sub

End Class
End Namespace
