<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the dialogs that the program opens while a test's action runs, and resets the database.
''' </summary>
Friend Module Helpers

    ''' <summary>
    ''' Runs action; the first visible form that match accepts while it runs is handed to answer.
    ''' </summary>
    Friend Sub WithDialog(ByVal match As Func(Of Form, Boolean), ByVal answer As Action(Of Form), ByVal action As Action)
        Dim answered As Boolean = False
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                           If Not answered AndAlso f.Visible AndAlso match(f) Then
                                               answered = True
                                               timer.Stop()
                                               answer(f)
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Assert.True(answered, "no dialog was shown")
    End Sub

    Friend Sub WithDialog(Of T As Form)(ByVal answer As Action(Of T), ByVal action As Action)
        WithDialog(Function(f) TypeOf f Is T, Sub(f) answer(CType(f, T)), action)
    End Sub

    ''' <summary>
    ''' Runs action and answers the message box that it shows.
    ''' </summary>
    Friend Sub WithMsgBox(ByVal result As DialogResult, ByVal action As Action)
        WithDialog(Function(f) f.GetType().Name = "MessageBoxForm", Sub(f) f.DialogResult = result, action)
    End Sub

    Friend ReadOnly Property Database As ZendariaServer.MyADO
        Get
            Return App.Core.AppUtilities.Database
        End Get
    End Property

    ''' <summary>
    ''' Loads the program's settings and empties both tables.
    ''' </summary>
    Friend Sub ResetDatabase()
        App.Core.AppUtilities.LoadSettings()
        Assert.NotEqual(-1, Database.Execute("DELETE FROM Erp_Users"))
        Database.Execute("DELETE FROM Erp_UserLogs")
    End Sub

    Friend Function AddUser(ByVal name As String, ByVal pass As String, ByVal fullName As String, ByVal description As String) As Integer
        Database.Execute("INSERT INTO Erp_Users(Username, UserPass, FullName, Description) VALUES (?, ?, ?, ?)", name, pass, fullName, description)
        Return CInt(Database.GetDataRow("SELECT ID FROM Erp_Users WHERE Username = ?", name)("ID"))
    End Function

End Module
