Option Strict On
Option Explicit On
Namespace App.Mixing
''' <summary>
''' A enc/decrypter that is fast and lightweight, but not optimal
''' </summary>
Friend Module KeyedByteMixer

    ''' <summary>
    ''' Swap two bytes
    ''' </summary>
    Private Sub Swap(ByRef a As Byte, ByRef b As Byte)
        Dim c As Byte = a
        a = b
        b = c
    End Sub

    ''' <summary>
    ''' Cypher a byte array using a simple cypher
    ''' </summary>
    ''' <param name="invalue">Bytes to be cyphered</param>
    ''' <returns>Cyphered bytes</returns>
    Friend Function MixBytes(ByVal invalue() As Byte, Optional ByVal CompressionKey As String = "") As Byte()
        ' An empty key or fewer than 255 bytes leaves the data unscrambled.
        If CompressionKey = "" Then
            Return invalue
        End If
        Try

            If invalue Is Nothing Then
                Return Nothing
            End If
            If invalue.Length < 255 Then
                Return invalue
            End If

            ' Arrays are reference types, so the caller's array is changed in place and also
            ' returned.
            Dim data As Byte() = invalue
            Dim keyBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(CompressionKey)
            Dim i As Integer
            For i = 0 To keyBytes.Length - 1
                ' Position i is swapped with key byte i modulo the length. The key may not have
                ' more bytes than the data, or index i goes out of range, which logs and returns
                ' Nothing.
                keyBytes(i) = CByte(keyBytes(i) Mod data.Length)
                Swap(data(i), data(keyBytes(i)))
            Next
            Return data
        Catch ex As Exception
            t.ErrorLogger.HandleError(ex, "")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Decypher cyphered bytes
    ''' </summary>
    ''' <param name="invalue">Bytes to be decyphered</param>
    ''' <returns>Decyphered bytes</returns>
    Friend Function UnmixBytes(ByVal invalue() As Byte, Optional ByVal CompressionKey As String = "") As Byte()
        If CompressionKey = "" Then
            Return invalue
        End If
        Try

            If invalue Is Nothing Then
                Return Nothing
            End If
            If invalue.Length < 255 Then
                Return invalue
            End If

            Dim data As Byte() = invalue
            Dim keyBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(CompressionKey)
            Dim i As Integer
            ' Each swap undoes itself, so the same swaps in reverse order restore the data.
            ' Example: key bytes 3 and 7 swap (0,3) then (1,7) when mixing, and (1,7) then (0,3)
            ' here.
            For i = keyBytes.Length - 1 To 0 Step -1
                keyBytes(i) = CByte(keyBytes(i) Mod data.Length)
                Swap(data(i), data(keyBytes(i)))
            Next
            Return data
        Catch ex As Exception
            t.ErrorLogger.HandleError(ex, "")
            Return Nothing
        End Try
    End Function

End Module

End Namespace
