<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.HandleAllSubList" %>
<form id="Form1" runat="server">
<cc2:CtlListHTML id="Ctllisthtml1" runat="server" />
</form>
