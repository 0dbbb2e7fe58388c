<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSOpOutBarCodeList" %>
<form id="Form1" runat="server">
<asp:GridView id="grdMessage" runat="server" />
</form>
