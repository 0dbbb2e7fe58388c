<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysAllUploadCli" %>
<form id="Form1" runat="server">
</form>
