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
            ' leaveOpen is True so disposing s writes the gzip footer into x without closing x. x
            ' must only be read after that Dispose.
            s = New GZipStream(x, CompressionMode.Compress, True)
DoIt:
            s.Write(b, 0, b.Length)
            s.Dispose()
            x.Position = 0

SetSize:
            ' A VB array bound is the last index, so o gets x.Length + 1 bytes and its final byte
            ' stays zero. DeCompressByt counts on that trailing byte when it locates the stored
            ' size.
            o = New Byte(CInt(x.Length)) {}
Read:
            x.Read(o, 0, o.Length)
            x.Dispose()
Password:
            If Not d = "" Then
Crypt:
                o = EnCryptFunctions.ZendariaEncrypt(o, d)
            End If
ReturnFinal:
            e = o
            Exit Try
        Catch ex As Exception
            ' Any failure, including Nothing input, gives Nothing and is not reported.
            e = Nothing
        End Try
        Return e
    End Function

    ''' <summary>
    ''' Returns Nothing for Nothing input, a negative stored size or any exception, and errors are
    ''' not reported.
    ''' </summary>
    Public Function DecompressByte(ByVal byteCompressed() As Byte, Optional ByVal Password As String = "") As Byte()
        Return DeCompressByt(byteCompressed, Password)
    End Function

    Private Function DeCompressByt(ByVal b() As Byte, Optional ByVal d As String = "") As Byte()

        Dim e() As Byte
        Dim o() As Byte
        Dim s() As Byte
        Dim y As GZipStream
        Dim as1 As MemoryStream
        Dim sz() As Byte
        Dim bm As Integer
        ' Data is copied in 81920-byte chunks, and Math.Min keeps each read within the remaining
        ' count.
        Dim buf(81919) As Byte
        Dim ms As MemoryStream
        Dim total As Integer
        Dim n As Integer
        Try
Free:
            If b Is Nothing Then
ReturnNULL:
                e = Nothing
                Exit Try
            End If

Prepare:
            o = b
Encrypted:
            ' Decryption must come first, because the size field lies inside the decrypted gzip
            ' data.
            If Not d = "" Then
Decrypt:
                o = EnCryptFunctions.ZendariaDecrypt(o, d)
            End If
ToStream:
            as1 = New MemoryStream(o)
Zip_Stream:
            y = New GZipStream(as1, CompressionMode.Decompress, True)
Extract_Size:
            ReDim sz(3)

ADAPT:
            ' The last four gzip bytes hold the input length mod 2^32, little-endian. CompressByt
            ' leaves one extra byte after them, which is why this reads at Length - 5. For
            ' example, a 100000-byte original stores A0 86 01 00, so bm = 100000. Data shorter
            ' than 5 bytes makes the position negative and ends in the Catch.
            as1.Position = (as1.Length - 5)
            as1.Read(sz, 0, 4)

            bm = BitConverter.ToInt32(sz, 0)

            ' The gzip stream reads from as1's current position, so as1 must be rewound after the
            ' size was peeked.
            as1.Position = 0

            ' A stored size of 2 GiB or more reads as negative and yields Nothing.
            If bm < 0 Then
                y.Dispose()
                as1.Dispose()
                e = Nothing
                Exit Try
            End If

            ms = New MemoryStream()
            total = 0
INSIDE:
            ' Reads stop at bm bytes or when the stream ends early, so the result is never longer
            ' than the stored size but can be shorter. A bm of 0 gives an empty array.
            Do While total < bm
                n = y.Read(buf, 0, Math.Min(buf.Length, bm - total))
                If n <= 0 Then Exit Do
                ms.Write(buf, 0, n)
                total += n
            Loop
            s = ms.ToArray()
            ms.Dispose()
DisposeIt:
            y.Dispose()
ReturnFinal:
            as1.Dispose()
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
LoadToResult:
            z = New BinaryReader(fs)
PL:
            ' FileLen returns a Long, so files over Integer.MaxValue bytes overflow CInt and are
            ' reported.
            l = CInt(FileLen(Path))
Read:
            rx = z.ReadBytes(l)
CloseFile:
            fs.Close()
CloseReader:
            z.Close()
ReturnFinal:
            r = rx
            Exit Try
        Catch ex As Exception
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
Info:
            p = New FileStream(d, FileMode.Create)
Save:
            s = New BinaryWriter(p)
Output:
            s.Write(b)
CloseIt:
            s.Close()
            p.Close()
ReturnFinal:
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

        ' Empty text gives Nothing, not an empty array.
        ok = str = ""

        If ok Then
            b = Nothing
            Return b
        End If

        Try

            b = TEncoding.GetBytes(str)
ChkP:
            If b Is Nothing Then
                b = Nothing
                Exit Try
            End If
CmP:
            b = CompressByte(b, "")
Low:
            If Not Passwd = "" Then
Compress:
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
ChkS:
        If ok Then
            b = ""
            Return b
        End If
        Try
Low:
            If Not Passwd = "" Then
Decrypt:
                str = EnCryptFunctions.ZendariaDecrypt(str, Passwd)
            End If
CmP:
            str = DecompressByte(str, "")
Conv:
            ' GetString throws on Nothing when decompression failed, so this path returns Nothing.
            b = TEncoding.GetString(str)
        Catch ex As Exception
            b = Nothing
        End Try
        Return b
    End Function

    Public Function CompressString(str As String, Password As String, TextEncoding As Encoding) As String
        Return DirectCast(CompS(str, Password, TextEncoding), String)
    End Function

    Private Function CompressStr(str As String, Passwd As String, TextEncoding As Encoding) As String
        Dim b As String
        Dim ok As Boolean
Compress:
        ok = str = ""
nt:
        If ok Then
            b = ""
            GoTo rt
        End If
        Try
            ' A Nothing result from CompressStringToBytes makes ToBase64String throw, which is
            ' reported and returns "".
            b = DirectCast(EncS(CompressStringToBytes(str, Passwd, TextEncoding)), String)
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
Load:

            ' Invalid base64 lands in the Catch and gives "". A failure inside DecS comes back as
            ' Nothing, so callers can get either.
            b = DirectCast(DecS(Convert.FromBase64String(str), Passwd, TextEncoding), String)
        Catch ex As Exception
            b = ""
        End Try
Dncp:
        Return b
    End Function

    Public Function CompressString(str As String, Optional ByVal Password As String = "") As String
        'Always use UTF8 for converting strings to byte
        Return DirectCast(CompS(str, Password, Encoding.UTF8), String)
    End Function


    ''' <summary>
    ''' Must be paired with the UTF8 CompressString, since a different encoding on either side
    ''' garbles the text.
    ''' </summary>
    Public Function DeCompressString(str As String, Optional ByVal Password As String = "") As String
        Return DirectCast(DecompS(str, Password, Encoding.UTF8), String)
    End Function

    Public Function CompressFile(ByVal Source As String, ByVal Destination As String, Optional ByVal Password As String = "") As Boolean
        Return CompressFile1(Source, Destination, Password)
    End Function

    Private Function CompressFile1(ByVal Source As String, ByVal Destination As String, Optional ByVal Password As String = "") As Boolean
        Dim b As Boolean
        Dim ok As Boolean
        Dim s() As Byte
        Try


            ' A missing source returns False without a report.
            ok = Not File.Exists(Source)
Handle:
            If ok Then
Ret:
                b = False
                Exit Try
            End If
Load:
            s = CType(CompT(Source), Byte())
Comp:
            s = CompressByte(s, Password)
Folder:
            mSystem.CreateFolderIfNotExists(Destination, True)
CmP:

            ' If CompressByte failed, s is Nothing and WriteAllBytes throws, so the failure is
            ' reported and False returned.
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
Check:

            If ok Then
Ret:
                b = False
                Exit Try
            End If
Load:
            s = File.ReadAllBytes(Source)
Compress:
            s = DecompressByte(s, Password)
CmP:
            ' Undecodable source data gives Nothing here too, and the write throws. No folder is
            ' created for Destination on this path.
            File.WriteAllBytes(Destination, s)
Done:
            b = True
        Catch exp As Exception
            MiraLio.EEr.mEEr.Report(exp, q.am.bmr(10670), "", Nothing)
            b = False
        End Try

        Return b
    End Function

    Friend Function AlwaysTrue() As Boolean
        Return True
    End Function

    Friend Function AlwaysFalse() As Boolean
        Return False
    End Function

    Friend Sub Dispose(ByVal s As Object)
        CType(s, Stream).Dispose()
    End Sub

    Friend Sub SetPosVal(s As Object, v As Long)
        CType(s, MemoryStream).Position = v
    End Sub

    Friend Function GetLen(s As Object) As Long
        Return CType(s, MemoryStream).Length
    End Function

    Friend Sub ClearError()
        Err.Clear()
    End Sub

    Friend Function Comp(a As Object, b As Object, c As Boolean) As Integer
        ' A c of True compares case-insensitively through CompareMethod.Text. The result is -1, 0
        ' or 1.
        Return StrComp(DirectCast(a, String), DirectCast(b, String), If(c, CompareMethod.Text, CompareMethod.Binary))
    End Function

    Friend Function ReadBytes(s As Object, a As Object, b As Integer, c As Integer) As Integer
        Return CType(s, MemoryStream).Read(CType(a, Byte()), b, c)
    End Function

    Friend Function ReadBytesV2(s As Object, a As Object, b As Integer, c As Integer) As Integer
        Return CType(s, GZipStream).Read(CType(a, Byte()), b, c)
    End Function

    Friend Sub CloseStreamX(s As Object)
        CType(s, Stream).Close()
    End Sub

    Friend Sub CloseBinaryReader(s As Object)
        CType(s, BinaryReader).Close()
    End Sub

    Friend Sub CloseBinaryWriter(s As Object)
        CType(s, BinaryWriter).Close()
    End Sub

    Friend Sub SetError(s As Object)
        Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(CType(s, Exception))
    End Sub

    Friend Function CompS(a As Object, b As Object, c As Object) As Object
        Return CompressStr(DirectCast(a, String), DirectCast(b, String), CType(c, Encoding))
    End Function

    Friend Function EncS(a As Object) As Object
        Return Convert.ToBase64String(CType(a, Byte()))
    End Function

    Friend Function DecS(a As Object, b As Object, c As Object) As Object
        Return DeCompressBytesToString(CType(a, Byte()), DirectCast(b, String), CType(c, Encoding))
    End Function

    Friend Function DecompS(a As Object, b As Object, c As Object) As Object
        Return DeCompressStr(DirectCast(a, String), DirectCast(b, String), CType(c, Encoding))
    End Function

    Friend Function CompT(ByVal a As Object) As Object
        Return File.ReadAllBytes(DirectCast(a, String))
    End Function

End Module
End Namespace
