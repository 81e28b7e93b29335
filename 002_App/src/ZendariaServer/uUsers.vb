Imports App.Core
Imports MiraLio

Namespace ZendariaServer
''' <summary>
''' Shows the rows of Erp_Users whose ID is above zero in a list view, and lets the operator add,
''' edit or remove a user, or open a connection log for one. Adding, editing and removing each end
''' by calling LoadUsers, which clears and refills the list so it matches the table after the
''' change. The selected item's subitem 4 holds the row ID, which edit and remove read back, while
''' the log button reads the username from subitem 1. A double click reuses the edit handler, and
''' most handlers pass exceptions to ErrorLogger.
''' </summary>
Public Class uUsers

    Private Sub uUsers_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.LoadUsers()
    End Sub
    ''' <summary>
    ''' Returns True after filling the list, or when the query returns Nothing and the list stays
    ''' empty, and returns False once an exception has been logged.
    ''' </summary>
    Private Function LoadUsers() As Boolean
        Try

            lv_Users.Items.Clear()
            Dim Rows As DataRow() = AppUtilities.Database.GetDataRows("SELECT * FROM Erp_Users WHERE ID > 0")
            If Not Rows Is Nothing Then
                Dim SubItems As System.Windows.Forms.ListViewItem.ListViewSubItemCollection
                For i As Integer = 0 To Rows.Length - 1
                    ' The first column is a one-based running number, not the ID, so the third row
                    ' shows "3" whatever its ID is.
                    SubItems = lv_Users.Items.Add(CStr(i + 1)).SubItems
                    ' The subitems are added in this order so that index 1 holds Username and
                    ' index 4 holds ID, and the edit, remove and log handlers depend on those
                    ' positions.
                    SubItems.Add(Converts.ToStr(Rows(i)("Username"), ""))
                    SubItems.Add(Converts.ToStr(Rows(i)("FullName"), ""))
                    SubItems.Add(Converts.ToStr(Rows(i)("Description"), ""))
                    SubItems.Add(Converts.ToStr(Rows(i)("ID"), ""))
                    SubItems = Nothing
                Next i
                GC.SuppressFinalize(Rows)
            End If
            Return True
        Catch ex As Exception
            ErrorLogger.Write(ex, "Lỗi hiển thị thông tin thi lấy Users")

            Return False
        End Try
    End Function

    Private Sub cmd_Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Refresh.Click
        LoadUsers()
    End Sub

    Private Sub cmd_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Add.Click
        Try
            Dim obj As New Dialogs.UserEditForm
            obj.EditMode = False
            ' Cancelling the dialog leaves the table unchanged and skips the reload.
            If obj.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            ' Single quotes are doubled so that text containing an apostrophe stays inside its
            ' literal. The password is stored as the GetMD5 result, not as typed, and the N prefix
            ' marks FullName and Description as Unicode literals.
            AppUtilities.Database.Execute( _
                "INSERT INTO Erp_Users(Username, UserPass, [FullName]," & _
                    "[Description]) VALUES ('" & Replace(obj.Username, "'", "''") & "'," & _
                 "'" & MiraLio.Converts.GetMD5(obj.Password) & "'," & _
                 "N'" & Replace(obj.FullName, "'", "''") & "', N'" & Replace(obj.Description, "'", "''") & "')")
            LoadUsers()

        Catch ex As Exception
            ErrorLogger.Write(ex, "Lỗi thêm mới user")
        End Try
    End Sub

    Private Sub cmd_Edit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Edit.Click
        Try
            If lv_Users.SelectedItems.Count = 0 Then Exit Sub
            Dim objFrmUser As New Dialogs.UserEditForm
            objFrmUser.EditMode = True
            ' The ID is taken from subitem 4, which LoadUsers filled, and is handed to the dialog
            ' before it is shown.
            objFrmUser.User_ID = MiraLio.Converts.ToInt(lv_Users.SelectedItems(0).SubItems(4).Text, 0)
            If objFrmUser.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            ' A password shorter than six characters, including an empty one, leaves UserPass as
            ' it is and only FullName and Description are updated. For example, five characters
            ' are ignored, while six are hashed and stored.
            If objFrmUser.Password.Length >= 6 Then
                AppUtilities.Database.Execute( _
                               "UPDATE Erp_Users SET UserPass='" & MiraLio.Converts.GetMD5(objFrmUser.Password) & "'," & _
                                "[FullName] = N'" & Replace(objFrmUser.FullName, "'", "''") & "'," & _
                                "[Description] = N'" & Replace(objFrmUser.Description, "'", "''") & "' " & _
                                "WHERE ID = " & CStr(objFrmUser.User_ID))
            Else
                AppUtilities.Database.Execute( _
                              "UPDATE Erp_Users SET " & _
                               "[FullName] = N'" & Replace(objFrmUser.FullName, "'", "''") & "'," & _
                               "[Description] = N'" & Replace(objFrmUser.Description, "'", "''") & "' " & _
                               "WHERE ID = " & CStr(objFrmUser.User_ID))
            End If

            LoadUsers()
        Catch ex As Exception
            ErrorLogger.Write(ex, "Lỗi chỉnh sửa user")
        End Try
    End Sub

    Private Sub lv_Users_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lv_Users.MouseDoubleClick
        Try
            If lv_Users.SelectedItems.Count = 0 Then Exit Sub
            ' The edit handler does not use its sender or event arguments, so passing Nothing
            ' works.
            cmd_Edit_Click(Nothing, Nothing)
        Catch ex As Exception
            ErrorLogger.Write(ex, "Lỗi mở user")
        End Try
    End Sub

    Private Sub lv_Users_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lv_Users.SelectedIndexChanged
        Try
            ' Edit, remove and the log button are enabled only while an item is selected.
            Dim HasSelection As Boolean = lv_Users.SelectedItems.Count > 0
            cmd_Edit.Enabled = HasSelection
            cmd_Remove.Enabled = HasSelection
            cmd_NhatKyKetNoi.Enabled = HasSelection
        Catch ex As Exception
            ErrorLogger.Write(ex, "Lỗi chọn user")
        End Try
    End Sub

    Private Sub cmd_Remove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Remove.Click
        Try
            If lv_Users.SelectedItems.Count = 0 Then Exit Sub
            Dim ID As Integer = MiraLio.Converts.ToInt(lv_Users.SelectedItems(0).SubItems(4).Text, 0)
            ' The row is read again so the confirmation shows the current Username and FullName.
            ' If no row matches, nothing is deleted.
            Dim Result As DataRow() = AppUtilities.Database.GetDataRows("SELECT * FROM Erp_Users Where ID = " & CStr(ID))
            If Result Is Nothing Then Exit Sub
            If Result.Length > 0 Then
                Dim Mess As String = "Bạn có chắc muốn xóa người sử dụng " & MiraLio.Converts.ToStr(Result(0).Item("Username"), "") & " có tên là " & MiraLio.Converts.ToStr(Result(0).Item("FullName"), "") & " hay không ?"
                ' Only Yes deletes the row, while No and Cancel both leave it in place.
                If MsgBox(Mess, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Xác nhận") = MsgBoxResult.Yes Then
                    AppUtilities.Database.Execute("DELETE Erp_Users WHERE ID = " & CStr(ID))
                    LoadUsers()
                End If
            End If
            ' This line is also reached when Result has no rows.
            GC.SuppressFinalize(Result)
        Catch ex As Exception
            ErrorLogger.Write(ex, "Lỗi xóa user")
        End Try
    End Sub

    ''' <summary>
    ''' Xem các thức mà người dùng vừa kết nối
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmd_NhatKyKetNoi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_NhatKyKetNoi.Click
        Try
            If lv_Users.SelectedItems.Count = 0 Then Exit Sub
            Dim FrmView As New Dialogs.ConnectionLogForm
            ' The log form is keyed by the username in subitem 1 rather than by the ID.
            FrmView.Username(lv_Users.SelectedItems(0).SubItems(1).Text)
            FrmView.ShowDialog(Me)
        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
