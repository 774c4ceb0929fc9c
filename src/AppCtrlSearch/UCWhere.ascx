<%@ Control Language="vb" AutoEventWireup="false" CodeBehind="UCWhere.ascx.vb" Inherits="AppCtrlSearch.UCWhere" %>
預算單位：<asp:DropDownList ID="DDLBgtDep" runat="server" DataTextField="bgtDepName" DataValueField="bgtDepCode" />
