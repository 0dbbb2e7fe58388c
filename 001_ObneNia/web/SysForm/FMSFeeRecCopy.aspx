<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSFeeRecCopy" %>
<form id="Form1" runat="server">
<cc1:CtlListView id="ctllistview1" runat="server" FormIndex="3001" />
<cc1:CtlListView id="Ctllistview2" runat="server" FormIndex="3002" />
</form>
