<%@ Page Language="vb" AutoEventWireup="false" Inherits="WebApplication1.small_class" %>
<html><head><title>小类管理</title></head>
<body><form id="Form1" runat="server">
大类：<asp:DropDownList id="DropDownList1" AutoPostBack="True" OnSelectedIndexChanged="DropDownList1_SelectedIndexChanged" runat="server" />
<asp:Label id="Label1" runat="server" />
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False">
<Columns>
<asp:BoundColumn DataField="class" HeaderText="小类" />
<asp:BoundColumn DataField="compositor" HeaderText="排序" />
<asp:TemplateColumn HeaderText="推荐"><ItemTemplate><%# tuijianText(Eval("toptuijian")) %></ItemTemplate></asp:TemplateColumn>
</Columns></asp:DataGrid>
小类名称：<asp:TextBox id="TextBox1" runat="server" /> 排序：<asp:TextBox id="TextBox2" runat="server" />
<asp:RadioButtonList id="RadioButtonList1" RepeatDirection="Horizontal" runat="server">
<asp:ListItem Value="1">推荐</asp:ListItem><asp:ListItem Value="0" Selected="True">不推荐</asp:ListItem>
</asp:RadioButtonList>
<asp:Button id="Button1" Text="添加小类" runat="server" />
</form></body></html>
