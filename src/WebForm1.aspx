<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="WebForm1.aspx.vb" Inherits="UI.ActDataSearch.Web.WebForm1" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>WebForm1</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Button ID="Button2" runat="server" Text="新增列" />
        <asp:Button ID="Button3" runat="server" Text="付款明細" />
        <table id="TableCtrl" runat="server"></table>
        <asp:GridView ID="GridView1" runat="server" />
    </form>
</body>
</html>
