<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.AnalysisMonthSubGrid" %>
<form id="Form1" runat="server">
<cc1:CtlQuery id="CtlQuery1" runat="server" />
<cc1:CtlListViewGrid id="CtlListviewGrid1" runat="server" />
</form>
