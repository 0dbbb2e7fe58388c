<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysRunningInfo" %>
<form id="Form1" runat="server">
<cc1:CtlListViewMy id="Ctllistview1" runat="server" />
</form>
