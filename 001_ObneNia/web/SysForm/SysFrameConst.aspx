<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysFrameConst" %>
<form id="form1" runat="server">
</form>
