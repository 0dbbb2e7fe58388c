<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.HD_WMS_PalletList" %>
<head id="Head1" runat="server"></head>
<form id="form1" runat="server">
<cc2:CtlTabExt id="CtlTabExt1" runat="server" />
</form>
