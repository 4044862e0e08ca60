' The shop's product pages: class_all.aspx, the product list (class_list.aspx) and the booking list (buy.aspx).
Public Class ProductTests
    ReadOnly Browser As New Site()
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets fresh Unique category names,
    ''' apart from rows that other tests leave behind.
    ''' </summary>
    ReadOnly Big As String = Site.Unique("茶叶"), Small As String = Site.Unique("绿茶"), Other As String = Site.Unique("文具")

    ' 25 products 品1..品25 in Big (15 of them also in Small, a subcategory of Big), then 3 in Other.
    Sub New()
        Site.Db("INSERT INTO class (class, compositor, appertain, brs, toptuijian) VALUES (@p0, 1, @p1, 0, 0)", Small, Big)
        For i = 1 To 25
            ' Products 1 to 15 get Small as small_class and 16 to 25 get an empty one, so Big
            ' holds 25 and Small 15.
            Site.Db("INSERT INTO shop_main (name, big_class, small_class, money, vipmoney, jifen) VALUES (@p0, @p1, @p2, 12.5, 10, 2)", Big & "品" & i, Big, If(i <= 15, Small, ""))
        Next
        For i = 1 To 3
            Site.Db("INSERT INTO shop_main (name, big_class, money, vipmoney, jifen) VALUES (@p0, @p1, 3, 3, 0)", Other & "笔" & i, Other)
        Next
    End Sub

    Function Products() As Integer
        ' Counts add-to-cart links, one per product shown.
        Return Regex.Matches(Browser.Html, "AADDFAV.ASPX\?action=on").Count
    End Function

    <Fact>
    Sub ClassAllHasItsTitle()
        Assert.Contains("<title>全部分类</title>", Browser.Open("class_all.aspx"))
    End Sub

    <Fact>
    Sub CategoryShowsItsProductsAndSubcategories()
        Browser.Open("class_list.aspx?ID=" & Uri.EscapeDataString(Small))
        Assert.Equal(15, Products())
        Browser.Open("class_list.aspx?ID=" & Uri.EscapeDataString(Big))
        ' Big has 25 products, but only the first page of 20 is shown.
        Assert.Equal(20, Products())
        Assert.DoesNotContain(Other, Browser.Html)
        ' EscapeDataString writes upper-case percent escapes and the page writes lower-case ones,
        ' hence ToLower.
        Assert.Contains("class_list.aspx?ID=" & Uri.EscapeDataString(Small).ToLower(), Browser.Html)
        Dim id = Site.Db("SELECT id FROM shop_main WHERE name = @p0", Big & "品1")
        Assert.Contains("AADDFAV.ASPX?action=on&name=" & Uri.EscapeDataString(Big & "品1").ToLower() & "&money=12.5&vipmoney=10&id=" & id & "&jifen=2'", Browser.Html)
    End Sub

    <Fact>
    Sub NewShowsNewestFirst()
        Browser.Open("class_list.aspx?action=new")
        ' Other's pens were inserted last, so newest-first puts 笔3 before 笔1 and both ahead of
        ' 品25.
        Assert.True(Browser.Html.IndexOf(Other & "笔3") < Browser.Html.IndexOf(Other & "笔1"))
        Assert.True(Browser.Html.IndexOf(Other & "笔1") < Browser.Html.IndexOf(Big & "品25"))
    End Sub

    <Fact>
    Sub SearchFindsNamesInCategory()
        Browser.Open("class_list.aspx?searchclass=" & Uri.EscapeDataString(Big) & "&ser=" & Uri.EscapeDataString("品2"))
        ' Among Big's products, 品2 matches 品2 and 品20 to 品25: 7 in all. In Other, the same word
        ' finds nothing.
        Assert.Equal(7, Products())
        Browser.Open("class_list.aspx?searchclass=" & Uri.EscapeDataString(Other) & "&ser=" & Uri.EscapeDataString("品2"))
        Assert.Equal("没有您要查找的数据！", Browser.Label("msg"))
    End Sub

    Sub PageTo(link As String, page As String, count As Integer)
        Browser.Post("__EVENTTARGET", link)
        ' 25 products at 20 per page make 2 pages; the current page number follows a space.
        Assert.Equal("总记录数：<b>25</b> 当前：<b> " & page & "</b>/<b>2</b>", Browser.Label("lblStatus"))
        Assert.Equal(count, Products())
    End Sub

    <Fact>
    Sub PagingStopsAtLastPage()
        Browser.Open("class_list.aspx?ID=" & Uri.EscapeDataString(Big))
        PageTo("hrefNext", 2, 5)
        ' A second Next on the last page stays on page 2.
        PageTo("hrefNext", 2, 5)
        PageTo("hrefPrevious", 1, 20)
        PageTo("hrefLast", 2, 5)
        PageTo("hrefFirst", 1, 20)
        ' For a category with no products, jumping to the last page must show the empty-result
        ' message instead of failing.
        Browser.Open("class_list.aspx?ID=" & Uri.EscapeDataString(Site.Unique("空")))
        Browser.Post("__EVENTTARGET", "hrefLast")
        Assert.Equal("没有您要查找的数据！", Browser.Label("msg"))
    End Sub

    <Fact>
    Sub BookingsShowInOrderAdded()
        Browser.Open("buy.aspx?action=on&id=7&name=" & Uri.EscapeDataString("会议室") & "&start=2026-12-20&end=2026-12-21&num=2")
        Browser.Open("buy.aspx?action=on&id=8&name=B&start=2026-12-22+10:00&end=2026-12-23&num=1")
        ' Rows are numbered from 1 in the order added, the + in the second link decodes to a
        ' space, and the time shows in the server's format.
        Assert.Matches("<td>1</td><td>7</td><td>会议室</td><td>2026/12/20 0:00:00</td><td>2026/12/21 0:00:00</td><td>2</td>\s*</tr><tr>\s*<td>2</td><td>8</td><td>B</td><td>2026/12/22 10:00:00</td>", Browser.Html)
    End Sub
End Class
