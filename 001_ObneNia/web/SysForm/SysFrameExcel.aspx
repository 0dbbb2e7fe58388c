<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysFrameExcel" %>
<form id="form1" runat="server">
</form>
