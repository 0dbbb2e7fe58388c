<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysFramePrvMain" %>
<form id="Form1" runat="server">
</form>
