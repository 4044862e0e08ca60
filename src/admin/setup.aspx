<%@ Page Language="vb" AutoEventWireup="false" Inherits="WebApplication1.setup" %>
<html><head><title>网站设置</title></head>
<body><form id="Form1" runat="server">
网站名称：<asp:TextBox id="setname" runat="server" /><br>
标志图片：<asp:TextBox id="logourl" runat="server" /><br>
会员金额：<asp:TextBox id="usermoney" runat="server" /><br>
a1-a5：<asp:TextBox id="a1" runat="server" /><asp:TextBox id="a2" runat="server" /><asp:TextBox id="a3" runat="server" /><asp:TextBox id="a4" runat="server" /><asp:TextBox id="a5" runat="server" /><br>
b1-b6：<asp:TextBox id="b1" runat="server" /><asp:TextBox id="b2" runat="server" /><asp:TextBox id="b3" runat="server" /><asp:TextBox id="b4" runat="server" /><asp:TextBox id="b5" runat="server" /><asp:TextBox id="b6" runat="server" /><br>
<asp:Button id="Buttsetup" Text="保存设置" runat="server" /> <asp:Label id="msg" runat="server" />
</form></body></html>
