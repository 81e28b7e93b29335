Imports App.Core
Imports App.Permissions
Imports Dialogs

Public Class DialogTests

    ''' <summary>
    ''' Each row gives edit mode, user name, password, retyped password and whether OK should close
    ''' the form. The rejected rows cover a two-character name, a non-ASCII letter, a hyphen, an
    ''' empty password when adding, and mismatched passwords. In edit mode, a five-character
    ''' password is also rejected while two empty passwords pass. The accepted row shows that
    ''' surrounding spaces, capitals and an underscore pass, and that a one-character password
    ''' passes when adding.
    ''' </summary>
    <Theory>
    <InlineData(False, "ab", "secret1", "secret1", False)>
    <InlineData(False, "đa1", "secret1", "secret1", False)>
    <InlineData(False, "ab-1", "secret1", "secret1", False)>
    <InlineData(False, "lan", "", "", False)>
    <InlineData(False, "lan", "secret1", "secret2", False)>
    <InlineData(False, " AB_1 ", "x", "x", True)>
    <InlineData(True, "lan", "abc12", "abc12", False)>
    <InlineData(True, "lan", "secret1", "secret2", False)>
    <InlineData(True, "lan", "", "", True)>
    Public Sub UserEditFormKeepsABadEntryOpen(ByVal editing As Boolean, ByVal name As String, ByVal pass As String, ByVal again As String, ByVal accepted As Boolean)
        Using dialog As New UserEditForm
            dialog.EditMode = editing
            dialog.Username = name
            dialog.Password = pass
            dialog.RePass = again
            ' Show makes the form and its buttons visible, which PerformClick needs before it will
            ' raise Click.
            dialog.Show()
            If accepted Then
                ' Accepted rows expect no message box, since nothing here would answer a modal
                ' one.
                dialog.cmd_OK.PerformClick()
                Assert.Equal(DialogResult.OK, dialog.DialogResult)
            Else
                ' Rejected rows expect exactly one message box, answered with OK; WithMsgBox fails
                ' the test if none appears.
                WithMsgBox(DialogResult.OK, Sub() dialog.cmd_OK.PerformClick())
                ' None means the form stayed open for the user to correct the entry.
                Assert.Equal(DialogResult.None, dialog.DialogResult)
            End If
        End Using
    End Sub

    <Fact>
    Public Sub FolderDialogShowsEachUsersRights()
        ' The users table is emptied so that only the two users added below appear in the grid.
        ResetDatabase()
        AddUser("lan", "", "Trần Lan", "")
        AddUser("minh", "", "Lê Minh", "")
        ' Rights are read per user from STF_PATH, then the username folder, then
        ' Cloud\FolderPrivileges.ini, where each section holds a File path and four flags.
        Dim ini As String = AppUtilities.STF_PATH & "lan\Cloud\FolderPrivileges.ini"
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(ini))
        IO.File.WriteAllLines(ini, {"[1]", "File=C:\data", "Read=True", "Write=False", "CreateFile=True", "Remove=False"})
        ' The second user gets no ini file, so their row must show every flag as False.
        If IO.Directory.Exists(AppUtilities.STF_PATH & "minh") Then IO.Directory.Delete(AppUtilities.STF_PATH & "minh", True)
        Using dialog As New FolderAccessDialog
            dialog.SetPath("C:\data")
            ' Each grid row is flattened to its cell values joined by commas, skipping the first
            ' cell: username, full name, Read, Write, CreateFile, Remove.
            Dim rows = dialog.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join(",", r.Cells.Cast(Of DataGridViewCell).Skip(1).Select(Function(c) CStr(c.Value)))).ToArray()
            Assert.Equal({"lan,Trần Lan,True,False,True,False", "minh,Lê Minh,False,False,False,False"}, rows)
        End Using
    End Sub

    <Fact>
    Public Sub FolderDialogOkRefusesAnEmptyPathAndAsksAboutAMissingOne()
        Using dialog As New FolderAccessDialog
            dialog.Show()
            ' A path of only a space is refused outright with a message box, and the form stays
            ' open.
            dialog.SetPath(" ")
            WithMsgBox(DialogResult.OK, Sub() dialog.cmd_OK.PerformClick())
            Assert.Equal(DialogResult.None, dialog.DialogResult)
            ' A fresh GUID under the temp folder names a folder that does not exist, so OK asks
            ' first. No keeps the form open, and Yes accepts.
            dialog.SetPath(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString()))
            WithMsgBox(DialogResult.No, Sub() dialog.cmd_OK.PerformClick())
            Assert.Equal(DialogResult.None, dialog.DialogResult)
            WithMsgBox(DialogResult.Yes, Sub() dialog.cmd_OK.PerformClick())
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
        End Using
    End Sub

End Class
