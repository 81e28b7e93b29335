Imports App.Core

Public Class MyADOTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with both tables emptied.
    ''' </summary>
    Public Sub New()
        ResetDatabase()
    End Sub

    <Fact>
    Public Sub IniQueryFiltersTheSections()
        Dim ini As String = AppUtilities.STF_PATH & "ado\Cloud\FolderPrivileges.ini"
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(ini))
        IO.File.WriteAllText(ini, "[1]" & vbNewLine & "File=C:\a" & vbNewLine & "Read=True" & vbNewLine &
                                  "[2]" & vbNewLine & "File=C:\b" & vbNewLine & "Read=False" & vbNewLine)
        ' The FROM clause names an ini file path. Each section is read as a row with its keys as
        ' columns, and the WHERE picks only section [2].
        Dim rows As DataRow() = Database.GetDataRows("SELECT * FROM " & ini & " WHERE File='C:\b'")
        Assert.Single(rows)
        Assert.Equal("False", rows(0)("Read"))
        ' A query on an ini file that does not exist returns Nothing rather than throwing.
        Assert.Null(Database.GetDataRow("SELECT * FROM " & AppUtilities.STF_PATH & "none\Cloud\FolderPrivileges.ini WHERE File='C:\b'"))
    End Sub

    <Fact>
    Public Sub DeleteWithoutFromRunsOnMariaDB()
        Dim keep As Integer = AddUser("keep", "", "", "")
        Dim gone As Integer = AddUser("gone", "", "", "")
        ' A DELETE with no FROM keyword must affect exactly one row and leave the other user.
        Assert.Equal(1, Database.Execute("DELETE Erp_Users WHERE ID = " & CStr(gone)))
        Assert.Equal({keep}, Database.GetDataRows("SELECT ID FROM Erp_Users").Select(Function(r) CInt(r("ID"))).ToArray())
    End Sub

End Class
