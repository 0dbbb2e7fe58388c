<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.ScanLCByPallet" %>
<form id="Form1" runat="server">
<cc1:CtlListHTML id="CtlListview2" runat="server" />
</form>
