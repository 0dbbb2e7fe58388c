<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSCWScustoms" %>
<form id="Form1" runat="server">
<cc1:CtlQuery id="CtlQuery1" runat="server" />
</form>
