Option Strict On
Option Explicit On
Imports System.IO
Imports System.IO.Compression

Namespace App.Data
''' <summary>
''' Compression metods
''' </summary>
Friend Module DataCodec

    ''' <summary>
    ''' Compress byte array to a byte array in gzip format
    ''' </summary>
    ''' <param name="input">Bytes to be compressed</param>
    ''' <param name="CompressionKey">Key to obfuscate</param>
    ''' <returns>Byte array or nothing on error</returns>
    Friend Function Compress(ByVal input As Byte(), Optional ByVal CompressionKey As String = "") As Byte()
        Dim buffer As Byte()
        Dim result As Byte()
        Dim ms As MemoryStream
        Dim gs As GZipStream

        ' A Nothing input throws, is logged, and gives Nothing.
        Try
            ms = New MemoryStream
            ' leaveOpen is True so the MemoryStream survives gs.Dispose, which must run before
            ' reading because it writes the gzip footer.
            gs = New GZipStream(ms, CompressionMode.Compress, True)
            gs.Write(input, 0, input.Length)
            gs.Dispose()
            ms.Position = 0
            ' ReDim takes an upper bound, so buffer is one byte longer than the gzip data and ends
            ' in a zero byte. Decompress relies on that extra byte when it reads the size at
            ' Length - 5.
            ReDim buffer(CInt(ms.Length))
            ms.Read(buffer, 0, buffer.Length)
            ms.Dispose()

            ' Scrambling runs after compression; Decompress undoes it before unzipping.
            If CompressionKey <> "" Then
                buffer = App.Mixing.KeyedByteMixer.MixBytes(buffer, CompressionKey)
            End If

            result = buffer

        Catch ex As Exception
            t.ErrorLogger.HandleError(ex, "")
            result = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Decompress gzip compressed bytes
    ''' </summary>
    ''' <param name="input">Compressed bytes</param>
    ''' <param name="CompressionKey">Key to obfuscate</param>
    ''' <param name="ex">Error exception, nothing if no error</param>
    ''' <returns>Original bytes or nothing on error</returns>
    Friend Function Decompress(ByVal input As Byte(), Optional ByVal CompressionKey As String = "", Optional ByRef ex As Exception = Nothing) As Byte()
        Dim data As Byte()
        Dim result As Byte()
        Dim ms As MemoryStream
        Dim gs As GZipStream
        Dim lengthBytes() As Byte

        ' Errors are not logged here; they are handed back through ex.
        Try

            If input Is Nothing Then
                Return Nothing
            End If

            data = input

            If CompressionKey <> "" Then
                data = App.Mixing.KeyedByteMixer.UnmixBytes(data, CompressionKey)
            End If

            ms = New MemoryStream(data)
            gs = New GZipStream(ms, CompressionMode.Decompress, True)

            ReDim lengthBytes(3I)

            'Read the file length
            ms.Position = ms.Length - 5
            ms.Read(lengthBytes, 0I, 4I)

            Dim FileLen As Integer = BitConverter.ToInt32(lengthBytes, 0I)

            'Read the file
            ms.Position = 0 'Restart the stream

            ' An empty original gives a size of 0 and an empty array.
            ReDim result(FileLen - 1I)
            ' One Read may return fewer bytes than asked, so reading goes on until FileLen bytes
            ' came or the stream ends.
            Dim done As Integer = 0I
            Do While done < FileLen
                Dim count As Integer = gs.Read(result, done, FileLen - done)
                If count = 0I Then Exit Do
                done += count
            Loop
            gs.Dispose()
            ms.Dispose()

            Return result

        Catch exth As Exception
            ex = exth
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Read a entire file to a Byte array or nothing on error
    ''' </summary>
    ''' <param name="FilePath">Path to the file</param>
    ''' <returns>Contents</returns>
    Friend Function ReadAllBytesFrom(ByVal FilePath As String) As Byte()
        Try
            Dim data As Byte()
            ' Read access that lets others go on writing, so read-only files and files open for
            ' writing can be read.
            Using stream As New FileStream(FilePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Dim reader As New BinaryReader(stream)
                ' CInt throws for files larger than Integer.MaxValue bytes, which returns Nothing.
                Dim length As Integer = CInt(FileLen(FilePath))
                data = reader.ReadBytes(length)
                stream.Close()
                reader.Close()
                Return data
            End Using
        Catch ex As Exception
            t.ErrorLogger.HandleError(ex, "")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Write file
    ''' </summary>
    ''' <param name="contents">File contents</param>
    ''' <param name="FilePath">Path to the file</param>
    ''' <returns>True on success, False on error</returns>
    Friend Function WriteAllBytesTo(ByVal contents As Byte(), ByVal FilePath As String) As Boolean
        Try
            ' FileMode.Create truncates an existing file. Nothing contents throws and returns
            ' False.
            Using stream As New FileStream(FilePath, FileMode.Create)
                Dim writer As New BinaryWriter(stream)
                ' Writes the raw bytes with no length prefix.
                writer.Write(contents)
                writer.Close()
                stream.Close()
                Return True
            End Using
        Catch ex As Exception
            t.ErrorLogger.HandleError(ex, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Compress string to a byte array
    ''' </summary>
    ''' <param name="String">String to be compressed</param>
    ''' <param name="CompressionKey">Key to obfuscate</param>
    ''' <param name="Encoder">Which text encoder should be used</param>
    ''' <returns>Byte array</returns>
    Friend Function EncodeTextToBytes(ByVal [String] As String, ByVal CompressionKey As String, ByVal Encoder As System.Text.Encoding) As Byte()
        ' Empty input returns Nothing, not an empty array.
        If [String] = "" Then
            Return Nothing
        End If

        Try
            Dim data As Byte() = Encoder.GetBytes([String])

            If data Is Nothing Then
                Return Nothing
            End If
            ' Compressing without a key and mixing here gives the same bytes as Compress(data,
            ' CompressionKey).
            data = Compress(data, "")
            If CompressionKey <> "" Then
                data = App.Mixing.KeyedByteMixer.MixBytes(data, CompressionKey)
            End If
            Return data
        Catch ex As Exception
            t.ErrorLogger.HandleError(ex, "")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Decompress byte array to string
    ''' </summary>
    ''' <param name="input">Byte array to be decompressed</param>
    ''' <param name="CompressionKey">Key to deobfuscate</param>
    ''' <param name="Encoder">Which text encoder should be used</param>
    ''' <returns>String</returns>
    Friend Function DecodeBytesToText(ByVal input As Byte(), ByVal CompressionKey As String, ByVal Encoder As System.Text.Encoding) As String
        If input Is Nothing Then
            Return ""
        End If
        Try

            Dim data As Byte() = input
            If CompressionKey <> "" Then
                data = App.Mixing.KeyedByteMixer.UnmixBytes(data, CompressionKey)
            End If

            ' Decompress returns Nothing on failure without logging; GetString then throws and
            ' this returns Nothing, while a Nothing input returns "".
            data = Decompress(data)
            Return Encoder.GetString(data)

        Catch ex As Exception
            t.ErrorLogger.HandleError(ex, "")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Compress string to a base64 coded string
    ''' </summary>
    ''' <param name="String">String to be compressed</param>
    ''' <param name="CompressionKey">Key to obfuscate</param>
    ''' <param name="Encoder">Which text encoder should be used</param>
    ''' <returns>String</returns>
    Friend Function EncodeTextToBase64(ByVal [String] As String, ByVal CompressionKey As String, ByVal Encoder As System.Text.Encoding) As String
        If [String] = "" Then
            Return ""
        End If
        Try
            ' A Nothing result from EncodeTextToBytes makes ToBase64String throw, which is logged
            ' and gives "".
            Return Convert.ToBase64String(EncodeTextToBytes([String], CompressionKey, Encoder))
        Catch ex As Exception
            t.ErrorLogger.HandleError(ex, "")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Decompress a base64 coded string to string
    ''' </summary>
    ''' <param name="Base64String">Base64 string to be decompressed</param>
    ''' <param name="CompressionKey">Key to deobfuscate</param>
    ''' <param name="Encoder">Which text encoder should be used</param>
    ''' <returns>String</returns>
    Friend Function DecodeBase64ToText(ByVal Base64String As String, ByVal CompressionKey As String, ByVal Encoder As System.Text.Encoding) As String
        If Base64String = "" Then
            Return ""
        End If
        Try
            ' Invalid Base64 throws FormatException and returns "". The result can still be
            ' Nothing when DecodeBytesToText fails.
            Dim data As Byte() = Convert.FromBase64String(Base64String)
            Return DecodeBytesToText(data, CompressionKey, Encoder)
        Catch ex As Exception
            t.ErrorLogger.HandleError(ex, "")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Compress string to a base64 coded string
    ''' </summary>
    ''' <param name="String">String to be compressed</param>
    ''' <param name="CompressionKey">Key to obfuscate</param>
    ''' <returns>String</returns>
    Friend Function EncodeUtf8Base64(ByVal [String] As String, Optional ByVal CompressionKey As String = "") As String
        ' Pairs with DecodeUtf8Base64; both sides must use the same key.
        Return EncodeTextToBase64([String], CompressionKey, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Decompress a base64 coded string to string
    ''' </summary>
    ''' <param name="String">String to be decompressed</param>
    ''' <param name="CompressionKey">Key to deobfuscate</param>
    ''' <returns>String</returns>
    Friend Function DecodeUtf8Base64(ByVal [String] As String, Optional ByVal CompressionKey As String = "") As String
        Return DecodeBase64ToText([String], CompressionKey, System.Text.Encoding.UTF8)
    End Function

End Module
End Namespace
