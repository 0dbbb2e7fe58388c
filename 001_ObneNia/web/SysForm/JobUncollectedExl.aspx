<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.JobUncollectedExl" %>
<form id="form1" runat="server">
</form>
