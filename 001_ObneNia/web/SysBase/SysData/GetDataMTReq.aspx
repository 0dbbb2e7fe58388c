<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysBase_SysData_GetDataMTReq" %>
<form id="Form1" runat="server">
</form>
