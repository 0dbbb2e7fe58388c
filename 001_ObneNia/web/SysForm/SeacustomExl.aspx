<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SeacustomExl" %>
<form id="form1" runat="server">
</form>
