' Stand-in for the library's hidden string tables (RS and q.am), which are not part of this
' repository. Every name gives an empty string; nothing here decodes or holds the real texts.
Friend NotInheritable Class RS
    Friend Const Str24812 As String = ""
    Friend Const Str24818 As String = ""
    Friend Const Str24824 As String = ""
    Friend Const Str24836 As String = ""
    Friend Const Str24876 As String = ""
    Friend Const Str24882 As String = ""
    Friend Const Str24952 As String = ""
    Friend Const Str25000 As String = ""
    Friend Const Str25048 As String = ""
    Friend Const Str25056 As String = ""
    Friend Const Str25076 As String = ""
    Friend Const Str25082 As String = ""
    Friend Const Str25088 As String = ""
    Friend Const Str25126 As String = ""
    Friend Const Str25132 As String = ""
    Friend Const Str25138 As String = ""
    Friend Const Str25144 As String = ""
    Friend Const Str25150 As String = ""
    Friend Const Str25156 As String = ""
    Friend Const Str25202 As String = ""
    Friend Const Str25208 As String = ""
    Friend Const Str25214 As String = ""
    Friend Const Str25220 As String = ""
    Friend Const Str25226 As String = ""
    Friend Const Str25232 As String = ""
    Friend Const Str25240 As String = ""
    Friend Const Str25246 As String = ""
End Class

Namespace q
    Friend Module am
        Friend Function bmr(ByVal id As Integer) As String
            Return ""
        End Function
    End Module
End Namespace
