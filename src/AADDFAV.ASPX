<%@ Page Language="vb" AutoEventWireup="false" Inherits="WebApplication1.AaddFav" %>
<html><head><title>购物车</title>
<script type="text/javascript">
function deleteConfirm() { return confirm('确定要清空购物车吗？'); }
function deletedConfirm() { return confirm('确定要删除这件商品吗？'); }
function ddConfirm() { return confirm('确定要下这个定单吗？'); }
</script></head>
<body><form id="Form1" runat="server">
<asp:DataGrid id="DataGrid1" runat="server" AutoGenerateColumns="False" OnDeleteCommand="DataGrid1_DeleteCommand" OnItemCommand="DataGrid1_ItemCommand">
<Columns>
<asp:BoundColumn DataField="id" HeaderText="编号" />
<asp:BoundColumn DataField="name" HeaderText="商品" />
<asp:BoundColumn DataField="money" HeaderText="价格" />
<asp:BoundColumn DataField="vipmoney" HeaderText="会员价" />
<asp:ButtonColumn CommandName="Delete" Text="删除" />
<asp:BoundColumn DataField="fandian" HeaderText="积分" />
<asp:ButtonColumn CommandName="dingdan" Text="下定单" />
</Columns></asp:DataGrid>
<asp:ImageButton id="ImageButton1" AlternateText="清空购物车" runat="server" /> <asp:Label id="msg" runat="server" />
</form></body></html>
