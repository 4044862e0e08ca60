<%@ Page Language="vb" AutoEventWireup="false" Inherits="WebApplication1.user_center" %>
<html><head><title>会员中心</title></head>
<body><form id="Form1" runat="server">
<h3>我的定单</h3>
<asp:DataGrid id="DDDataGrid" runat="server" AllowPaging="True" PageSize="10" AutoGenerateColumns="False" OnPageIndexChanged="DDDataGrid_pageIndexChanged">
<Columns>
<asp:BoundColumn DataField="name" HeaderText="商品" />
<asp:BoundColumn DataField="money" HeaderText="价格" />
<asp:BoundColumn DataField="dtt" HeaderText="下单时间" />
<asp:TemplateColumn HeaderText="状态"><ItemTemplate><%# chuliText(Eval("chuli")) %></ItemTemplate></asp:TemplateColumn>
</Columns></asp:DataGrid>
<h3>我的短信</h3><asp:DataGrid id="Datamsg" runat="server" />
<h3>资金记录</h3><asp:DataGrid id="Datamymoney" runat="server" />
<h3>积分记录</h3><asp:DataGrid id="DataGrid1" runat="server" />
<asp:DataGrid id="DataGrid2" runat="server" />
<h3><a href="user_center.aspx?cation=lastclass">我的下线</a></h3>
<asp:DataGrid id="down_user" runat="server" AllowPaging="True" PageSize="10" AutoGenerateColumns="False" OnPageIndexChanged="down_user_pageIndexChanged">
<Columns><asp:BoundColumn DataField="username" HeaderText="用户名" /></Columns></asp:DataGrid>
<h3>修改密码</h3>
原密码：<asp:TextBox id="oldpassword" TextMode="Password" runat="server" /><br>
新密码：<asp:TextBox id="newpassword" TextMode="Password" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator3" ControlToValidate="newpassword" ErrorMessage="请输入新密码" ValidationGroup="pass" runat="server" />
<asp:RegularExpressionValidator id="RegularExpressionValidator2" ControlToValidate="newpassword" ValidationExpression="\w{3,16}" ErrorMessage="密码为3到16位字母或数字" ValidationGroup="pass" runat="server" /><br>
确认新密码：<asp:TextBox id="renewpassword" TextMode="Password" runat="server" />
<asp:CompareValidator id="CompareValidator1" ControlToValidate="renewpassword" ControlToCompare="newpassword" ErrorMessage="两次输入的新密码不一致" ValidationGroup="pass" runat="server" /><br>
<asp:Button id="passbt" Text="修改密码" ValidationGroup="pass" runat="server" /> <asp:Label id="msg" runat="server" />
<h3>发送短信</h3>
收信人：<asp:TextBox id="maito" runat="server" /> 标题：<asp:TextBox id="mailsubject" runat="server" /><br>
<asp:TextBox id="Textmsg" TextMode="MultiLine" runat="server" /><br>
<asp:Button id="Button1" Text="发送" runat="server" /> <asp:Label id="msgmsg" runat="server" />
</form></body></html>
