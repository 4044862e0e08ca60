''' <summary>
''' Manages subcategories stored in a class table. A drop-down lists every class name, choosing one
''' shows in the grid the rows whose appertain equals it, and the button inserts a new row under the
''' selected class and then refreshes the grid. Queries go through CreateDataSet and insertCreate,
''' with each text value's single quotes doubled before it is placed in the SQL string. Label1
''' carries the category being shown between requests.
''' </summary>
Public Class small_class
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '将用户代码放在此处以初始化页面
        InitializeComponent()
    End Sub

#End Region
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents DropDownList1 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents RadioButtonList1 As System.Web.UI.WebControls.RadioButtonList

    ''' <summary>
    ''' Only the first column of each row is used, trimmed. Items are cleared first, so repeated
    ''' calls do not duplicate entries.
    ''' </summary>
    Sub BindList()
        Dim aSQL As String = "Select class From class"
        Dim Mydataset As System.Data.DataSet = CreateDataSet(aSQL, "shopseil", "class")
        DropDownList1.Items.Clear()
        Dim DBRow As DataRow
        Dim ClassName As String
        For Each DBRow In Mydataset.Tables(0).Rows
            ClassName = Trim(DBRow.Item(0))
            DropDownList1.Items.Add(ClassName)
        Next
        Page.DataBind()
    End Sub
    ''' <summary>
    ''' Page.DataBind binds every control on the page, not only DataGrid1.
    ''' </summary>
    Function BindgridList(ByVal bigclass As String) As Integer
        ' Doubling each single quote keeps the value inside the SQL string literal: a'b becomes
        ' a''b.
        Dim aSQL As String = "Select * From class where appertain='" & Replace(bigclass, "'", "''") & "'"
        DataGrid1.DataSource = CreateDataSet(aSQL, "shopseil", "class")
        Page.DataBind()
    End Function
    Sub DropDownList1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Label1 keeps its text across postbacks: the category whose subcategories the grid shows.
        Label1.Text = DropDownList1.SelectedValue
        BindgridList(DropDownList1.SelectedValue)
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            ' The list is filled only on the first request, so a refill on postback does not reset
            ' the user's selection.
            BindList()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' New rows start with brs set to '0'. TextBox2 supplies compositor, and toptuijian comes
        ' from the radio list.
        Dim strSQL As String = "INSERT INTO [class] ([class], [compositor], [appertain], [brs],[toptuijian]) VALUES ('" & Replace(TextBox1.Text, "'", "''") & "', '" & Replace(TextBox2.Text, "'", "''") & "', '" & Replace(DropDownList1.SelectedValue, "'", "''") & "', '0','" & Replace(RadioButtonList1.SelectedValue, "'", "''") & "')"
        insertCreate(strSQL)
        ' The grid shows the category the subcategory was added to.
        Label1.Text = DropDownList1.SelectedValue
        BindgridList(Label1.Text)
    End Sub
    ''' <summary>
    ''' Maps a toptuijian value to one of two display labels; the integer is compared with True
    ''' after conversion.
    ''' </summary>
    Function tuijianText(ByVal toptuijian As Integer) As String
        If toptuijian = True Then
            Return "推荐"
        Else
            Return "不推荐"
        End If
    End Function
End Class
