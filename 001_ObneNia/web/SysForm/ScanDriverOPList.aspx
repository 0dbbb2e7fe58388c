<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.ScanDriverOPList" %>
<head id="Head1" runat="server"></head>
<form id="Form1" runat="server">
<cc1:CtlListHTML id="Ctllistview1" runat="server" />
</form>
