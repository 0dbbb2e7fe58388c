<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.DBExecSQL" %>
<form id="form1" runat="server">
</form>
