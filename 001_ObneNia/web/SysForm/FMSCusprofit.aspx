<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSCusprofit" %>
<head id="Head1" runat="server"></head>
<form id="Form1" runat="server">
<cc1:CtlQuery id="CtlQuery1" runat="server" />
<cc1:CtlListViewMy id="Ctllistview1" runat="server" />
</form>
