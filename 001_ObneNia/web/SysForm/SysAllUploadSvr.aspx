<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysAllUploadSvr" %>
<form id="form1" runat="server">
</form>
