<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SetPrvObj" %>
<form id="Form1" runat="server">
<cc1:CtlCheckList id="chkObjTypeIdx" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
