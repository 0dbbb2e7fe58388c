<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.ScanAttitudeRec" %>
<head id="Head1" runat="server"></head>
<form id="Form1" runat="server">
<asp:RadioButtonList id="RdbSvcAttitudeFlag" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem></asp:RadioButtonList>
<asp:RadioButtonList id="RdbSvcQualityFlag" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem></asp:RadioButtonList>
<asp:RadioButtonList id="RdbSvcScoreFlag" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem></asp:RadioButtonList>
<cc1:CtlText id="txtPrcNote" runat="server" Width="300" />
<asp:ImageButton id="ImageButton1" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
