<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.VisualSet" %>
<form id="form1" runat="server">
</form>
