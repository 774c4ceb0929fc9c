<%@ Control Language="vb" AutoEventWireup="false" CodeBehind="UCSelect.ascx.vb" Inherits="AppCtrlSearch.UCSelect" %>
<asp:Label ID="LBTitle" runat="server" />
<table>
    <tr>
        <td><asp:ListBox ID="LBUnSelect" runat="server" SelectionMode="Multiple" Rows="8" DataTextField="seaFieldName" /></td>
        <td>
            <asp:Button ID="BtnAdd" runat="server" Text="加入 &gt;" /><br />
            <asp:Button ID="BtnDel" runat="server" Text="&lt; 移除" />
        </td>
        <td><asp:ListBox ID="LBSelect" runat="server" SelectionMode="Multiple" Rows="8" /></td>
    </tr>
</table>
