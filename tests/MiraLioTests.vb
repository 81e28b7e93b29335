Imports MiraLio.Compression
Imports MiraLio.DateTime

Public Class MiraLioTests

    <Fact>
    Public Sub StampsReadBackAndBadStampsGiveMinDate()
        ' An eight-digit yyyyMMdd stamp comes back with a time one second past midnight, not at
        ' midnight.
        Assert.Equal(New Date(2026, 12, 16, 0, 0, 1), mDateTime.FixDate2("20261216"))
        ' Fourteen digits add HHmmss.
        Assert.Equal(New Date(2026, 12, 16, 9, 30, 5), mDateTime.FixDateTime2("20261216093005"))
        ' Seventeen digits add three millisecond digits, so "042" reads as 42 ms.
        Assert.Equal(New Date(2026, 12, 16, 9, 30, 5, 42), mDateTime.FixDateTime_hMsm2("20261216093005042"))
        ' Each stamp here is one digit short, has a letter, has month 13 or is Nothing. Each must
        ' return MinDate instead of throwing.
        For Each bad As Date In {mDateTime.FixDate2("2026121"), mDateTime.FixDate2("2026ab16"),
                                 mDateTime.FixDateTime2("2026121609300"), mDateTime.FixDateTime2("20261316093005"),
                                 mDateTime.FixDateTime_hMsm2("2026121609300504"), mDateTime.FixDateTime_hMsm2("2026121609300504x"),
                                 mDateTime.FixDateTime2(Nothing)}
            Assert.Equal(mDateTime.MinDate, bad)
        Next
        ' Each time field is padded to two digits, so 9, 5 and 3 become "09:05:03".
        Assert.Equal("09:05:03", mDateTime.Time2Str(New Date(2026, 1, 1, 9, 5, 3)))
        ' An empty string passed to Date2Str comes back empty rather than as a formatted date.
        Assert.Equal("", mDateTime.Date2Str(""))
    End Sub

    ''' <summary>
    ''' Each row pairs a Gregorian date with the expected lunar date as dd/MM/yyyy. The last row
    ''' checks that a date early in a Gregorian year can still fall in the previous lunar year.
    ''' </summary>
    <Theory>
    <InlineData(2026, 2, 17, "01/01/2026")>
    <InlineData(2025, 1, 29, "01/01/2025")>
    <InlineData(2025, 10, 6, "15/08/2025")>
    <InlineData(2026, 1, 19, "01/12/2025")>
    Public Sub ToLunarGivesTheLunarDate(ByVal year As Integer, ByVal month As Integer, ByVal day As Integer, ByVal lunar As String)
        Assert.Equal(lunar, mDateTime.ToLunar(New Date(year, month, day)))
    End Sub

    <Fact>
    Public Sub BytesRoundTripWithPassword()
        ' Data holds 1000 bytes, indices 0 to 999, filled from a fixed seed so every run packs the
        ' same input.
        Dim data(999) As Byte
        Call New Random(7).NextBytes(data)
        Dim packed() As Byte = CompressFuns.CompressByte(data, "khóa")
        ' Packing with a password must give different bytes than packing without one.
        Assert.NotEqual(CompressFuns.CompressByte(data), packed)
        Assert.Equal(data, CompressFuns.DecompressByte(packed, "khóa"))
        ' Decoding the same array a second time must still give the original, which would fail if
        ' the first call altered packed.
        Assert.Equal(data, CompressFuns.DecompressByte(packed, "khóa"))
        ' Nothing in gives Nothing out rather than an exception.
        Assert.Null(CompressFuns.DecompressByte(Nothing))
    End Sub

    <Fact>
    Public Sub StringsRoundTripInBothOverloads()
        ' The text has many multi-byte characters, so the round trip also tests the string
        ' encoding.
        Dim text As String = "Nhật ký kết nối của người dùng"
        Assert.Equal(text, CompressFuns.DeCompressString(CompressFuns.CompressString(text, "k"), "k"))
        ' This overload takes the encoding explicitly, and both sides must use the same one; the
        ' password here is empty.
        Dim packed As String = CompressFuns.CompressString(text, "", System.Text.Encoding.Unicode)
        Assert.Equal(text, CompressFuns.DeCompressString(packed, "", System.Text.Encoding.Unicode))
    End Sub

    <Fact>
    Public Sub FilesRoundTripIntoANewFolder()
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())
        Dim source As String = IO.Path.Combine(folder, "source.txt")
        ' The "new" subfolder does not exist yet, so CompressFile must create it before writing.
        Dim packed As String = IO.Path.Combine(folder, "new", "packed.gz")
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllText(source, New String("x"c, 5000))
        Try
            Assert.True(CompressFuns.CompressFile(source, packed, "pw"))
            Assert.True(CompressFuns.DeCompressFile(packed, IO.Path.Combine(folder, "back.txt"), "pw"))
            Assert.Equal(IO.File.ReadAllText(source), IO.File.ReadAllText(IO.Path.Combine(folder, "back.txt")))
            ' A missing source file returns False instead of throwing; it runs before the Finally
            ' block removes the folder.
            Assert.False(CompressFuns.CompressFile(IO.Path.Combine(folder, "missing.txt"), packed))
        Finally
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

End Class
