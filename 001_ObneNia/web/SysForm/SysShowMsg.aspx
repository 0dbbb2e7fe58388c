<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysShowMsg" %>
<form id="Form1" runat="server">
<asp:Label id="lblMsg" runat="server" />
</form>
