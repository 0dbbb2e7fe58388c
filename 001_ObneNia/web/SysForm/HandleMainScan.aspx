<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.HandleMainScan" %>
<form id="Form2" runat="server">
</form>
