<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SvcSysOperate" %>
<form id="Form1" runat="server">
</form>
