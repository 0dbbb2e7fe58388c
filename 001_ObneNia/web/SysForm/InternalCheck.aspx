<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.InternalCheck" %>
<form id="form1" runat="server">
</form>
