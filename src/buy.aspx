<%@ Page Language="vb" AutoEventWireup="false" Inherits="WebApplication1.buy" %>
<html><head><title>我的预订</title></head>
<body><form id="Form1" runat="server"><asp:DataGrid id="DataGrid1" runat="server" /></form></body></html>
