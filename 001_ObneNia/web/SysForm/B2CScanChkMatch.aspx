<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.B2CScanChkMatch" %>
<form id="Form1" runat="server">
</form>
