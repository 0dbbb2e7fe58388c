<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysAllUploadCliNew" %>
<form id="Form1" runat="server">
</form>
