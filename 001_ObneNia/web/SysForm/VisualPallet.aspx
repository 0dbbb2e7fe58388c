<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.VisualPallet" %>
<form id="form1" runat="server">
<asp:DataList id="DataList1" runat="server" />
</form>
