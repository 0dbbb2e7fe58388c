<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.ScanViewPhoto" %>
<form id="Form1" runat="server">
<asp:DataList id="DataList1" runat="server" />
</form>
