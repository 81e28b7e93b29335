Namespace App.Data
Friend Module Separators

    ''' <summary>
    ''' Joins an application's name and its instance's name into one registration key.
    ''' </summary>
    Friend Const RegChar As String = "|"

End Module
End Namespace
