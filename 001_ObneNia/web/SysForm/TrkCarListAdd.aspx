<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TrkCarListAdd" %>
<head id="Head1" runat="server"></head>
<form id="Form1" runat="server">
<cc1:CtlQuery id="CtlQuery1" runat="server" />
<cc1:CtlListView id="Ctllistview1" runat="server" FormIndex="3105" />
</form>
