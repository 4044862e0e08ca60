Imports System.Data

Public Class buy
    Inherits System.Web.UI.Page
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid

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
    ''' Rebuilds the reservation table from Session("allrec"), a string of records that each end
    ''' with "|" and hold five comma-separated values: resource id, name, start, end and quantity.
    ''' No value may contain a comma or pipe, since those split it. For "3,A,s,e,2|", Split gives
    ''' the record plus a trailing empty string; the empty one has a single field and is skipped.
    ''' Start and end must parse with CDate and quantity with CInt, or the row throws. The ID column
    ''' is the record's 1-based position in the string.
    ''' </summary>
    Public Sub CreateDataSourceshop()

        Dim dt As DataTable = New DataTable
        Dim dr As DataRow
        Dim i As Integer
        Dim records() As String
        Dim fields() As String
        dt.Columns.Add(New DataColumn("ID", GetType(Integer)))
        dt.Columns.Add(New DataColumn("资源ID", GetType(Integer)))

        dt.Columns.Add(New DataColumn("资源名称", GetType(String)))
        dt.Columns.Add(New DataColumn("开始时间", GetType(DateTime)))
        dt.Columns.Add(New DataColumn("结束时间", GetType(DateTime)))
        dt.Columns.Add(New DataColumn("数量", GetType(Integer)))
        records = Split(Session("allrec"), "|")
        For i = 0 To records.Length - 1
            fields = Split(records(i), ",")
            If fields.Length > 1 Then
                dr = dt.NewRow
                dr(0) = i + 1
                dr(1) = fields(0)
                dr(2) = fields(1)
                dr(3) = CDate(fields(2))
                dr(4) = CDate(fields(3))
                dr(5) = CInt(fields(4))
                dt.Rows.Add(dr)
            End If
        Next
        DataGrid1.DataSource = dt
        DataGrid1.DataBind()
    End Sub

    ''' <summary>
    ''' Appending and then redirecting to the bare URL keeps a browser refresh from appending the
    ''' same record again. An unset session value concatenates as empty.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Request.QueryString("action") = "on" Then
            '预订一项：资源ID,资源名称,开始时间,结束时间,数量
            Session("allrec") &= Request.QueryString("id") & "," & Request.QueryString("name") & "," & Request.QueryString("start") & "," & Request.QueryString("end") & "," & Request.QueryString("num") & "|"
            Response.Redirect("buy.aspx")
        End If
        CreateDataSourceshop()
    End Sub

End Class
