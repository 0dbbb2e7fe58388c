<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.GetDataFormList" %>
<form id="form1" runat="server">
</form>
