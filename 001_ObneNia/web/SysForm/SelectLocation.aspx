<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SelectLocation" %>
<form id="form1" runat="server">
<asp:TextBox id="txtKeyWords" runat="server" />
<asp:ImageButton id="ImgBtnSearch" runat="server" />
</form>
