<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSTransportSeaList" %>
<form id="Form1" runat="server">
<cc1:CtlListView id="Ctllistview1" runat="server" FormIndex="3005" />
</form>
