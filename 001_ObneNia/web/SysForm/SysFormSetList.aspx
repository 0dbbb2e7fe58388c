<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysFormSetList" %>
<form id="Form1" runat="server">
</form>
