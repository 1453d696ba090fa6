''' <summary>
''' Exercises a service's utility commands end to end: each test sends a command code and argument
''' through Run or Post and compares the returned text. Sql seeds company and query-meaning rows
''' first where a command reads them, and each store check writes its value before reading it back.
''' </summary>
Public Class UtilityTests

    Private Shared Function Bytes(ByVal strMethod As String, ByVal strArg As String, ByVal strName As String) As String
        ' Post's reply is read as Base64 and its bytes as UTF-8, so file contents can be compared
        ' as text.
        Return Text.Encoding.UTF8.GetString(Convert.FromBase64String(Post(strMethod, strArg, strName)))
    End Function

    <Fact>
    Public Sub DateAndTime()
        Assert.Equal(Now.ToString("yyyy-MM-dd"), Run("200"))
        ' Accepts any returned timestamp within a minute of the local clock either way.
        Assert.InRange((Now - Date.Parse(Run("201"))).TotalSeconds, -60, 60)
        Assert.Equal("2024-03-05", Run("500", "3/5/2024"))
        ' 2023 has no February 29, so the expected result is the last valid day, 2023-02-28, while
        ' 2024-02-29 comes back unchanged.
        Assert.Equal("2023-02-28", Run("501", "2023-02-29"))
        Assert.Equal("2024-02-29", Run("501", "2024-02-29"))
    End Sub

    <Fact>
    Public Sub ApplicationAndCacheValues()
        Assert.Equal("a1", Run("204", "BAPP1|a1"))
        Assert.Equal("a1", Run("203", "BAPP1"))
        Assert.Equal("c1", Run("206", "BCACHE1|c1"))
        Assert.Equal("c1", Run("205", "BCACHE1"))
        ' A key written through 204 must not be readable through 205.
        Assert.Equal("", Run("205", "BAPP1"))
    End Sub

    <Fact>
    Public Sub CompressAndUncompress()
        ' Deleting by both symbol and comid before inserting lets the seed rerun without key
        ' clashes.
        Sql("psims", "delete from tbl_company where symbol='BSYM1' or comid=827301; insert into tbl_company (comid, symbol) values (827301, 'BSYM1')")
        Assert.Equal("ก b", Unzip(Run("0030", "ก b")))
        Assert.Equal("ก b", Run("0031", Zip("ก b")))
        Assert.Equal("827301", Unzip(Run("#502", "BSYM1")))
        Assert.Equal(Run("092", "BSYM1|1"), Run("092_C", Zip("BSYM1|1")))
    End Sub

    <Fact>
    Public Sub EncodeAndDecodeSQL()
        ' Quote and backslash each gain a leading backslash; 303 is expected to undo exactly that.
        Assert.Equal("a\'b\\c", Run("302", "a'b\c"))
        Assert.Equal("a'b\c", Run("303", "a\'b\\c"))
    End Sub

    <Fact>
    Public Sub RequestAndServerFacts()
        Sql("psims", "delete from tbl_company where symbol='BSYM2' or comid=827302; insert into tbl_company (comid, symbol) values (827302, 'BSYM2')")
        Sql("prs", "replace into tbl_query_meaning values ('BQ1', 'B meaning')")
        Assert.Equal("POST", Run("0107", "REQUEST_METHOD"))
        Assert.Equal("127.0.0.1", Run("065"))
        Assert.StartsWith("127.0.0.1|", Run("1000"))
        Assert.Contains("BQ1|B meaning", Run("121"))
        Assert.Equal("827302", Run("502", "BSYM2"))
    End Sub

    <Fact>
    Public Sub ThemeFileByteForByteAndNoneOutsideItsFolder()
        Assert.Equal("<theme name=""Default""/>", Bytes("GetThemeBinaryFile", "NameTheme", "Default"))
        ' A path that climbs out of the picture folder must not return web.config contents.
        Assert.DoesNotContain("appSettings", Bytes("GetPictureBinaryFile", "NamePicture", "../web.config"))
    End Sub
End Class
