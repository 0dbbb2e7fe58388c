<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TsManagementExl" %>
<form id="form1" runat="server">
</form>
