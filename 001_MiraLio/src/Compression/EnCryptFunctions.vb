Namespace Compression
Friend Module EnCryptFunctions
    ''' <summary>
    ''' Exchanges two bytes in place through a temporary, so both callers' swaps alter the array
    ''' elements they pass.
    ''' </summary>
    Private Sub DoiCho(ByRef a As Byte, ByRef b As Byte)
        Dim TG As Byte
        TG = a
        a = b
        b = TG
    End Sub
    Friend Function ZendariaEncrypt(ByVal b() As Byte, Optional ByVal Password As String = "") As Byte()
        Return _ZendariaEncrypt(b, Password)
    End Function
    Private Function _ZendariaEncrypt(ByVal b() As Byte, Optional ByVal Password As String = "") As Byte()
        Try
            If Password = "" Then Return b
            If b Is Nothing Then Return Nothing
            ' Arrays shorter than 255 bytes, an empty password or a missing array come back
            ' unchanged.
            If b.Length < 255 Then Return b
            Dim bs() As Byte = b
            Dim bPass() As Byte = System.Text.Encoding.UTF8.GetBytes(Password)
            Dim i As Integer
            For i = 0 To (bPass.Length - 1)
                ' Each password byte becomes a swap target below the array length; with length
                ' 255, byte 255 maps to 0.
                bPass(i) = bPass(i) Mod bs.Length
                ' For password "AB" (65, 66), position 0 swaps with 65, then 1 with 66.
                DoiCho(bs(i), bs(bPass(i)))
            Next
            Return bs

        Catch ex As Exception
            ' Any exception is reported and yields Nothing.
            MiraLio.EEr.Report(ex, "ZendariaEncrypt", "", Nothing)
            Return Nothing
        End Try
    End Function
    Friend Function ZendariaDecrypt(ByVal b() As Byte, Optional ByVal Password As String = "") As Byte()
        Return _ZendariaDecrypt(b, Password)
    End Function
    Private Function _ZendariaDecrypt(ByVal b() As Byte, Optional ByVal Password As String = "") As Byte()
        Try
            If Password = "" Then Return b
            If b Is Nothing Then Return Nothing
            If b.Length < 255 Then Return b
            ' Works on a copy, so the caller's array keeps its contents.
            Dim bs() As Byte = CType(b.Clone(), Byte())
            Dim bPass() As Byte = System.Text.Encoding.UTF8.GetBytes(Password)
            Dim i As Integer
            ' Replays the same swaps backwards: for "AB", 1↔66 first, then 0↔65, restoring the
            ' original order.
            For i = (bPass.Length - 1) To 0 Step -1
                bPass(i) = bPass(i) Mod bs.Length
                DoiCho(bs(i), bs(bPass(i)))
            Next
            Return bs

        Catch ex As Exception
            MiraLio.EEr.Report(ex, "ZendariaDecrypt", "", Nothing)
            Return Nothing
        End Try
    End Function
End Module
End Namespace
