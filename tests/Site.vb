' What the page tests share: a browser-like client for the started site (keeps the session cookie,
' posts a page back with its hidden fields) and the shop's MariaDB database for seeding and reading rows.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Site
    ReadOnly Client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()}) With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}
    Public Html As String
    Dim Url As Uri

    Function Open(page As String) As String
        Return Receive(Client.GetAsync(page).Result)
    End Function

    ' Posts the page last opened back to itself: its hidden fields, then the given name / value pairs.
    Function Post(ParamArray fields As String()) As String
        Dim form As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            form(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        For i = 0 To fields.Length - 2 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        Return Receive(Client.PostAsync(Url, New FormUrlEncodedContent(form)).Result)
    End Function

    Private Function Receive(response As HttpResponseMessage) As String
        Assert.Equal(HttpStatusCode.OK, response.StatusCode)
        Url = response.RequestMessage.RequestUri
        Html = response.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    ' The text of a label (a span) on the page last opened.
    Function Label(id As String) As String
        Return Regex.Match(Html, "<span id=""" & id & """[^>]*>(.*?)</span>").Groups(1).Value
    End Function

    Function LogIn(user As String, Optional password As String = "pw1") As String
        Open("index.aspx")
        Return Post("username", user, "userpass", password, "loginbt", "登陆")
    End Function

    ' Runs one statement on the shop's database with @p0, @p1 ... as values; returns the first value it reads.
    Shared Function Db(sql As String, ParamArray values As Object()) As Object
        Using conn As New MySqlConnection("Server=/run/mysqld/mysqld.sock;Protocol=Unix;User ID=shop;Password=shop;Database=shopseil")
            conn.Open()
            Dim cmd As New MySqlCommand(sql, conn)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Shared Function Unique(prefix As String) As String
        Return prefix & Guid.NewGuid().ToString("N").Substring(0, 6)
    End Function

    ' A new member with password pw1.
    Shared Function NewMember(Optional superior As String = "") As String
        Dim name = Unique("会员")
        Db("INSERT INTO userinfo (username, userpass, money, superior) VALUES (@p0, 'pw1', 0, @p1)", name, superior)
        Return name
    End Function
End Class
