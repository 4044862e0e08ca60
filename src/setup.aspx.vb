' Lets an administrator view and edit fourteen site settings stored in the application's
' web.config, which is read as XML into a DataSet. On first load, values from the DataSet's second
' table are copied into text boxes. On button click the file is read again, each box's text is
' written into the same row, and the whole DataSet is written back over the file. Both methods
' depend on one fixed row-to-box mapping, which must stay identical in the two places.
Imports System.Web.Services
Imports System.Data.SqlClient
Imports System.xml
Imports System.Web.Mail
Public Class setup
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
    ''' <summary>
    ''' The a-boxes map to rows in reverse order (a1 to row 6 down to a5 to row 2), the b-boxes run
    ''' forward from row 7 (b1) to row 12 (b6), and logourl takes row 13.
    ''' </summary>
    Protected WithEvents setname As System.Web.UI.WebControls.TextBox
    Protected WithEvents logourl As System.Web.UI.WebControls.TextBox
    Protected WithEvents usermoney As System.Web.UI.WebControls.TextBox
    Protected WithEvents a1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents a2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents a3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents a4 As System.Web.UI.WebControls.TextBox
    Protected WithEvents a5 As System.Web.UI.WebControls.TextBox
    Protected WithEvents b1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents b2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents b3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents b4 As System.Web.UI.WebControls.TextBox
    Protected WithEvents b5 As System.Web.UI.WebControls.TextBox
    Protected WithEvents b6 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Buttsetup As System.Web.UI.WebControls.Button
    Protected WithEvents msg As System.Web.UI.WebControls.Label

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        If Not IsPostBack Then
            Dim aset As New System.Data.DataSet
            aset.ReadXml(Server.MapPath("../web.config"))
            ' Item(1) is the second column of each row; if that table has fewer than fourteen
            ' rows, these Rows indexes throw.
            setname.Text = aset.Tables(1).Rows(0).Item(1)
            logourl.Text = aset.Tables(1).Rows(13).Item(1)
            usermoney.Text = aset.Tables(1).Rows(1).Item(1)
            a1.Text = aset.Tables(1).Rows(6).Item(1)
            a2.Text = aset.Tables(1).Rows(5).Item(1)
            a3.Text = aset.Tables(1).Rows(4).Item(1)
            a4.Text = aset.Tables(1).Rows(3).Item(1)
            a5.Text = aset.Tables(1).Rows(2).Item(1)
            b1.Text = aset.Tables(1).Rows(7).Item(1)
            b2.Text = aset.Tables(1).Rows(8).Item(1)
            b3.Text = aset.Tables(1).Rows(9).Item(1)
            b4.Text = aset.Tables(1).Rows(10).Item(1)
            b5.Text = aset.Tables(1).Rows(11).Item(1)
            b6.Text = aset.Tables(1).Rows(12).Item(1)
            aset.Clear()
            aset.Dispose()
        End If
    End Sub

    Private Sub Buttsetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Buttsetup.Click
        Dim aset As New System.Data.DataSet
        ' The file is read again rather than kept between requests, so tables and rows this page
        ' does not map keep their current file values when it is written back.
        aset.ReadXml(Server.MapPath("../web.config"))
        aset.Tables(1).Rows(0).Item(1) = setname.Text
        aset.Tables(1).Rows(1).Item(1) = usermoney.Text
        aset.Tables(1).Rows(3).Item(1) = a4.Text
        aset.Tables(1).Rows(2).Item(1) = a5.Text
        aset.Tables(1).Rows(4).Item(1) = a3.Text
        aset.Tables(1).Rows(5).Item(1) = a2.Text
        aset.Tables(1).Rows(6).Item(1) = a1.Text
        aset.Tables(1).Rows(7).Item(1) = b1.Text
        aset.Tables(1).Rows(8).Item(1) = b2.Text
        aset.Tables(1).Rows(9).Item(1) = b3.Text
        aset.Tables(1).Rows(10).Item(1) = b4.Text
        aset.Tables(1).Rows(11).Item(1) = b5.Text
        aset.Tables(1).Rows(12).Item(1) = b6.Text
        aset.Tables(1).Rows(13).Item(1) = logourl.Text
        aset.AcceptChanges()
        ' The file is replaced by the DataSet's serialized content, so anything ReadXml did not
        ' load, such as XML comments, is not written back.
        aset.WriteXml(Server.MapPath("../web.config"))
        aset.Clear()
        aset.Dispose()
        msg.Text = "修改成功！"
    End Sub

End Class
