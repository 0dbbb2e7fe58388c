<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSJumpSQ" %>
<form id="Form1" runat="server">
</form>
