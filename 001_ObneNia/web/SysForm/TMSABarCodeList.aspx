<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSABarCodeList" %>
<form id="Form1" runat="server">
<cc1:CtlListViewMy id="Ctllistview1" runat="server" />
<input type="button" id="btnDownLoad" runat="server" />
</form>
