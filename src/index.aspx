<%@ Page Language="vb" AutoEventWireup="false" Inherits="WebApplication1.index" %>
<html><head><title>会员登陆</title></head>
<body><form id="Form1" runat="server">
用户名：<asp:TextBox id="username" runat="server" /><br>
密码：<asp:TextBox id="userpass" TextMode="Password" runat="server" /><br>
<asp:Button id="loginbt" Text="登陆" runat="server" /> <asp:Label id="msg" runat="server" />
</form></body></html>
