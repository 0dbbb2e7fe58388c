<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysMain" %>
<form id="Form1" runat="server">
<cc1:CtlTree id="CtlTree1" runat="server" />
</form>
