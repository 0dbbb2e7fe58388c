<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.ExlSvcchecknote" %>
<form id="form1" runat="server">
</form>
