Imports MySqlConnector
Imports System.Text.RegularExpressions

Namespace ZendariaServer
''' <summary>
''' Database access through MySqlConnector, with the connection string of the setting ConnectionString. New SQL
''' passes its values as ? parameters. A failure is logged and gives Nothing (Execute: -1).
''' </summary>
Friend Class MyADO

    ''' <summary>
    ''' A query that reads an .ini file: SELECT * FROM path.ini [WHERE filter]
    ''' </summary>
    Private Shared ReadOnly IniQuery As New Regex("^\s*SELECT\s+\*\s+FROM\s+(.+?\.ini)(?:\s+WHERE\s+(.*?))?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

    ''' <summary>
    ''' T-SQL's DELETE table WHERE ..., which MariaDB only takes with FROM
    ''' </summary>
    Private Shared ReadOnly DeleteWithoutFrom As New Regex("^\s*DELETE\s+(?!FROM\s)", RegexOptions.IgnoreCase)

    ''' <summary>
    ''' The rows of a query. When it reads from an .ini file, each [section] is a row, its
    ''' key=value lines are the columns, and WHERE filters the rows as a DataTable.Select
    ''' expression; a missing file gives no rows.
    ''' </summary>
    Friend Function GetDataRows(ByVal sql As String, ParamArray args() As Object) As DataRow()
        Try
            Dim ini As Match = IniQuery.Match(sql)
            If ini.Success Then
                If Not IO.File.Exists(ini.Groups(1).Value) Then Return New DataRow() {}
                Return ReadIni(ini.Groups(1).Value).Select(ini.Groups(2).Value)
            End If
            Using cn As MySqlConnection = Open(), cmd As MySqlCommand = NewCommand(cn, sql, args), adapter As New MySqlDataAdapter(cmd)
                Dim table As New DataTable
                adapter.Fill(table)
                Return table.Select()
            End Using
        Catch ex As Exception
            ErrorLogger.HandleError(ex, sql)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The first row of a query, or Nothing.
    ''' </summary>
    Friend Function GetDataRow(ByVal sql As String, ParamArray args() As Object) As DataRow
        Dim rows() As DataRow = GetDataRows(sql, args)
        If rows Is Nothing OrElse rows.Length = 0 Then Return Nothing
        Return rows(0)
    End Function

    ''' <summary>
    ''' Runs a command and gives the rows it affected.
    ''' </summary>
    Friend Function Execute(ByVal sql As String, ParamArray args() As Object) As Integer
        Try
            ' The server here is MariaDB, which refuses T-SQL's DELETE without FROM; the command
            ' is sent with the FROM added, which T-SQL takes as well.
            sql = DeleteWithoutFrom.Replace(sql, "DELETE FROM ", 1)
            Using cn As MySqlConnection = Open(), cmd As MySqlCommand = NewCommand(cn, sql, args)
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            ErrorLogger.HandleError(ex, sql)
            Return -1
        End Try
    End Function

    Private Shared Function Open() As MySqlConnection
        Dim cn As New MySqlConnection(App.Core.AppUtilities.SettingsStore.Item("ConnectionString", "", True))
        cn.Open()
        Return cn
    End Function

    Private Shared Function NewCommand(ByVal cn As MySqlConnection, ByVal sql As String, ByVal args() As Object) As MySqlCommand
        Dim cmd As New MySqlCommand(sql, cn)
        For Each arg As Object In args
            cmd.Parameters.AddWithValue("?", arg)
        Next
        Return cmd
    End Function

    Private Shared Function ReadIni(ByVal path As String) As DataTable
        Dim table As New DataTable
        Dim row As DataRow = Nothing
        For Each line As String In IO.File.ReadAllLines(path)
            line = line.Trim
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                row = table.NewRow()
                table.Rows.Add(row)
            ElseIf row IsNot Nothing AndAlso line.Contains("=") Then
                Dim key As String = line.Substring(0, line.IndexOf("=")).Trim
                If Not table.Columns.Contains(key) Then table.Columns.Add(key)
                row(key) = line.Substring(line.IndexOf("=") + 1).Trim
            End If
        Next
        Return table
    End Function

End Class
End Namespace
