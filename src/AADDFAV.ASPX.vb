Imports System.Data.SqlClient
Imports System.Web.UI.WebControls


Public Class AaddFav
    Inherits System.Web.UI.Page
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents msg As System.Web.UI.WebControls.Label
    Protected WithEvents ImageButton1 As System.Web.UI.WebControls.ImageButton

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Shows the session user's fav rows whose dingdan is 0, which are the rows not yet sent as an
    ''' order. Every handler that changes fav calls this afterwards so the grid shows the change.
    ''' Page.DataBind binds every control on the page, not only the grid.
    ''' </summary>
    Sub BindList()
        Dim strSQL As String
        strSQL = "SELECT [fav].* FROM [fav] WHERE (([fav].[username] = '" & Replace(Session("username"), "'", "''") & " ') AND ([fav].[dingdan] = 0)) "
        DataGrid1.DataSource = CreateDataSet(strSQL, "shopseil", "shop_main")
        Page.DataBind()
    End Sub
    ''' <summary>
    ''' Returns the ExecuteNonQuery row count. That is 1 when shop_main holds a row with id =
    ''' idothers, and 0 when it holds none, because INSERT ... SELECT then copies nothing.
    ''' </summary>
    Function MyInsertMethod(ByVal name As String, ByVal money As String, ByVal vipmoney As String, ByVal idothers As Integer, ByVal username As String, ByVal jifen As String) As Integer
        'insert方法  向fav表中添加一行数据，名称、价格、会员价和积分按 idothers 取自 shop_main

        Dim strConn As String
        strConn = sqlstring

        Dim objConn As IDbConnection
        objConn = New SqlConnection(strConn)

        Dim strSQL As String
        strSQL = "INSERT INTO [fav] ([name], [money], [vipmoney], [idothers], [username],[fandian]) SELECT [name], [money], [vipmoney], [id], @username, [jifen] FROM [shop_main] WHERE [id] = @idothers"

        Dim objCmd As IDbCommand = New SqlCommand
        objCmd.CommandText = strSQL
        objCmd.Connection = objConn

        Dim objParam As IDataParameter
        Dim objParam1 As IDataParameter
        Dim objParam2 As IDataParameter
        Dim objParam3 As IDataParameter
        Dim objParam4 As IDataParameter
        Dim objParam5 As IDataParameter

        objParam5 = New SqlParameter
        objParam5.ParameterName = "@name"
        objParam5.Value = name
        objParam5.DbType = DbType.StringFixedLength
        objCmd.Parameters.Add(objParam5)

        objParam4 = New SqlParameter
        objParam4.ParameterName = "@money"
        objParam4.Value = money
        objParam4.DbType = DbType.StringFixedLength
        objCmd.Parameters.Add(objParam4)

        objParam2 = New SqlParameter
        objParam2.ParameterName = "@vipmoney"
        objParam2.Value = vipmoney
        objParam2.DbType = DbType.StringFixedLength
        objCmd.Parameters.Add(objParam2)


        objParam = New SqlParameter
        objParam.ParameterName = "@idothers"
        objParam.Value = idothers
        objParam.DbType = DbType.Int32
        objCmd.Parameters.Add(objParam)

        objParam3 = New SqlParameter
        objParam3.ParameterName = "@username"
        objParam3.Value = username
        objParam3.DbType = DbType.StringFixedLength
        objCmd.Parameters.Add(objParam3)

        objParam1 = New SqlParameter
        objParam1.ParameterName = "@jifen"
        objParam1.Value = jifen
        objParam1.DbType = DbType.StringFixedLength
        objCmd.Parameters.Add(objParam1)


        Dim insertRecord As Integer = 0


        ' The connection is opened before Try, so a failed Open never reaches Finally; once it is
        ' open, Finally closes it even when ExecuteNonQuery throws.
        objConn.Open()
        Try
            insertRecord = objCmd.ExecuteNonQuery()
        Finally
            objConn.Close()
        End Try

        Return insertRecord

    End Function

    ''' <summary>
    ''' A session without a username gets a script alert and a redirect to index.aspx, and nothing
    ''' else runs; an unset session value compares equal to an empty string. On a first request with
    ''' action=on, the item is inserted and the browser is sent to the bare page, so a refresh does
    ''' not add it again. The id query value is converted to Integer for the call, and the call
    ''' throws if that value is not numeric.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Session("username") = "" Then
            Response.Write("<script language='javascript'>alert('您没有登陆系统，请登陆再来会员中心');location.href='index.aspx';</script>")
            Exit Sub
        Else
            ' The client confirm function decides whether the clear-all click posts back; if it
            ' returns false, the click is cancelled.
            ImageButton1.Attributes.Add("onclick", "javascript:return deleteConfirm();")
            If Session("username") = "" Then
            Else
                If Not IsPostBack Then
                    If Request.QueryString("action") = "on" Then
                        ' 如果不是回发
                        MyInsertMethod(Request.QueryString("name"), Request.QueryString("money"), Request.QueryString("vipmoney"), Request.QueryString("id"), Session("username"), Request.QueryString("jifen"))
                        Response.Redirect("AADDFAV.ASPX")
                    End If
                End If
            End If

            If Not IsPostBack Then

                BindList()
            End If
        End If
    End Sub



    ''' <summary>
    ''' Cell 0 must carry the fav row id, because the DELETE matches on that cell's text. The list
    ''' is rebound after the delete.
    ''' </summary>
    Sub DataGrid1_DeleteCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        Dim deletedItem As TableRow = e.Item
        Dim id As String = deletedItem.Cells(0).Text '刚单击的 link 所在的行的 id
        Dim strDel As String = "DELETE FROM fav WHERE id = " & "'" & Replace(id, "'", "''") & " '"

        DelCreate(strDel)

        BindList()


    End Sub
    ''' <summary>
    ''' Runs for every grid item, header and footer included, so every item needs at least seven
    ''' cells. Cell 6 gets the order confirmation and cell 4 the delete confirmation.
    ''' </summary>
    Sub DataGrid1_ItemCreated(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles DataGrid1.ItemCreated

        Dim item As TableRow = e.Item
        With item
            .Cells(6).Attributes.Add("onclick", "javascript:return ddConfirm();")
            .Cells(4).Attributes.Add("onclick", "javascript:return deletedConfirm();")
        End With
    End Sub

    ''' <summary>
    ''' Only the dingdan command does anything. It sets dingdan to 1 and stamps dtt with the
    ''' server's current time for the row whose id is in cell 0, which drops that row from
    ''' BindList's dingdan = 0 filter.
    ''' </summary>
    Sub DataGrid1_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        If e.CommandName = "dingdan" Then   '通过判断自定义事件  转换事件参数
            Dim updatedItem As TableRow = e.Item
            Dim id As String = updatedItem.Cells(0).Text '刚单击的 link 所在的行的 id
            Dim strUpdate As String = "UPDATE [fav] SET [dtt]= '" & Date.Now & " ', [dingdan]= '" & 1 & " ' WHERE ([fav].[id] = '" & Replace(id, "'", "''") & " ')"

            UpdataCreate(strUpdate)
            msg.Text = "此定单成功发送给管理员！"
            BindList()
        End If


    End Sub

    ''' <summary>
    ''' Deletes every fav row of the session user that is still unsent (dingdan = 0); rows already
    ''' sent as orders stay.
    ''' </summary>
    Private Sub ImageButton1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click

        Dim strDel As String = "DELETE FROM fav WHERE dingdan = 0 AND username = " & "'" & Replace(Session("username"), "'", "''") & " '"

        DelCreate(strDel)
        BindList()
    End Sub
End Class
