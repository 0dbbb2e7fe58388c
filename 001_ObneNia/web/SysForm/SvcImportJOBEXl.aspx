<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SvcImportJOBEXl" %>
<form id="Form1" runat="server">
<input type="button" id="BtnSelect" runat="server" />
</form>
