''' <summary>
''' Checks user templates, the HTML5 template and config, and start-up windows, with each test first
''' clearing its user's rows in the html5 database. The template commands take comma-separated
''' fields, while the HTML ones use pipes.
''' </summary>
Public Class TemplateTests

    <Fact>
    Public Sub UserTemplateAddEditReadDelete()
        Sql("html5", "delete from tbl_template where user_id = 'ouser1'")
        Assert.Equal("1", Run("0033", "ouser1,LAYOUT,main,a=1,b=2"))
        ' Adding a template under a name already in use answers 0.
        Assert.Equal("0", Run("0033", "ouser1,LAYOUT,main,other"))
        Assert.Equal("1", Run("0033", "ouser1,WATCH,w1,PTT AOT"))
        Assert.Equal("1", Run("0034", "ouser1,LAYOUT,main,a=3"))
        ' An edit with no content and an add with no name both answer 0.
        Assert.Equal("00", Run("0034", "ouser1,LAYOUT,main") & Run("0033", "ouser1,LAYOUT"))
        Assert.StartsWith("LAYOUT|main|a=3|", Run("0032", "ouser1|LAYOUT|main"))
        Assert.Equal("1", Run("0035", "ouser1,LAYOUT,main"))
        ' After LAYOUT main is deleted, an empty type and name list the one WATCH template left.
        Assert.StartsWith("WATCH|w1|PTT AOT|", Run("0032", "ouser1||"))
        Assert.DoesNotContain("^", Run("0032", "ouser1||"))
    End Sub

    <Fact>
    Public Sub Html5TemplateAndConfigSetThenGet()
        Sql("html5", "delete from tbl_html5_user where user_id = 'ouser2'")
        Run("HTML001", "ouser2|{""w"":1}")
        Assert.Equal("{""w"":1}", Run("HTML004", "ouser2"))
        Assert.Equal("N", Run("HTML005", "ouser2"))
        Run("HTML002", "ouser2|theme=dark")
        ' A third field of Y sets the flag that HTML005 reads back.
        Run("HTML001", "ouser2|{""w"":2}|Y")
        Assert.Equal("{""w"":2}", Run("HTML004", "ouser2"))
        Assert.Equal("Y", Run("HTML005", "ouser2"))
        Assert.Equal("theme=dark", Run("HTML003", "ouser2"))
    End Sub

    <Fact>
    Public Sub StartUpWindowsSetGetDelete()
        Sql("html5", "delete from tbl_startup_window where user_id = 'ouser3'")
        Run("HTML006", "ouser3|main|w1|GRAPH|x=1")
        Run("HTML006", "ouser3|main|w2|QUOTE|x=2")
        Run("HTML006", "ouser3|other|w1|GRAPH|x=3")
        Assert.Equal("main|w1|GRAPH|x=1^main|w2|QUOTE|x=2^other|w1|GRAPH|x=3", Run("HTML007", "ouser3"))
        ' Deleting a window group answers the count removed, 2.
        Assert.Equal("2", Run("HTML008", "ouser3|main"))
        Assert.Equal("other|w1|GRAPH|x=3", Run("HTML007", "ouser3"))
        Run("0033", "ouser3,LAYOUT,other,x")
        Assert.Equal("1", Run("HTML013", "ouser3|other"))
        ' HTML013 removed both the other windows and the other layout template.
        Assert.Equal("", Run("HTML007", "ouser3") & Run("0032", "ouser3||"))
    End Sub
End Class
