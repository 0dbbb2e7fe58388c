<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysAllUploadSvrNew" %>
<head id="Head1" runat="server"></head>
<form id="form1" runat="server">
</form>
