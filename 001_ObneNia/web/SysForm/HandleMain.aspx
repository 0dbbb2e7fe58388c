<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.HandleMain" %>
<form id="Form2" runat="server">
</form>
