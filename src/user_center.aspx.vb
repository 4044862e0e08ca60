Imports System.Web.UI.WebControls

Public Class user_center
    Inherits System.Web.UI.Page

    Protected WithEvents oldpassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents newpassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents renewpassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents passbt As System.Web.UI.WebControls.Button
    Protected WithEvents msg As System.Web.UI.WebControls.Label
    Protected WithEvents RegularExpressionValidator2 As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents RequiredFieldValidator3 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents CompareValidator1 As System.Web.UI.WebControls.CompareValidator
    Protected WithEvents DDDataGrid As System.Web.UI.WebControls.DataGrid
    Protected WithEvents down_user As System.Web.UI.WebControls.DataGrid
    Protected WithEvents maito As System.Web.UI.WebControls.TextBox
    Protected WithEvents mailfrom As System.Web.UI.WebControls.TextBox
    Protected WithEvents mailsubject As System.Web.UI.WebControls.TextBox
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents Datamsg As System.Web.UI.WebControls.DataGrid
    Protected WithEvents msgmsg As System.Web.UI.WebControls.Label
    Protected WithEvents Textmsg As System.Web.UI.WebControls.TextBox

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Datamymoney As System.Web.UI.WebControls.DataGrid
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents DataGrid2 As System.Web.UI.WebControls.DataGrid

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该调用。
        InitializeComponent()
    End Sub

#End Region
    Public Sub repassword()

    End Sub
    ''' <summary>
    ''' Turns a processed flag into display text: True yields "【已处理】", False yields "处理中...".
    ''' </summary>
    Function chuliText(ByVal chuli As Boolean) As String
        If chuli = True Then
            Return "【已处理】"
        Else
            Return "处理中..."
        End If
    End Function

    ''' <summary>
    ''' The new page index must be stored before rebinding, because the grid picks which rows to
    ''' show from CurrentPageIndex at bind time.
    ''' </summary>
    Sub DDDataGrid_pageIndexChanged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs)
        '设置数据表翻页
        DDDataGrid.CurrentPageIndex = e.NewPageIndex
        BindList()
    End Sub

    ''' <summary>
    ''' Loads every per-user grid from the session user name: order rows from fav with dingdan = 1,
    ''' messages sent to the user, money rows, money rows with a nonzero jifen, and a one-row total
    ''' of money from userinfo.
    ''' </summary>
    Sub BindList()
        Dim favsql As String
        favsql = "SELECT [fav].* FROM [fav] WHERE (([fav].[username] = '" & toSQL(Session("username")) & " ') AND ([fav].[dingdan] = 1)) "

        DDDataGrid.DataSource = CreateDataSet(favsql, "shopseil", "shop_main")
        Datamsg.DataSource = CreateDataSetshop("select * from msg where msgto='" & toSQL(Session("username")) & "'", "userinfo")
        Datamymoney.DataSource = CreateDataSetshop("select * from money where foruser='" & toSQL(Session("username")) & "'", "money")
        DataGrid1.DataSource = CreateDataSetshop("select * from money where jifen<>0 and foruser='" & toSQL(Session("username")) & "'", "money")
        Dim dt As DataTable
        ' Only the first table of the result is kept, so DataGrid2 binds straight to a DataTable
        ' rather than to the DataSet.
        dt = CreateDataSetshop("select sum(money) as 总收入 from userinfo where username='" & toSQL(Session("username")) & "'", "userinfo").Tables(0)
        DataGrid2.DataSource = dt
        ' Page.DataBind binds every control on the page at once, so the grids filled above all
        ' take their sources in this one call.
        Page.DataBind()
    End Sub
    ''' <summary>
    ''' Lists the users whose superior column holds the current session user name; only down_user is
    ''' bound, leaving the other grids as they were.
    ''' </summary>
    Sub BindListdownuser()
        Dim usersql As String
        usersql = "SELECT * FROM [userinfo] WHERE ([userinfo].[superior] = '" & toSQL(Session("username")) & " ') "

        down_user.DataSource = CreateDataSet(usersql, "shopseil", "userinfo")

        down_user.DataBind()
    End Sub
    Sub down_user_pageIndexChanged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs)
        '设置数据表翻页
        down_user.CurrentPageIndex = e.NewPageIndex
        BindListdownuser()
    End Sub
    ''' <summary>
    ''' The login check must run first: Response.End stops the request, so no grid is bound for a
    ''' visitor without a session user name.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        If Session("username") = "" Then
            Response.Write("<script language='javascript'>alert('您没有登陆系统，请登陆再来会员中心');location.href='index.aspx';</script>")
            Response.End()
        End If
        ' Binding only on the first request lets the grids keep their state through postbacks;
        ' paging handlers rebind on their own.
        If Not IsPostBack Then
            BindList()
        End If
        ' Unlike BindList, the down_user grid is rebound on every request, postbacks included,
        ' whenever the query string has cation=lastclass.
        If Request.QueryString("cation") = "lastclass" Then
            BindListdownuser()
        End If
    End Sub

    Private Sub passbt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles passbt.Click
        Dim myupdatepass As String, Updatesql As String, pwdsql As String
        Dim dt As DataTable
        ' Stops here when any validator on the page fails, such as the required, pattern or
        ' compare checks on the password boxes.
        If Not Page.IsValid Then Exit Sub
        ' Doubling each apostrophe keeps the new password inside the SQL string literal.
        myupdatepass = Replace(newpassword.Text, "'", "''")
        ' The account is located through Session("passid"), not Session("username") as the other
        ' methods use.
        pwdsql = "Select * From userinfo where username='" & Replace(Session("passid"), "'", "''") & "'"
        Updatesql = "UPDATE [userinfo] SET [userpass]='" & myupdatepass & "' WHERE ([userinfo].[username] = '" & Replace(Session("passid"), "'", "''") & "')"
        dt = CreateDataSetshop(pwdsql, "userinfo").Tables("userinfo")
        ' The stored password is read from the third column of the first row and compared with the
        ' typed old password; the update runs only when they are equal.
        If dt.Rows(0).Item(2) = oldpassword.Text Then
            UpdataCreate(Updatesql)
            msg.Text = "修改成功，以后请使用您的新密码登陆！"
        Else
            msg.Text = "您输入的原始密码不正确！"
        End If
    End Sub

    ''' <summary>
    ''' The recipient name must match an existing userinfo row before a message is inserted; the
    ''' sender is the session user name.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '判断该用户是否有该用户存在如果没有就不发送，有就可以发送！
        Dim dv As DataTable
        dv = CreateDataSetshop("select username from userinfo where username='" & toSQL(maito.Text) & "'", "userinfo").Tables(0)
        If dv.Rows.Count = 0 Then
            msgmsg.Text = "没有该用户，请确保您的输入正确！"
        Else
            insertCreate("INSERT INTO [msg] ([msgtitle], [msgtext], [msgto], [msgfrom]) VALUES ('" & toSQL(mailsubject.Text) & "', '" & toSQL(Textmsg.Text) & "', '" & toSQL(maito.Text) & "', '" & toSQL(Session("username")) & "')")
            msgmsg.Text = "发送成功"
        End If
    End Sub
End Class
