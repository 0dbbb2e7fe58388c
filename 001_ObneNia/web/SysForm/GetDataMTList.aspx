<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.GetDataMTList" %>
<form id="Form1" runat="server">
</form>
