<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WeiXinApp_QueryInMainPicUI" %>
<form id="Form1" runat="server">
</form>
