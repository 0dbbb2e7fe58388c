<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSOpPalletBarCode" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtPallerBarCode" runat="server" Width="300" />
<cc1:CtlText id="txtLocationNoBarCode" runat="server" Width="300" />
<asp:ImageButton id="ImageButton1" runat="server" />
</form>
