<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSOpInBarCodeList" %>
<form id="Form1" runat="server">
<asp:GridView id="grdMessage" runat="server" />
</form>
