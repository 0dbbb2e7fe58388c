<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.PG_FMS_ALL" %>
<form id="Form1" runat="server">
</form>
