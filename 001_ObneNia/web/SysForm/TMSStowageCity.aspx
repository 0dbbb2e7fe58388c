<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSStowageCity" %>
<form id="Form1" runat="server">
</form>
