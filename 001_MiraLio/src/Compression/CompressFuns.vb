' Gzip-compresses and restores byte arrays, strings and files, with an optional password.
' Compressing runs the gzip output through EnCryptFunctions.ZendariaEncrypt, and decompressing
' runs ZendariaDecrypt before ungzipping. Every public function hands off to a private worker. The
' string path encodes the text, compresses the bytes, then Base64-encodes them; the file path
' reads the whole file into memory and writes the result in one call. Decompression sizes its
' output from the four-byte gzip length trailer, at the offset CompressByt leaves it. Failures
' return Nothing, an empty string or False rather than throwing, and several workers also pass the
' exception to MiraLio.EEr.mEEr.Report.
Imports System.Text
Imports System.IO
Imports System.IO.Compression
Namespace Compression
Public Module CompressFuns

    Public Function CompressByte(ByVal byteSource() As Byte, Optional ByVal Password As String = "") As Byte()
        Return CompressByt(byteSource, Password)
    End Function


    Private Function CompressByt(ByVal b() As Byte, Optional ByVal d As String = "") As Byte()
        Dim e() As Byte
        Dim o() As Byte
        Dim s As GZipStream
        Dim x As MemoryStream

        Try
            x = New MemoryStream()
            ' The third argument leaves x open, so disposing the gzip stream flushes the last
            ' block and trailer into x without closing it; reading x before that Dispose would
            ' miss the trailer.
            s = New GZipStream(x, CompressionMode.Compress, True)
            s.Write(b, 0, b.Length)
            s.Dispose()
            x.Position = 0

            ' A Visual Basic array bound is the last index, so o has x.Length + 1 elements and its
            ' final byte stays zero after the read; DeCompressByt counts on this one extra byte
            ' when it finds the length trailer.
            o = New Byte(CInt(x.Length)) {}
            x.Read(o, 0, o.Length)
            x.Dispose()
            ' Encryption wraps the already compressed bytes, so the same password must be given to
            ' DecompressByte.
            If Not d = "" Then
                o = EnCryptFunctions.ZendariaEncrypt(o, d)
            End If
            e = o
            Exit Try
        Catch ex As Exception
            e = Nothing
        End Try
        Return e
    End Function

    Public Function DecompressByte(ByVal byteCompressed() As Byte, Optional ByVal Password As String = "") As Byte()
        Return DeCompressByt(byteCompressed, Password)
    End Function

    Private Function DeCompressByt(ByVal b() As Byte, Optional ByVal d As String = "") As Byte()

        Dim e() As Byte
        Dim o() As Byte
        Dim s() As Byte
        Dim y As GZipStream
        Dim packed As MemoryStream
        Dim sizeBytes() As Byte
        Dim size As Integer
        Dim buf(81919) As Byte
        Dim ms As MemoryStream
        Dim total As Integer
        Dim n As Integer
        Try
            If b Is Nothing Then
                e = Nothing
                Exit Try
            End If

            o = b
            ' Decryption comes first because the password was applied after compression.
            If Not d = "" Then
                o = EnCryptFunctions.ZendariaDecrypt(o, d)
            End If
            packed = New MemoryStream(o)
            y = New GZipStream(packed, CompressionMode.Decompress, True)
            ReDim sizeBytes(3)

            ' The last four gzip bytes hold the input length mod 2^32, little-endian. CompressByt
            ' leaves one extra byte after them, which is why this reads at Length - 5. For
            ' example, a 100000-byte original stores A0 86 01 00, so size = 100000. Data shorter
            ' than 5 bytes makes the position negative and ends in the Catch.
            packed.Position = (packed.Length - 5)
            packed.Read(sizeBytes, 0, 4)

            size = BitConverter.ToInt32(sizeBytes, 0)

            ' The gzip stream reads from packed's current position, so packed must be rewound after
            ' the size was peeked.
            packed.Position = 0

            ' Original lengths from 2^31 up to 2^32 - 1, or a trailer with its high bit set, read
            ' as negative here and return Nothing.
            If size < 0 Then
                y.Dispose()
                packed.Dispose()
                e = Nothing
                Exit Try
            End If

            ms = New MemoryStream()
            total = 0
            ' Reads stop at size bytes or when the stream ends early, so the result is never longer
            ' than the stored size but can be shorter. A size of 0 gives an empty array.
            Do While total < size
                ' Each read asks for at most the 81920-byte buffer or the bytes still missing,
                ' whichever is less; for size 100000 that is 81920 and then 18080.
                n = y.Read(buf, 0, Math.Min(buf.Length, size - total))
                If n <= 0 Then Exit Do
                ms.Write(buf, 0, n)
                total += n
            Loop
            s = ms.ToArray()
            ms.Dispose()
            y.Dispose()
            packed.Dispose()
            e = s
            Exit Try
        Catch ex As Exception
            e = Nothing

        End Try
        Return e
    End Function

    Private Function ReadFile(Path As String) As Byte()
        Dim r As Byte()
        Dim rx As Byte()
        Dim l As Integer
        Dim fs As FileStream
        Dim z As BinaryReader
        Try
            fs = New FileStream(Path, FileMode.Open)
            z = New BinaryReader(fs)
            ' FileLen returns a Long and CInt throws above Integer.MaxValue, so larger files end
            ' in the Catch.
            l = CInt(FileLen(Path))
            rx = z.ReadBytes(l)
            fs.Close()
            z.Close()
            r = rx
            Exit Try
        Catch ex As Exception
            ' On any open or read error the exception is reported and Nothing is returned.
            MiraLio.EEr.mEEr.Report(ex, q.am.bmr(10498), "", Nothing)
            r = Nothing
        End Try
        Return r
    End Function

    Private Function WriteFile(ByVal b() As Byte, d As String) As Boolean
        Dim o As Boolean
        Dim p As FileStream
        Dim s As BinaryWriter
        Try
            ' FileMode.Create truncates an existing file, so its old content is replaced, not
            ' appended to.
            p = New FileStream(d, FileMode.Create)
            s = New BinaryWriter(p)
            s.Write(b)
            s.Close()
            p.Close()
            o = True
            Exit Try
        Catch exc As Exception
            MiraLio.EEr.mEEr.Report(exc, q.am.bmr(10530), "", Nothing)
            o = False
        End Try
        Return o
    End Function

    Private Function CompressStringToBytes(str As String, Passwd As String, TEncoding As Encoding) As Byte()
        Dim b() As Byte
        Dim ok As Boolean

        ' An empty string returns Nothing before any encoding or compression runs.
        ok = str = ""

        If ok Then
            b = Nothing
            Return b
        End If

        Try

            b = TEncoding.GetBytes(str)
            If b Is Nothing Then
                b = Nothing
                Exit Try
            End If
            ' Compression runs without a password and encryption is applied once afterwards, so
            ' the bytes equal those of CompressByte(b, Passwd).
            b = CompressByte(b, "")
            If Not Passwd = "" Then
                b = EnCryptFunctions.ZendariaEncrypt(b, Passwd)
            End If
        Catch ex As Exception

            MiraLio.EEr.mEEr.Report(ex, q.am.bmr(10564), "", Nothing)
            b = Nothing
        End Try
        Return b

    End Function

    Private Function DeCompressBytesToString(str() As Byte, Passwd As String, TEncoding As Encoding) As String
        Dim b As String

        Dim ok As Boolean

        ok = str Is Nothing
        If ok Then
            b = ""
            Return b
        End If
        Try
            ' Decryption happens here and DecompressByte gets an empty password, so the data is
            ' decrypted only once, matching the compress order.
            If Not Passwd = "" Then
                str = EnCryptFunctions.ZendariaDecrypt(str, Passwd)
            End If
            str = DecompressByte(str, "")
            b = TEncoding.GetString(str)
        Catch ex As Exception
            ' If DecompressByte returns Nothing, GetString throws and this also gives Nothing, so
            ' callers can get Nothing instead of an empty string.
            b = Nothing
        End Try
        Return b
    End Function

    Public Function CompressString(str As String, Password As String, TextEncoding As Encoding) As String
        Return CompressStr(str, Password, TextEncoding)
    End Function

    Private Function CompressStr(str As String, Passwd As String, TextEncoding As Encoding) As String
        Dim b As String
        Dim ok As Boolean
        ok = str = ""
        If ok Then
            b = ""
            GoTo rt
        End If
        Try
            ' If CompressStringToBytes returns Nothing, ToBase64String throws, so the error is
            ' reported and an empty string is returned.
            b = Convert.ToBase64String(CompressStringToBytes(str, Passwd, TextEncoding))
        Catch ex As Exception
            MiraLio.EEr.mEEr.Report(ex, q.am.bmr(10608), "", Nothing)
            b = ""
        End Try
rt:
        Return b
    End Function

    Public Function DeCompressString(str As String, Password As String, TextEncoding As Encoding) As String
        Return DeCompressStr(str, Password, TextEncoding)
    End Function

    Private Function DeCompressStr(str As String, Passwd As String, TextEncoding As Encoding) As String

        Dim b As String
        Dim ok As Boolean


        ok = str = ""

        If ok Then
            b = ""
            GoTo Dncp
        End If
        Try

            ' Malformed Base64 throws FormatException and gives an empty string; failures inside
            ' DeCompressBytesToString return Nothing, which passes through unchanged.
            b = DeCompressBytesToString(Convert.FromBase64String(str), Passwd, TextEncoding)
        Catch ex As Exception
            b = ""
        End Try
Dncp:
        Return b
    End Function

    Public Function CompressString(str As String, Optional ByVal Password As String = "") As String
        'Always use UTF8 for converting strings to byte
        Return CompressStr(str, Password, Encoding.UTF8)
    End Function


    ''' <summary>
    ''' Decoding uses UTF8 to match the single-argument CompressString; text compressed with another
    ''' encoding through the three-argument overload needs that same encoding here.
    ''' </summary>
    Public Function DeCompressString(str As String, Optional ByVal Password As String = "") As String
        Return DeCompressStr(str, Password, Encoding.UTF8)
    End Function

    Public Function CompressFile(ByVal Source As String, ByVal Destination As String, Optional ByVal Password As String = "") As Boolean
        Return CompressFile1(Source, Destination, Password)
    End Function

    Private Function CompressFile1(ByVal Source As String, ByVal Destination As String, Optional ByVal Password As String = "") As Boolean
        Dim b As Boolean
        Dim ok As Boolean
        Dim s() As Byte
        Try


            ok = Not File.Exists(Source)
            If ok Then
                b = False
                Exit Try
            End If
            s = File.ReadAllBytes(Source)
            ' If compression fails, s is Nothing and WriteAllBytes throws, so the Catch reports it
            ' and returns False instead of writing a file.
            s = CompressByte(s, Password)
            mSystem.CreateFolderIfNotExists(Destination, True)

            File.WriteAllBytes(Destination, s)
            s = Nothing
            b = True

        Catch exp As Exception
            MiraLio.EEr.mEEr.Report(exp, q.am.bmr(10640), "", Nothing)
            b = False
        End Try
        Return b
    End Function

    Public Function DeCompressFile(ByVal Source As String, ByVal Destination As String, Optional ByVal Password As String = "") As Boolean
        Return DeCompressFile1(Source, Destination, Password)
    End Function

    Private Function DeCompressFile1(ByVal Source As String, ByVal Destination As String, Optional ByVal Password As String = "") As Boolean
        Dim b As Boolean
        Dim ok As Boolean
        Dim s() As Byte

        Try
            ok = Not File.Exists(Source)

            If ok Then
                b = False
                Exit Try
            End If
            s = File.ReadAllBytes(Source)
            ' A wrong password, damaged data or a negative trailer size gives Nothing, which makes
            ' WriteAllBytes throw and the function return False.
            s = DecompressByte(s, Password)
            File.WriteAllBytes(Destination, s)
            b = True
        Catch exp As Exception
            MiraLio.EEr.mEEr.Report(exp, q.am.bmr(10670), "", Nothing)
            b = False
        End Try

        Return b
    End Function

End Module
End Namespace
