<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSOrderPickUpNotice" %>
<form id="form1" runat="server">
</form>
