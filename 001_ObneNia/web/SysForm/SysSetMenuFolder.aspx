<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysSetMenuFolder" %>
<form id="Form1" runat="server">
<cc1:CtlListViewMy id="CtlListViewMy1" runat="server" />
</form>
