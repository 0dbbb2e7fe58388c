<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSSubCarCapacity" %>
<form id="form1" runat="server">
</form>
