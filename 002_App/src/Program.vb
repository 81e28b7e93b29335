Namespace App
''' <summary>
''' The start: reads the settings and shows the users screen in a plain window of its size.
''' </summary>
Friend Module Program

    Friend Sub Main()
        App.Core.AppUtilities.LoadSettings()
        Application.EnableVisualStyles()
        Dim users As New ZendariaServer.uUsers
        Dim mainForm As New Form
        mainForm.Text = My.Application.Info.Title
        mainForm.ClientSize = users.Size
        users.Dock = DockStyle.Fill
        mainForm.Controls.Add(users)
        Application.Run(mainForm)
    End Sub

End Module
End Namespace
