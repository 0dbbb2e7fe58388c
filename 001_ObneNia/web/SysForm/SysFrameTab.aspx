<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysFrameTab" %>
<form id="form1" runat="server">
</form>
