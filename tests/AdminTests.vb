' The admin pages: subcategories (small_class.aspx) and the site settings (admin/setup.aspx).
Public Class AdminTests
    ReadOnly Browser As New Site()

    <Fact>
    Sub ChoosingCategoryShowsItsSubcategories()
        Dim big = Site.Unique("茶叶")
        ' Seeds one top-level category (empty appertain) and two subcategories whose appertain
        ' names it; compositor should appear as the second cell and toptuijian 1 and 0 as 推荐 and
        ' 不推荐.
        Site.Db("INSERT INTO class (class, compositor, appertain, brs, toptuijian) VALUES ('其他', 1, '', 0, 0), (@p0, 2, '', 0, 0), ('龙井', 1, @p0, 0, 1), ('普洱', 2, @p0, 0, 0)", big)
        Browser.Open("small_class.aspx")
        Assert.Contains("<option value=""" & big & """>", Browser.Html)
        ' Choosing from the drop-down is simulated as a postback whose __EVENTTARGET names it.
        Browser.Post("DropDownList1", big, "__EVENTTARGET", "DropDownList1")
        Assert.Contains("<td>龙井</td><td>1</td><td>推荐</td>", Browser.Html)
        Assert.Contains("<td>普洱</td><td>2</td><td>不推荐</td>", Browser.Html)
    End Sub

    <Fact>
    Sub AddedSubcategoryShowsAtOnce()
        Dim name = Site.Unique("小类")
        Browser.Open("small_class.aspx")
        ' Captures the category the list preselects, or else its first option, because the new
        ' subcategory is filed under it; only one of the two groups is non-empty.
        Dim first = Regex.Match(Browser.Html, "<option selected=""selected"" value=""([^""]*)""|<option value=""([^""]*)""")
        Browser.Post("TextBox1", name, "TextBox2", "3", "RadioButtonList1", "1", "Button1", "添加小类")
        Assert.Contains("<td>" & name & "</td><td>3</td><td>推荐</td>", Browser.Html)
        ' RadioButtonList1 value 1 must show as 推荐 while brs is stored as 0; CONCAT checks
        ' appertain and brs in one query.
        Assert.Equal(first.Groups(1).Value & first.Groups(2).Value & "|0", CStr(Site.Db("SELECT CONCAT(appertain, '|', brs) FROM class WHERE class = @p0", name)))
    End Sub

    ''' <summary>
    ''' Climbs from the test output folder to the site's web.config, which these tests read and
    ''' rewrite.
    ''' </summary>
    ReadOnly Config As String = Path.Combine(AppContext.BaseDirectory, "../../../../src/web.config")

    Function Box(id As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(Browser.Html, "value=""([^""]*)"" name=""" & id & """").Groups(1).Value)
    End Function

    <Fact>
    Sub SetupShowsEverySetting()
        Browser.Open("admin/setup.aspx")
        Dim settings = Regex.Matches(File.ReadAllText(Config), "<add key=""(\w+)"" value=""([^""]*)""")
        ' The file holds 15 appSettings entries, but only the first 14 are expected as boxes on
        ' the setup page.
        Assert.Equal(15, settings.Count)
        For Each setting As Match In settings.Take(14)
            Assert.Equal(setting.Groups(2).Value, Box(setting.Groups(1).Value))
        Next
    End Sub

    ' Saving web.config restarts the application about a second later; requests meanwhile wait for it.
    Sub AwaitRestart()
        Threading.Thread.Sleep(2000)
    End Sub

    <Fact>
    Sub SavedSettingsSurviveRestart()
        Dim original = File.ReadAllText(Config)
        Try
            Browser.Open("admin/setup.aspx")
            Dim name = Site.Unique("商城")
            Browser.Post("setname", name, "b6", "66", "Buttsetup", "保存设置")
            Assert.Equal("修改成功！", Browser.Label("msg"))
            Assert.Contains("<add key=""setname"" value=""" & name & """ />", File.ReadAllText(Config))
            AwaitRestart()
            Browser.Open("admin/setup.aspx")
            Assert.Equal(name, Box("setname"))
            Assert.Equal("66", Box("b6"))
            Assert.Contains("总记录数", Browser.Open("class_list.aspx?action=new"))
        Finally
            ' Restores the file even when an assertion fails, then waits again so the next test
            ' meets a restarted site.
            File.WriteAllText(Config, original)
            AwaitRestart()
        End Try
    End Sub
End Class
