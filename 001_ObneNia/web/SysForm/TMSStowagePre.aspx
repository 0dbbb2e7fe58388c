<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSStowagePre" %>
<form id="form1" runat="server">
</form>
