' Shows, for each user in the cloud users table, whether they may read, write, create or remove
' within a chosen folder path, and lets the user pick and confirm that path. Form load fills the
' grid only if SetLoadPending(True) was called before the form loads. After that, every change to
' the path text rebuilds the grid from the database. OK closes the dialog with DialogResult.OK
' only once the path is non-empty and either exists or the user agrees to go on.
Imports App.Core

Namespace App.Permissions
Friend Class FolderAccessDialog

#Region "Declarations"

    ''' <summary>
    ''' Read only by the Load handler, so it must be set before the form is shown to take effect.
    ''' </summary>
    Private loadPending As Boolean = False

    Friend Function IsLoadPending() As Boolean
        Return loadPending
    End Function

    Friend Sub SetLoadPending(ByVal Value As Boolean)
        loadPending = Value
    End Sub

    Friend Function GetTrimmedPath() As String
        Return txt_Path.Text.Trim
    End Function

    Friend Sub SetPath(ByVal Value As String)
        txt_Path.Text = Value
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Builds a grid row whose value order must match the grid's column order.
    ''' </summary>
    Private Function FillData(ByVal userId As Integer, ByVal username As String, ByVal fullName As String, ByVal canRead As Boolean, ByVal canWrite As Boolean, ByVal canCreate As Boolean, ByVal canRemove As Boolean) As Object()
        Return New Object() {userId, username, fullName, canRead, canWrite, canCreate, canRemove}
    End Function

#End Region

#Region "Form Events"

    Private Sub Load_Data(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IsLoadPending() Then
            LOAD_FOLDER_INFO()
        End If
    End Sub

#End Region

#Region "Flat"

    Private Function LOAD_FOLDER_INFO() As Boolean
        Try
            ' Clearing first means an early return or a caught error leaves an empty grid rather
            ' than stale rows.
            Me.DataGridView1.Rows.Clear()
            If AppUtilities.Database Is Nothing Then Return False
            Dim USERS_TABLE() As System.Data.DataRow = AppUtilities.Database.GetDataRows("SELECT * FROM " & TBL_CLOUDUSERS)
            If USERS_TABLE Is Nothing Then Return False
            Dim privileges As System.Data.DataRow
            For Each DR As System.Data.DataRow In USERS_TABLE
                ' Each user has their own FolderPrivileges.ini, queried by the trimmed path;
                ' single quotes are doubled so a path like C:\O'Neil becomes C:\O''Neil inside the
                ' literal.
                privileges = AppUtilities.Database.GetDataRow("SELECT * FROM " & STF_PATH & DR.Item(USRCOL_NAME) & "\Cloud\FolderPrivileges.ini WHERE File='" & Replace(Me.GetTrimmedPath(), "'", "''") & "'")
                ' A user with no matching entry is listed with all four permissions false.
                If privileges Is Nothing Then
                    Me.DataGridView1.Rows.Add(FillData(DR.Item(USRCOL_USERID), DR.Item(USRCOL_NAME), DR.Item(USRCOL_FULLNAME), False, False, False, False))
                Else
                    Me.DataGridView1.Rows.Add(FillData(DR.Item(USRCOL_USERID), DR.Item(USRCOL_NAME), DR.Item(USRCOL_FULLNAME), CBool(privileges.Item(PRIVCOL_READ)), CBool(privileges.Item(PRIVCOL_WRITE)), CBool(privileges.Item(PRIVCOL_CREATE_FILE)), CBool(privileges.Item(PRIVCOL_REMOVE))))

                End If
                DR = Nothing
            Next
            Return True
        Catch ex As Exception
            ErrorLogger.ShowError(ex, "FORMS=>Folder=>LOAD_FOLDER_INFO")
            Return False
        End Try
    End Function

#End Region

#Region "Buttons"

    Private Sub Select_Folder(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_SelectPath.Click
        Try
            Using fbd As New FolderBrowserDialog
                If Not fbd.ShowDialog(Me) = DialogResult.OK Then Exit Sub
                ' Setting the text raises TextChanged, which reloads the grid for the new path.
                txt_Path.Text = fbd.SelectedPath
            End Using
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Validate_Path(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_OK.Click
        Try
            If Me.GetTrimmedPath() = "" Then
                MsgBox("Please select a store path!", MsgBoxStyle.Exclamation)
                Exit Sub
            ElseIf Not IO.Directory.Exists(Me.GetTrimmedPath()) AndAlso MsgBox("Notice..." & vbNewLine & vbNewLine & "Selected path no exists... Continue anyway?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every keystroke, re-querying every user's privileges each time.
    ''' </summary>
    Private Sub Reload_UserPermission(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Path.TextChanged
        LOAD_FOLDER_INFO()
    End Sub

End Class
End Namespace
