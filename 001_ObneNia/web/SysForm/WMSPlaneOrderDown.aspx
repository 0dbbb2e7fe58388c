<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSPlaneOrderDown" %>
<form id="form1" runat="server">
</form>
