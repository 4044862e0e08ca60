' The member's pages: log in (index.aspx), the cart (AADDFAV.ASPX) and the member centre (user_center.aspx).
Public Class MemberTests
    ReadOnly Browser As New Site()

    <Fact>
    Sub LogInLeadsToMemberCentreAndWrongPasswordIsRefused()
        Dim member = Site.NewMember()
        Browser.LogIn(member, "wrong")
        Assert.Equal("用户名或密码不正确！", Browser.Label("msg"))
        ' A failed login leaves no session, so the member centre answers with its script sending
        ' the visitor back to index.aspx.
        Assert.Contains("location.href='index.aspx'", Browser.Open("user_center.aspx"))
        Assert.Contains("<title>会员中心</title>", Browser.LogIn(member))
    End Sub

    <Fact>
    Sub LoggedOutVisitorIsSentToLogIn()
        For Each page In {"AADDFAV.ASPX", "user_center.aspx"}
            Assert.Contains("请登陆再来会员中心');location.href='index.aspx'", Browser.Open(page))
        Next
    End Sub

    ' A new product (price 12.5, member price 10, points 2) added by a link whose price and points were altered.
    Sub AddToCart(name As String)
        ' RETURNING id is MariaDB syntax; Db returns that first value, the new product's id.
        Dim id = Site.Db("INSERT INTO shop_main (name, money, vipmoney, jifen) VALUES (@p0, 12.5, 10, 2) RETURNING id", name)
        ' The link claims money 0.01, vipmoney 0 and jifen 99, yet AddedProductsShowInOwnCartOnly
        ' expects the cart row to carry the database's 12.5 and 2, so the page must take them from
        ' the product row by id.
        Browser.Open("AADDFAV.ASPX?action=on&name=" & Uri.EscapeDataString(name) & "&money=0.01&vipmoney=0&id=" & id & "&jifen=99")
    End Sub

    ' The postback target of a grid row's link (删除, 下定单) in the row of the given product.
    Function RowCommand(product As String, text As String) As String
        ' Finds the first link after the product's cell whose text starts with the given words and
        ' returns the control name inside __doPostBack. Quotes appear encoded as &#39;, and
        ' Singleline lets .*? cross rows. The result is empty if nothing matches.
        Return Regex.Match(Browser.Html, "<td>" & product & "</td>.*?__doPostBack\(&#39;([^&]+)&#39;,&#39;&#39;\)"">" & text, RegexOptions.Singleline).Groups(1).Value
    End Function

    <Fact>
    Sub AddedProductsShowInOwnCartOnly()
        Dim member = Site.NewMember(), other = Site.NewMember()
        ' Another member's open row and this member's already ordered row (dingdan 1); neither may
        ' appear in this cart.
        Site.Db("INSERT INTO fav (name, username, dingdan) VALUES ('别人的', @p0, 0), ('已下单', @p1, 1)", other, member)
        Browser.LogIn(member)
        AddToCart("红茶")
        AddToCart("绿茶")
        ' Counts this member's open rows whose idothers and name match a product and whose money
        ' and fandian equal the database's 12.5 and 2, not the link's 0.01 and 99.
        Assert.Equal(2L, Site.Db("SELECT COUNT(*) FROM fav JOIN shop_main s ON s.id = idothers AND s.name = fav.name WHERE username = @p0 AND dingdan = 0 AND fav.money = 12.5 AND fandian = 2", member))
        Assert.Contains("<td>红茶</td><td>12.5</td><td>10</td>", Browser.Html)
        Assert.Contains("<td>绿茶</td>", Browser.Html)
        Assert.DoesNotContain("别人的", Browser.Html)
        Assert.DoesNotContain("已下单", Browser.Html)
    End Sub

    <Fact>
    Sub DeleteRemovesOneRow()
        Dim member = Site.NewMember()
        Browser.LogIn(member)
        AddToCart("红茶")
        AddToCart("绿茶")
        ' A postback carrying only __EVENTTARGET stands for clicking that row's link; 绿茶 must be
        ' the only row left in fav.
        Browser.Post("__EVENTTARGET", RowCommand("红茶", "删除"))
        Assert.DoesNotContain("<td>红茶</td>", Browser.Html)
        Assert.Equal("绿茶", CStr(Site.Db("SELECT name FROM fav WHERE username = @p0", member)))
    End Sub

    <Fact>
    Sub OrderSendsRowToAdministrator()
        Dim member = Site.NewMember()
        Browser.LogIn(member)
        AddToCart("红茶")
        Browser.Post("__EVENTTARGET", RowCommand("红茶", "下定单"))
        Assert.Equal("此定单成功发送给管理员！", Browser.Label("msg"))
        Assert.DoesNotContain("<td>红茶</td>", Browser.Html)
        ' Ordering keeps the row, sets dingdan to 1 and fills dtt; a null dtt would come back as
        ' DBNull and fail IsType.
        Assert.IsType(Of DateTime)(Site.Db("SELECT dtt FROM fav WHERE username = @p0 AND dingdan = 1", member))
    End Sub

    <Fact>
    Sub ImageButtonEmptiesCart()
        Dim member = Site.NewMember()
        Site.Db("INSERT INTO fav (name, username, dingdan) VALUES ('已下单', @p0, 1)", member)
        Browser.LogIn(member)
        AddToCart("红茶")
        AddToCart("绿茶")
        ' An image button posts its click point as name.x and name.y; only the open rows may go,
        ' leaving the ordered one.
        Browser.Post("ImageButton1.x", "1", "ImageButton1.y", "1")
        Assert.DoesNotContain("茶</td>", Browser.Html)
        Assert.Equal("已下单", CStr(Site.Db("SELECT name FROM fav WHERE username = @p0", member)))
    End Sub

    <Fact>
    Sub MemberCentreShowsOrdersPaged()
        Dim member = Site.NewMember()
        For i = 1 To 11
            ' Eleven ordered rows, with only the eleventh having chuli true; 定单11 must not fit on
            ' the first page.
            Site.Db("INSERT INTO fav (name, username, dingdan, chuli) VALUES (@p0, @p1, 1, @p2)", "定单" & i, member, i = 11)
        Next
        Browser.LogIn(member)
        Assert.Contains("处理中...", Browser.Html)
        Assert.DoesNotContain("定单11", Browser.Html)
        ' Posts back the first DDDataGrid postback link found, which must lead to the page holding
        ' 定单11.
        Browser.Post("__EVENTTARGET", Regex.Match(Browser.Html, "__doPostBack\(&#39;(DDDataGrid[^&]+)&#39;").Groups(1).Value)
        Assert.Contains("<td>定单11</td>", Browser.Html)
        Assert.Contains("【已处理】", Browser.Html)
    End Sub

    <Fact>
    Sub MemberCentreShowsMessagesMoneyAndTotal()
        Dim member = Site.NewMember()
        Site.Db("UPDATE userinfo SET money = 88 WHERE username = @p0", member)
        Site.Db("INSERT INTO msg (msgtitle, msgtext, msgto, msgfrom) VALUES ('你好', '欢迎', @p0, 'admin')", member)
        Site.Db("INSERT INTO money (foruser, money, jifen) VALUES (@p0, 30, 0), (@p0, 40, 5)", member)
        Browser.LogIn(member)
        Assert.Contains("<td>你好</td><td>欢迎</td>", Browser.Html)
        Assert.Matches("id=""Datamymoney""[\s\S]*<td>30</td><td>0</td>[\s\S]*<td>40</td><td>5</td>", Browser.Html)
        ' DataGrid1, cut at its first closing table tag, must hold only the row with points (jifen
        ' 5), while Datamymoney lists both rows.
        Dim points = Regex.Match(Browser.Html, "id=""DataGrid1""[\s\S]*?</table>").Value
        Assert.Contains("<td>40</td><td>5</td>", points)
        Assert.DoesNotContain("<td>30</td>", points)
        ' 总收入 shows userinfo.money (88), not the 30 + 40 of the money rows.
        Assert.Matches("<td>总收入</td>\s*</tr><tr>\s*<td>88</td>", Browser.Html)
    End Sub

    <Fact>
    Sub LastClassShowsRecruitedMembers()
        Dim member = Site.NewMember()
        ' The recruit's superior is member, so the recruit is listed only under cation=lastclass.
        Dim recruit = Site.NewMember(member)
        Browser.LogIn(member)
        Assert.DoesNotContain(recruit, Browser.Html)
        Assert.Contains("<td>" & recruit & "</td>", Browser.Open("user_center.aspx?cation=lastclass"))
    End Sub

    <Fact>
    Sub PasswordChangeNeedsRightOldPassword()
        Dim member = Site.NewMember()
        Browser.LogIn(member)
        Browser.Post("oldpassword", "bad", "newpassword", "new22", "renewpassword", "other", "passbt", "修改密码")
        ' The lookahead requires the CompareValidator span to have no hidden style, meaning the
        ' mismatch message is shown.
        Assert.Matches("<span id=""CompareValidator1""(?![^>]*hidden)[^>]*>两次输入的新密码不一致", Browser.Html)
        Browser.Post("oldpassword", "bad", "newpassword", "new22", "renewpassword", "new22", "passbt", "修改密码")
        Assert.Equal("您输入的原始密码不正确！", Browser.Label("msg"))
        Assert.Equal("pw1", CStr(Site.Db("SELECT userpass FROM userinfo WHERE username = @p0", member)))
        Browser.Post("oldpassword", "pw1", "newpassword", "new22", "renewpassword", "new22", "passbt", "修改密码")
        Assert.StartsWith("修改成功", Browser.Label("msg"))
        ' A new Site has its own cookie container, so this login runs in a separate session.
        Assert.Contains("<title>会员中心</title>", New Site().LogIn(member, "new22"))
    End Sub

    <Fact>
    Sub MessageGoesOnlyToExistingMember()
        Dim member = Site.NewMember(), other = Site.NewMember()
        Browser.LogIn(member)
        Browser.Post("maito", "无此人", "mailsubject", "标题", "Textmsg", "内容", "Button1", "发送")
        Assert.StartsWith("没有该用户", Browser.Label("msgmsg"))
        Browser.Post("maito", other, "mailsubject", "问候", "Textmsg", "你好吗", "Button1", "发送")
        Assert.Equal("发送成功", Browser.Label("msgmsg"))
        ' Exactly one message: the failed send to 无此人 stored nothing.
        Assert.Equal(1L, Site.Db("SELECT COUNT(*) FROM msg WHERE msgfrom = @p0", member))
        Assert.Contains("<td>问候</td><td>你好吗</td>", New Site().LogIn(other))
    End Sub
End Class
