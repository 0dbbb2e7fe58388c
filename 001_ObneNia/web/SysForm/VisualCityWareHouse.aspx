<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.VisualCityWareHouse" %>
<form id="Form1" runat="server">
<asp:DataList id="DataList1" runat="server" />
</form>
