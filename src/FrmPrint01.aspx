<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="FrmPrint01.aspx.vb" Inherits="UI.ActDataSearch.Web.FrmPrint01" %>
<%@ Register Src="~/AppCtrlSearch/UCSelect.ascx" TagPrefix="uc1" TagName="UCSelect" %>
<%@ Register Src="~/AppCtrlSearch/UCWhere.ascx" TagPrefix="uc1" TagName="UCWhere" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>會計資料查詢列印</title>
</head>
<body>
    <form id="form1" runat="server">
        <table id="Table1" runat="server">
            <tr>
                <td><uc1:UCSelect ID="UCSelect" runat="server" /></td>
                <td><uc1:UCSelect ID="UCGroup" runat="server" /></td>
                <td><uc1:UCSelect ID="UCOrder" runat="server" /></td>
            </tr>
            <tr>
                <td colspan="3"><uc1:UCWhere ID="UCWhere" runat="server" /></td>
            </tr>
        </table>
        <table id="Table2" runat="server">
            <tr>
                <td>
                    <asp:Button ID="BtnList" runat="server" Text="查詢" />
                    <asp:Button ID="BtnPrint" runat="server" Text="列印" />
                    <asp:CheckBox ID="CBDownLoad" runat="server" Text="下載" />
                </td>
            </tr>
        </table>
        <asp:GridView ID="GridView1" runat="server" />
    </form>
</body>
</html>
