''' <summary>
''' Lists shop_main products one page at a time, in one of three ways: newest first, by a big-class
''' plus name search, or by a class ID matched against big or small class. The start index, page
''' size and total count are kept in label controls, and the navigation handlers change them before
''' calling DataBind2 again. The first request sets the page size to 20 and the start to 0, and the
''' total is counted only then. Datalist2 shows the subclasses whose appertain equals the ID query
''' value.
''' </summary>
Public Class class_list
   Inherits System.Web.UI.Page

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

   Private Sub DataBind2()
       Dim conn As String
       conn = sqlstring '数据库连接
       Dim classid As String
       classid = Replace(Request.QueryString("ID"), "'", "") '获得大类的ID值

       Dim dadapter As SqlClient.SqlDataAdapter
       Dim dset As DataSet
       Dim strSQL As String
       If Request.QueryString("action") = "new" Then
           strSQL = "Select * From shop_main order by id DESC" '按ID倒序显示全部数据的SQL语句
       ElseIf Request.QueryString("searchclass") <> "" Then
           strSQL = "Select * From shop_main where big_class='" & toSQL(Request.QueryString("searchclass")) & "' and name like '%" & toSQL(Request.QueryString("ser")) & "%'"
       Else
           strSQL = "Select * From shop_main where big_class='" & classid & "' or small_class= '" & classid & "'" '显示该种商品的数据的SQL语句
       End If
       dadapter = New SqlClient.SqlDataAdapter(strSQL, conn) '装载数据库
       dset = New DataSet


       ' The full result is filled only on the first request, to count it. Later paging calls
       ' reuse the count already held in intRecordCount, and a fresh DataSet then takes just the
       ' page's rows.
       If Page.IsPostBack = False Then
           ''只进行一次  
           dadapter.Fill(dset)
           intRecordCount.Text = dset.Tables(0).Rows.Count '将记录集合的行数出来
           dset = Nothing '释放数据集
           dset = New DataSet '重新创建数据集
       End If

       ' Fills only intPageSize rows, starting at row intCurrIndex of the result, into the table
       ' "Document", which becomes Tables(0).
       dadapter.Fill(dset, CInt(intCurrIndex.Text), CInt(intPageSize.Text), "Document")


       Dim strClassSQL As String '定义SQL语句
       strClassSQL = "SELECT * FROM class where appertain='" & Replace(Request.QueryString("ID"), "'", "") & "'"

       Datalist2.DataSource = CreateDataSetshop(strClassSQL, "class") '得到子类的勾连项的内容

       DataList1.DataSource = dset.Tables(0).DefaultView
       If dset.Tables(0).Rows.Count = 0 Then
           msg.Text = "没有您要查找的数据！"
       End If
       DataList1.DataBind()
       Datalist2.DataBind()
       PrintStatus()
   End Sub

   Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

       If Not IsPostBack Then   ' 如果不是回发传后面的参数
           intPageSize.Text = "20"
           intCurrIndex.Text = "0"
           DataBind2()
       End If

   End Sub

   Sub ShowFirst(ByVal s As Object, ByVal e As EventArgs)
       '第一页
       intCurrIndex.Text = "0"
       DataBind2()
   End Sub


   Sub ShowPrevious(ByVal s As Object, ByVal e As EventArgs)
       '上一页
       intCurrIndex.Text = (CInt(intCurrIndex.Text) - CInt(intPageSize.Text)).ToString()
       If CInt(intCurrIndex.Text) < 0 Then
           intCurrIndex.Text = "0"
       End If
       DataBind2()
   End Sub


   ''' <summary>
   ''' With start 20, size 20 and 40 records, the test 40 &lt; 40 fails and the page stays where it
   ''' is, so the index never moves past the last page.
   ''' </summary>
   Sub ShowNext(ByVal s As Object, ByVal e As EventArgs)

       '下一页
       If CInt(intCurrIndex.Text) + CInt(intPageSize.Text) < CInt(intRecordCount.Text) Then
           intCurrIndex.Text = (CInt(intCurrIndex.Text) + CInt(intPageSize.Text)).ToString()
       End If
       DataBind2()

   End Sub


   ''' <summary>
   ''' The last page starts at the largest multiple of the page size below the count. With size 20,
   ''' 45 records give remainder 5 and start 40, 40 records give start 20, and 0 records give max(0,
   ''' -20) = 0.
   ''' </summary>
   Sub ShowLast(ByVal s As Object, ByVal e As EventArgs)

       Dim intMod As Integer
       '加入最后一页的处理
       intMod = CInt(intRecordCount.Text) Mod CInt(intPageSize.Text)
       If intMod > 0 Then
           intCurrIndex.Text = (CInt(intRecordCount.Text) - intMod).ToString()
       Else
           intCurrIndex.Text = Math.Max(0, CInt(intRecordCount.Text) - CInt(intPageSize.Text)).ToString()
       End If

       DataBind2()
   End Sub

   Private Sub PrintStatus()
       lblStatus.Text = "总记录数：<b>" & intRecordCount.Text
       lblStatus.Text += "</b> 当前：<b> "
       ' Every index set here is a multiple of the page size, so index/size divides exactly; start
       ' 40 with size 20 shows page 3.
       lblStatus.Text += (CInt((CInt(intCurrIndex.Text) / CInt(intPageSize.Text)) + 1)).ToString()
       lblStatus.Text += "</b>/<b>"
       ' Total pages round up: 45 records give 45\20+1 = 3, 40 records give 2, and 0 records give
       ' 0.
       If CInt(intRecordCount.Text) Mod CInt(intPageSize.Text) > 0 Then
           lblStatus.Text += (CInt(intRecordCount.Text) \ CInt(intPageSize.Text) + 1).ToString()

       Else
           lblStatus.Text += (CInt(intRecordCount.Text) / CInt(intPageSize.Text)).ToString()
       End If
       lblStatus.Text += "</b>"

   End Sub


End Class
