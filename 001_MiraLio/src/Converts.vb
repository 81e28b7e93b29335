Public Module Converts

    ''' <summary>
    ''' The value as text, or DefaultValue for Nothing and DBNull.
    ''' </summary>
    Public Function ToStr(ByVal Value As Object, ByVal DefaultValue As String) As String
        If Value Is Nothing OrElse IsDBNull(Value) Then Return DefaultValue
        Return CStr(Value)
    End Function

    ''' <summary>
    ''' The Integer that the value holds, or DefaultValue when it holds none.
    ''' </summary>
    Public Function ToInt(ByVal Value As Object, ByVal DefaultValue As Integer) As Integer
        Dim result As Integer
        If Value Is Nothing OrElse IsDBNull(Value) Then Return DefaultValue
        If Integer.TryParse(Value.ToString().Trim, result) Then Return result
        Return DefaultValue
    End Function

    ''' <summary>
    ''' MD5 of the text's UTF-8 bytes as 32 lower-case hex digits.
    ''' </summary>
    Public Function GetMD5(ByVal Text As String) As String
        Dim hash() As Byte
        Using md5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            hash = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(Text))
        End Using
        Return BitConverter.ToString(hash).Replace("-", "").ToLowerInvariant()
    End Function

End Module
