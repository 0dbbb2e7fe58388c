<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WeiXinApp_QueryFrameUI" %>
<form id="Form1" runat="server">
<%= strUrlQueryUI %><%= strUrlQueryResult %>
</form>
