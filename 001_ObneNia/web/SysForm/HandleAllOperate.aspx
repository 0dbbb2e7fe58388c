<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.HandleAllOperate" %>
<form id="form1" runat="server">
</form>
