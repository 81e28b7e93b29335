Imports App.Core
Imports Dialogs
Imports ZendariaServer

Public Class UsersScreenTests
    Implements IDisposable

    ''' <summary>
    ''' The host form gives the user control a window. Disposing the host in Dispose also disposes
    ''' the screen as its child control.
    ''' </summary>
    Private ReadOnly host As New Form
    Private ReadOnly screen As New uUsers

    Public Sub New()
        ' Tables are emptied before each test, since xUnit creates one instance per test.
        ResetDatabase()
        host.Controls.Add(screen)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        host.Dispose()
    End Sub

    Private Function ListedNames() As String()
        ' Subitem 1 holds the username; subitem 0 holds the row number.
        Return screen.lv_Users.Items.Cast(Of ListViewItem).Select(Function(item) item.SubItems(1).Text).ToArray()
    End Function

    Private Sub SelectUser(ByVal name As String)
        ' First throws if no listed row has that username, failing the test early.
        screen.lv_Users.Items.Cast(Of ListViewItem).First(Function(item) item.SubItems(1).Text = name).Selected = True
    End Sub

    Private Function StoredUser(ByVal name As String) As DataRow
        Return Database.GetDataRow("SELECT * FROM Erp_Users WHERE Username = ?", name)
    End Function

    <Fact>
    Public Sub ListShowsTheUsers()
        Dim id As Integer = AddUser("lan", "", "Nguyễn Thị Ngọc Mới", "Bộ phận mới")
        AddUser("minh", "", "Lê Minh", "")
        host.Show()
        Assert.Equal({"lan", "minh"}, ListedNames())
        Dim first As ListViewItem = screen.lv_Users.Items(0)
        ' The subitems are the row number counting from 1, username, full name, description, and
        ' the database ID returned by AddUser.
        Assert.Equal({"1", "lan", "Nguyễn Thị Ngọc Mới", "Bộ phận mới", CStr(id)}, first.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray())
    End Sub

    <Fact>
    Public Sub AddWritesTheUserWithAnMD5Password()
        host.Show()
        ' cmd_Add opens the edit form. WithDialog's timer finds it, fills it and clicks OK, which
        ' lets the click on cmd_Add return.
        WithDialog(Of UserEditForm)(Sub(dialog)
                                        dialog.Username = "hoa"
                                        dialog.FullName = "Phạm Hoa"
                                        dialog.Description = "Mua hàng"
                                        dialog.Password = "secret1"
                                        dialog.RePass = "secret1"
                                        dialog.cmd_OK.PerformClick()
                                    End Sub, Sub() screen.cmd_Add.PerformClick())
        Dim row As DataRow = StoredUser("hoa")
        Assert.Equal("Phạm Hoa", row("FullName"))
        Assert.Equal("Mua hàng", row("Description"))
        ' The stored password must equal GetMD5 of the typed text, not the text itself.
        Assert.Equal(MiraLio.Converts.GetMD5("secret1"), row("UserPass"))
        Assert.Equal({"hoa"}, ListedNames())
    End Sub

    <Fact>
    Public Sub EditLoadsTheUserAndKeepsThePasswordUnlessANewOneIsGiven()
        ' The stored password is a plain marker string, so any rewrite of it during the edit would
        ' show.
        AddUser("lan", "oldhash", "Nguyễn Thị Ngọc Mới", "Kế toán")
        host.Show()
        SelectUser("lan")
        WithDialog(Of UserEditForm)(Sub(dialog)
                                        Assert.Equal("lan", dialog.Username)
                                        Assert.Equal("Kế toán", dialog.Description)
                                        ' In edit mode the username box is disabled and the
                                        ' caption changes to the edit title.
                                        Assert.False(dialog.txt_Username.Enabled)
                                        Assert.Equal("Sửa tài khoản", dialog.Text)
                                        dialog.Description = "Bộ phận mới"
                                        dialog.cmd_OK.PerformClick()
                                    End Sub, Sub() screen.cmd_Edit.PerformClick())
        Assert.Equal("Nguyễn Thị Ngọc Mới", StoredUser("lan")("FullName"))
        Assert.Equal("Bộ phận mới", StoredUser("lan")("Description"))
        ' Leaving both password boxes empty keeps the stored password unchanged.
        Assert.Equal("oldhash", StoredUser("lan")("UserPass"))

        SelectUser("lan")
        ' Matching new passwords on a second edit replace the stored value with their MD5.
        WithDialog(Of UserEditForm)(Sub(dialog)
                                        dialog.Password = "newpass"
                                        dialog.RePass = "newpass"
                                        dialog.cmd_OK.PerformClick()
                                    End Sub, Sub() screen.cmd_Edit.PerformClick())
        Assert.Equal(MiraLio.Converts.GetMD5("newpass"), StoredUser("lan")("UserPass"))
    End Sub

    <Fact>
    Public Sub RemoveDeletesOnlyWhenConfirmed()
        AddUser("lan", "", "Lan", "")
        host.Show()
        SelectUser("lan")
        ' Answering No leaves the user in the table; the Yes answer below deletes it and empties
        ' the list.
        WithMsgBox(DialogResult.No, Sub() screen.cmd_Remove.PerformClick())
        Assert.NotNull(StoredUser("lan"))
        WithMsgBox(DialogResult.Yes, Sub() screen.cmd_Remove.PerformClick())
        Assert.Null(StoredUser("lan"))
        Assert.Empty(ListedNames())
    End Sub

    <Fact>
    Public Sub LogDialogListsOnlyThatUsersRowsNewestFirst()
        AddUser("lan", "", "Lan", "")
        AddUser("minh", "", "Minh", "")
        ' Two log rows belong to the selected user at different times, and one belongs to the
        ' other user.
        Database.Execute("INSERT INTO Erp_UserLogs(Username, LogTime, Description) VALUES ('lan', '2026-12-01 08:00:00', 'vào'), ('minh', '2026-12-02 08:00:00', 'khác'), ('lan', '2026-12-03 08:00:00', 'ra')")
        host.Show()
        SelectUser("lan")
        ' The values are copied out inside the callback, and the dialog is closed there so that
        ' the click on the log button returns.
        Dim caption As String = Nothing
        Dim listed As String() = Nothing
        WithDialog(Of ConnectionLogForm)(Sub(dialog)
                                        caption = dialog.Text
                                        listed = dialog.lv_Logs.Items.Cast(Of ListViewItem).Select(Function(item) item.SubItems(1).Text).ToArray()
                                        dialog.Close()
                                    End Sub, Sub() screen.cmd_NhatKyKetNoi.PerformClick())
        Assert.Equal("lan", caption)
        ' Only the selected user's descriptions are listed, newest LogTime first.
        Assert.Equal({"ra", "vào"}, listed)
    End Sub

End Class
