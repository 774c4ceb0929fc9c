<%@ Application Language="vb" CodeBehind="Global.asax.vb" Inherits="UI.ActDataSearch.Web.Global_asax" %>
