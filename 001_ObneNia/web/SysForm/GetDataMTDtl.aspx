<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.GetDataMTDtl" %>
<form id="Form1" runat="server">
</form>
