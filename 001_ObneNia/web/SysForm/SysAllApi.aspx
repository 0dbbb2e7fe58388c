<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysAllApi" %>
<form id="form1" runat="server">
</form>
