<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysMonthAlertList" %>
<form id="Form1" runat="server">
<cc1:CtlListView id="Ctllistview1" runat="server" />
</form>
