<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSOpInBarCode" %>
<form id="Form1" runat="server">
<cc1:CtlQuery id="Ctlquery1" runat="server" />
<asp:ImageButton id="ImageButton1" runat="server" />
<cc1:CtlText id="txtDtlBarCode" runat="server" Width="300" />
</form>
