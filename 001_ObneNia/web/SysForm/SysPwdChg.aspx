<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysPwdChg" %>
<form id="Form1" runat="server">
<asp:TextBox id="txtUID" runat="server" />
<asp:TextBox id="txtPwdOld" runat="server" />
<asp:TextBox id="txtPwdNew" runat="server" />
<asp:TextBox id="txtPwdConfirm" runat="server" />
<input type="button" id="BtnOK" runat="server" />
</form>
