<%@ Page Language="vb" AutoEventWireup="false" Inherits="WebApplication1.class_list" %>
<html><head><title>商品列表</title></head>
<body><form id="Form1" runat="server">
<asp:DataList id="Datalist2" runat="server" RepeatDirection="Horizontal"><ItemTemplate>
<a href='class_list.aspx?ID=<%# Server.UrlEncode(Eval("class")) %>'><%# Eval("class") %></a>
</ItemTemplate></asp:DataList>
<asp:DataList id="DataList1" runat="server"><ItemTemplate>
<%# Eval("name") %> 价格：<%# Eval("money") %> 会员价：<%# Eval("vipmoney") %>
<a href='AADDFAV.ASPX?action=on&name=<%# Server.UrlEncode(Eval("name")) %>&money=<%# Eval("money") %>&vipmoney=<%# Eval("vipmoney") %>&id=<%# Eval("id") %>&jifen=<%# Eval("jifen") %>'>购买</a>
</ItemTemplate></asp:DataList>
<asp:Label id="msg" runat="server" /> <asp:Label id="Label1" runat="server" />
<asp:Label id="intPageSize" Visible="False" runat="server" /><asp:Label id="intRecordCount" Visible="False" runat="server" /><asp:Label id="intCurrIndex" Visible="False" runat="server" />
<asp:Label id="lblStatus" runat="server" />
<a id="hrefFirst" onserverclick="ShowFirst" runat="server">首页</a>
<a id="hrefPrevious" onserverclick="ShowPrevious" runat="server">上一页</a>
<a id="hrefNext" onserverclick="ShowNext" runat="server">下一页</a>
<a id="hrefLast" onserverclick="ShowLast" runat="server">尾页</a>
</form></body></html>
