<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.UnlockedJobExl" %>
<form id="form1" runat="server">
</form>
